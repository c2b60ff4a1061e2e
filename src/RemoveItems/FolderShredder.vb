' Overwrites the files under a folder tree with repeated single-character fills, renames files and
' folders to free eight-digit numeric names, and then deletes them, finishing with the top folder
' itself. ShredFolder drives ShredSubFolder, which works depth first: it shreds each file, renames
' each one, lists the folder again and deletes the files, recurses into subfolders, and then
' renames and deletes those. Class fields hold the current file lists, the loop variables and the
' last numeric name, so calls on one instance must not overlap. ShredFolder reads strParentFolder
' and intFolderName straight after RenameFolders sets them. Most steps swallow errors, so a
' failure leaves items in place without telling the caller.
Imports System.IO
Imports System.Threading
Imports IWshRuntimeLibrary

Namespace RemoveItems
Public Class FolderShredder

    Private OneFile As String
    Private TheFiles() As String
    Private SubFolder As String
    Private Folders() As String
    ''' <summary>
    ''' Scripting runtime object used for existence checks, parent-name lookups and forced deletes;
    ''' it is created once in the constructor.
    ''' </summary>
    Private fso As FileSystemObject
    ''' <summary>
    ''' strParentFolder and intFolderName hold the parent path and numeric name from the latest
    ''' RenameFolders or RenameFile call, and ShredFolder depends on them after it renames the top
    ''' folder.
    ''' </summary>
    Private strParentFolder As String
    Private intFolderName As Integer
    Private intLoop As Integer
    Private intWait As Integer

    Public Sub New()
        MyBase.New()
        fso = New FileSystemObject
    End Sub

    ''' <summary>
    ''' Top-level entry point. intOverwriteNum is the highest pass index, so a value of 1 gives two
    ''' overwrite passes. Any exception silently ends the remaining steps.
    ''' </summary>
    Public Function ShredFolder(ByVal strFolder As String, ByVal intOverwriteNum As Integer)
        Try
            ShredSubFolder(strFolder, intOverwriteNum)
            intWait = 1
            Do While intWait <> 10
                intWait = intWait + 1
            Loop
            ' Renaming the top folder sets strParentFolder and intFolderName to its new location,
            ' which the next check deletes. The two later checks cover the case where the rename
            ' did not happen and the folder still has its original name.
            RenameFolders(strFolder)
            intWait = 1
            Do While intWait <> 10
                intWait = intWait + 1
            Loop
            If fso.FolderExists(strParentFolder & "\" & intFolderName) Then
                fso.DeleteFolder(strParentFolder & "\" & intFolderName, True)
            End If
            If fso.FolderExists(strFolder) Then
                fso.DeleteFolder(strFolder, True)
            End If
            ' Last fallback. It is non-recursive, so it only succeeds if the folder is already
            ' empty; otherwise it throws into the silent Catch.
            If Directory.Exists(strFolder) Then
                Directory.Delete(strFolder)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Recursive worker. On Error Resume Next makes each failing statement skip to the next one
    ''' instead of abandoning the folder.
    ''' </summary>
    Private Function ShredSubFolder(ByVal strFolder As String, ByVal intOverwriteNum As Integer)
        On Error Resume Next
        TheFiles = Directory.GetFiles(strFolder)
        intWait = 1
        Do While intWait <> 200
            intWait = intWait + 1
        Loop
        On Error Resume Next
        For Each OneFile In TheFiles
            ShredFile(OneFile, intOverwriteNum, False)
            Thread.Sleep(10)
        Next
        intWait = 1
        Do While intWait <> 10
            intWait = intWait + 1
        Loop
        ' Files are renamed only after all of them have been overwritten, each to the first unused
        ' numeric name in this folder.
        For Each OneFile In TheFiles
            RenameFile(OneFile)
            Thread.Sleep(10)
        Next
        intWait = 1
        Do While intWait <> 10
            intWait = intWait + 1
        Loop
        On Error Resume Next
        ' Listed again because the renames changed the names that the first listing held.
        TheFiles = Directory.GetFiles(strFolder)
        intWait = 1
        Do While intWait <> 10
            intWait = intWait + 1
        Loop
        On Error Resume Next
        For Each OneFile In TheFiles
            ' The True argument forces deletion of read-only files.
            fso.DeleteFile(OneFile, True)
        Next
        intWait = 1
        Do While intWait <> 10
            intWait = intWait + 1
        Loop
        Folders = Directory.GetDirectories(strFolder)
        intWait = 1
        Do While intWait <> 10
            intWait = intWait + 1
        Loop
        On Error Resume Next
        ' For Each takes the array once at the start of the loop, so a recursive call that
        ' reassigns the shared Folders or TheFiles field does not disturb this outer loop.
        For Each SubFolder In Folders
            ShredSubFolder(SubFolder, intOverwriteNum)
        Next
        intWait = 1
        Do While intWait <> 10
            intWait = intWait + 1
        Loop
        On Error Resume Next
        ' Re-listed after the recursion has emptied each subfolder as far as errors allowed. The
        ' renames that follow change the names again, which is why another listing comes before
        ' deletion.
        Folders = Directory.GetDirectories(strFolder)
        intWait = 1
        Do While intWait <> 10
            intWait = intWait + 1
        Loop
        For Each SubFolder In Folders
            RenameFolders(SubFolder)
        Next
        On Error Resume Next
        intWait = 1
        Do While intWait <> 10
            intWait = intWait + 1
        Loop
        Folders = Directory.GetDirectories(strFolder)
        intWait = 1
        Do While intWait <> 10
            intWait = intWait + 1
        Loop
        For Each SubFolder In Folders
            On Error Resume Next
            fso.DeleteFolder(SubFolder, True)
        Next
    End Function

    ''' <summary>
    ''' Overwrites a file in place. It first clears the attributes so the file can open for writing,
    ''' then for each pass index from 0 to intOverwriteNum it rewrites from offset 0 with that
    ''' pass's fill byte. The inner loop runs 0 To intFileSize and so writes intFileSize + 1 bytes:
    ''' with intOverwriteNum = 1, a 4-byte file becomes 5 bytes of "1" and then 5 bytes of "2".
    ''' Errors show a message box only when blnDisplayError is True.
    ''' </summary>
    Public Function ShredFile(ByVal strFile As String, ByVal intOverwriteNum As Integer, ByVal blnDisplayError As Boolean)
        intWait = 1
        Do While intWait <> 10
            intWait = intWait + 1
        Loop
        Dim intFileSize As Long = 0
        Dim intaPass As Integer = 0
        Dim intaWritePass As Integer
        Dim intThisChr As Long = 0
        ' An upper bound of intOverwriteNum gives one fill byte per pass, at indices 0 to
        ' intOverwriteNum.
        Dim intaFillChars() As Byte = New Byte(intOverwriteNum) {}
        intaWritePass = 0
        Try
            intWait = 1
            Do While intWait <> 100
                intWait = intWait + 1
            Loop
            SetAttr(strFile, vbNormal)
            intFileSize = FileLen(strFile)

            For intaPass = 0 To intOverwriteNum
                ' As in Shredder1, pass 0 fills with "1" (49) and pass 1 with "2" (50).
                intaFillChars(intaPass) = Asc(1 + intaPass)
            Next
            intWait = 1
            Do While intWait <> 100
                intWait = intWait + 1
            Loop

            For intaWritePass = 0 To intOverwriteNum
                ' FileShare.None holds the file exclusively during the pass. Opening a new stream
                ' per pass means each pass is flushed and closed before the next one starts.
                Using objStream As New FileStream(strFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)

                objStream.Seek(0, SeekOrigin.Begin)
                intWait = 1
                Do While intWait <> 100
                    intWait = intWait + 1
                Loop
                For intThisChr = 0 To intFileSize
                    objStream.Write(intaFillChars, intaWritePass, 1)
                Next
                Thread.Sleep(10)

                objStream.Flush()
                objStream.Close()
                End Using
                ' Lets the UI thread process pending messages between passes, because this code
                ' runs on that thread when the form calls it.
                Application.DoEvents()
            Next

            intWait = 1
            Do While intWait <> 100
                intWait = intWait + 1
            Loop
        Catch ex As Exception
            If blnDisplayError = True Then
                MessageBox.Show("Failed to shred file: " & strFile, "Shredder", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Renames a folder to the first free numeric name in its parent, starting at 10000001. Each
    ''' loop turn bumps the number once if it is taken, then renames if it is free. For example,
    ''' with 10000001 and 10000002 taken, turn one reaches 10000002 (taken) and turn two reaches
    ''' 10000003 and renames. The results stay in the shared fields for the caller.
    ''' </summary>
    Public Function RenameFolders(ByVal strFolder As String)
        On Error Resume Next
        '' First, get the parent folder so that we can rename the folder
        strParentFolder = fso.GetParentFolderName(strFolder)
        intFolderName = 10000001
        intLoop = 1
        intWait = 1
        Do While intWait <> 100
            intWait = intWait + 1
        Loop
        Do While intLoop <> 2
            If fso.FolderExists(strParentFolder & "\" & intFolderName) Then
                intFolderName = intFolderName + 1
            End If

            If Not fso.FolderExists(strParentFolder & "\" & intFolderName) Then
                ' Rename the folder now
                Rename(strFolder, strParentFolder & "\" & intFolderName)
                strFolder = strParentFolder & "\" & intFolderName
                intLoop = 2
            End If
        Loop
    End Function

    ''' <summary>
    ''' Uses the same numeric search as RenameFolders but checks file names. The file is only
    ''' renamed here; ShredSubFolder deletes it after listing the folder again.
    ''' </summary>
    Public Function RenameFile(ByVal strFile As String)
        On Error Resume Next
        '' First, get the parent folder so that we can rename the file
        strParentFolder = fso.GetParentFolderName(strFile)
        intFolderName = 10000001
        intLoop = 1
        Thread.Sleep(10)
        Do While intLoop <> 2
            If fso.FileExists(strParentFolder & "\" & intFolderName) Then
                intFolderName = intFolderName + 1
            End If

            If Not fso.FileExists(strParentFolder & "\" & intFolderName) Then
                ' Rename the file now
                Rename(strFile, strParentFolder & "\" & intFolderName)
                intLoop = 2
            End If
        Loop
    End Function

End Class
End Namespace
