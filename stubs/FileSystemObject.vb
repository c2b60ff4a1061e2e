' Stand-in for the Windows Script Host's Scripting.FileSystemObject (IWshRuntimeLibrary), a COM
' library that does not exist off Windows. Only the members the shredders call, doing the work on
' the real file system; "\" and "/" are both taken as path separators.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace IWshRuntimeLibrary
<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function FolderExists(ByVal FolderSpec As String) As Boolean
        Return Directory.Exists(FolderSpec)
    End Function

    Public Function FileExists(ByVal FileSpec As String) As Boolean
        Return File.Exists(FileSpec)
    End Function

    ''' <summary>Deletes the folder and all it holds; force also deletes read-only files.</summary>
    Public Sub DeleteFolder(ByVal FolderSpec As String, Optional ByVal Force As Boolean = False)
        If Force Then
            For Each FilePath As String In Directory.GetFiles(FolderSpec, "*", SearchOption.AllDirectories)
                File.SetAttributes(FilePath, FileAttributes.Normal)
            Next
        End If
        Directory.Delete(FolderSpec, True)
    End Sub

    ''' <summary>Deletes the file; force also deletes a read-only one.</summary>
    Public Sub DeleteFile(ByVal FileSpec As String, Optional ByVal Force As Boolean = False)
        If Not File.Exists(FileSpec) Then Throw New FileNotFoundException("File not found", FileSpec)
        If Force Then File.SetAttributes(FileSpec, FileAttributes.Normal)
        File.Delete(FileSpec)
    End Sub

    ''' <summary>The path up to its last separator, trailing separators ignored; "" when there is none.</summary>
    Public Function GetParentFolderName(ByVal Path As String) As String
        Dim Trimmed As String = Path.TrimEnd("\"c, "/"c)
        Dim LastSeparator As Integer = Trimmed.LastIndexOfAny(New Char() {"\"c, "/"c})
        If LastSeparator < 0 Then Return ""
        Return Trimmed.Substring(0, LastSeparator)
    End Function

End Class
End Namespace
