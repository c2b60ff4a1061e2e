' Overwrites the files under a folder tree, then renames each file and subfolder to a free numeric
' name and deletes it at once under that name. ShredFolder calls ShredSubFolder. ShredSubFolder
' shreds all the files, renames and deletes them, and recurses into subfolders. It then renames
' each subfolder and deletes it recursively. The top folder is removed only if it ends up empty.
' Each method catches and ignores its own exceptions, so the caller is never told of a failure.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Threading
Imports System.IO
Imports IWshRuntimeLibrary
Imports Microsoft.Win32

Namespace RemoveItems
Public Class Shredder1

#Region "Shredder Code"

    ''' <summary>
    ''' The Unicode entry point, so a path with characters outside the ANSI code page reaches it
    ''' unchanged. It removes a file under the numeric name it was just given.
    ''' </summary>
    Private Declare Unicode Function DeleteFile& Lib "kernel32" Alias "DeleteFileW" (ByVal lpFileName$)

    Private OneFile As String
    Private TheFiles() As String
    Private SubFolder As String
    Private Folders() As String
    ''' <summary>
    ''' Late-bound scripting runtime object, used only for parent-name lookups and existence checks.
    ''' </summary>
    Private fso As Object



    Sub New()
        MyBase.New()
        fso = CreateObject("Scripting.FileSystemObject")


    End Sub

#Region "Shredding Content"

    ''' <summary>
    ''' Non-recursive delete, so the top folder is removed only when shredding emptied it; otherwise
    ''' the exception is swallowed.
    ''' </summary>
    Public Function ShredFolder(ByVal strFolder As String, ByVal intOverwriteNum As Integer)
        Try
            ShredSubFolder(strFolder, intOverwriteNum)
            Thread.Sleep(100)
            If Directory.Exists(strFolder) Then
                Directory.Delete(strFolder)
            End If

        Catch ex As Exception
        End Try

    End Function


    ''' <summary>
    ''' A single Try surrounds the whole body. An exception in any step, such as a locked file,
    ''' skips every later step for this folder, including its subfolders.
    ''' </summary>
    Private Function ShredSubFolder(ByVal strFolder As String, ByVal intOverwriteNum As Integer)
        Try

            TheFiles = Directory.GetFiles(strFolder)
            Thread.Sleep(10)
            For Each OneFile In TheFiles
                ShredFile(OneFile, intOverwriteNum, False)
                Thread.Sleep(10)

            Next

            For Each OneFile In TheFiles
                RenameAndDeleteFiles(OneFile)
                Thread.Sleep(10)

            Next


            Folders = Directory.GetDirectories(strFolder)
            Thread.Sleep(10)
            ' For Each captures the array first, so a recursive call that reassigns the shared
            ' Folders and SubFolder fields does not disrupt this loop.
            For Each SubFolder In Folders
                ShredSubFolder(SubFolder, intOverwriteNum)

            Next

            Thread.Sleep(10)
            '' Do the recursion to delete the folder
            Folders = Directory.GetDirectories(strFolder)
            Thread.Sleep(10)
            For Each SubFolder In Folders
                RenameFolders(SubFolder)
            Next
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Same overwrite as FolderShredder.ShredFile: one pass per index from 0 to intOverwriteNum,
    ''' each writing intFileSize + 1 copies of that pass's fill byte from offset 0. Errors are
    ''' swallowed silently.
    ''' </summary>
    Function ShredFile(ByVal strFile As String, ByVal intOverwriteNum As Integer, ByVal blnDisplayError As Boolean)
        Thread.Sleep(10)
        Dim intFileSize As Long = 0
        Dim intaPass As Integer = 0
        Dim intaWritePass As Integer
        Dim intThisChr As Long = 0
        Dim intaFillChars() As Byte = New Byte(intOverwriteNum) {}
        intaWritePass = 0
        Try
            Thread.Sleep(10)
            ' Clearing the attributes first lets the read-write stream open a read-only file.
            SetAttr(strFile, vbNormal)
            intFileSize = FileLen(strFile)

            For intaPass = 0 To intOverwriteNum


                intaFillChars(intaPass) = Asc(1 + intaPass)


            Next
            Thread.Sleep(10)

            For intaWritePass = 0 To intOverwriteNum
                Using objStream As New FileStream(strFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)

                objStream.Seek(0, SeekOrigin.Begin)
                Thread.Sleep(10)
                For intThisChr = 0 To intFileSize
                    objStream.Write(intaFillChars, intaWritePass, 1)

                Next
                Thread.Sleep(10)

                objStream.Flush()
                objStream.Close()
                End Using
                Application.DoEvents()
            Next

            Thread.Sleep(100)
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Finds the first free numeric name from 10000001 in the file's folder, renames the file to it
    ''' and deletes it straight away through DeleteFileW. A failed rename raises into the Catch, so
    ''' no delete is tried.
    ''' </summary>
    Private Sub RenameAndDeleteFiles(ByVal strFile As String)
        Dim strParentFolder As String
        Dim intFolderName As Integer
        Try

            '' First, get the parent folder so that we can rename the file
            strParentFolder = fso.GetParentFolderName(strFile)

            Dim i As Integer
            intFolderName = 10000001
            i = 1
            Thread.Sleep(10)
            Do While i <> 2
                If fso.FileExists(strParentFolder & "\" & intFolderName) Then
                    intFolderName = intFolderName + 1

                End If

                If Not fso.FileExists(strParentFolder & "\" & intFolderName) Then
                    ' Rename the file now
                    Rename(strFile, strParentFolder & "\" & intFolderName)
                    i = 2
                    DeleteFile(strParentFolder & "\" & intFolderName)
                End If


            Loop
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Folder counterpart of RenameAndDeleteFiles. It renames the folder to the first free numeric
    ''' name, then deletes that folder together with anything still inside it.
    ''' </summary>
    Private Sub RenameFolders(ByVal strFolder As String)
        Dim strParentFolder As String
        Dim intFolderName As Integer

        Try

            '' First, get the parent folder so that we can rename the folder
            strParentFolder = fso.GetParentFolderName(strFolder)

            intFolderName = 10000001
            Dim i As Integer = 1
            Thread.Sleep(10)

            Do While i <> 2
                If fso.FolderExists(strParentFolder & "\" & intFolderName) Then
                    intFolderName = intFolderName + 1
                End If

                If Not fso.FolderExists(strParentFolder & "\" & intFolderName) Then
                    ' Rename the folder now
                    Rename(strFolder, strParentFolder & "\" & intFolderName)
                    strFolder = strParentFolder & "\" & intFolderName
                    i = 2
                    Directory.Delete(strFolder, True)
                End If
            Loop
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
End Namespace
