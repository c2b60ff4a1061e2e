' Windows form that, when its button is clicked, shreds the user's Secure Deletion folder with a
' FolderShredder. It then removes the application's program folder, registry keys and shared files
' folder, and exits. It checks both the Documents and Settings profile layout and the Users layout
' and shreds whichever folders exist. After the shred call returns, the progress bar advances on a
' fixed schedule of sleeps and counting loops. On Error Resume Next lets each removal step run
' even when an earlier one failed.
Imports System.IO
Imports System.Threading
Imports Microsoft.Win32

Namespace RemoveItems
Public Class Removals

    Private Const SW_SHOWNORMAL As Short = 1


    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Variables"
    ''' <summary>
    ''' Single shredder instance for the form. Its shared fields suit one ShredFolder call at a
    ''' time, and the click handler keeps to that by making its calls one after another.
    ''' </summary>
    Private shredder As New FolderShredder

#End Region
#Region "Processes"
    Private Sub Removals_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        InstructionLabel.Text = "The 'Secure Deletion' folder will be shredded when you click OK. It may take a few moments. The amount of time it will take is based upon the size of your Secure Deletion folder."

    End Sub

#End Region
#Region "Clicks"

    ''' <summary>
    ''' ShredFile calls Application.DoEvents between passes, so disabling the button first keeps a
    ''' queued click from re-entering this handler in the middle of a run.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next

        Button1.Enabled = False
        FolderProgress.Show()

        Dim i As Integer
        FolderProgress.Value = 0
        Thread.Sleep(1000)
        '        Shred the folder found in %userprofile%
        On Error Resume Next
        FolderProgress.Value = 10
        i = 1
        Do While i <> 20000
            i = i + 1
        Loop
        FolderProgress.Value = 20
        If Directory.Exists("C:\Documents and Settings\" & Environment.UserName & "\My Documents\Secure Deletion") Then
            ' An overwrite count of 1 gives two passes per file.
            shredder.ShredFolder("C:\Documents and Settings\" & Environment.UserName & "\My Documents\Secure Deletion", 1)
        End If
        If Directory.Exists("C:\Users\" & Environment.UserName & "\Documents\Secure Deletion") Then
            shredder.ShredFolder("C:\Users\" & Environment.UserName & "\Documents\Secure Deletion", 1)
        End If
        On Error Resume Next
        FolderProgress.Value = 30
        Thread.Sleep(500)
        i = 1
        Do While i <> 10000
            i = i + 1
        Loop

        FolderProgress.Value = 40
        i = 1
        Do While i <> 100000
            i = i + 1
        Loop

        FolderProgress.Value = 45
        Thread.Sleep(500)
        i = 1
        Do While i <> 10000
            i = i + 1
        Loop
        FolderProgress.Value = 50
        Thread.Sleep(500)
        i = 1
        Do While i <> 100000
            i = i + 1
        Loop
        '------------------------------------------------------------
        On Error Resume Next
        FolderProgress.Value = 60

        i = 1
        Do While i <> 10000
            i = i + 1
        Loop
        FolderProgress.Value = 70
        i = 1
        Do While i <> 100000
            i = i + 1
        Loop
        FolderProgress.Value = 80
        Thread.Sleep(500)
        i = 1
        Do While i <> 10000
            i = i + 1
        Loop
        FolderProgress.Value = 90
        Thread.Sleep(500)
        i = 1
        Do While i <> 100000
            i = i + 1
        Loop

        ''OK, now we will do stuff on the folder in %programfiles%
        On Error Resume Next
        ' Recursive delete of the program folder, with no overwriting.
        If Directory.Exists("C:\Program Files\sdFolder") Then
            Directory.Delete("C:\Program Files\sdFolder", True)
        End If

        FolderProgress.Value = 100

        On Error Resume Next

        ''OK, now we will do stuff on the registry.

        On Error Resume Next
        Dim RegistryCurrent As RegistryKey
        RegistryCurrent = Registry.CurrentUser
        Dim SubKeyName As String
        ' Opened as writable because a subkey is deleted from it. The name comparison that follows
        ' ignores case.
        RegistryCurrent = RegistryCurrent.OpenSubKey("Software\Garlarix", True)
        For Each SubKeyName In RegistryCurrent.GetSubKeyNames
            If String.Equals(SubKeyName, "sdFolder", StringComparison.OrdinalIgnoreCase) Then
                ' Passing False suppresses the error when the key is already gone.
                RegistryCurrent.DeleteSubKey(SubKeyName, False)
            End If
        Next
        i = 1
        Do While i <> 10000
            i = i + 1
        Loop
        Dim GarlarixKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Garlarix", False)
        ' The parent key is removed only when nothing else remains under it, so any other entries
        ' under it are kept.
        Dim subCount As Integer = GarlarixKey.SubKeyCount
        If subCount = 0 Then
            On Error Resume Next
            Registry.CurrentUser.DeleteSubKey("Software\Garlarix", False)

        End If
        If Directory.Exists("C:\Program Files\Common Files\Garlarix\sdFolder") Then
            On Error Resume Next
            Directory.Delete("C:\Program Files\Common Files\Garlarix\sdFolder", True)
        End If
        ' GetFolderSize returns 0 for a missing folder. Any total under 20 bytes counts as empty
        ' enough to remove the whole shared folder, and a delete that fails is skipped.
        If GetFolderSize("C:\Program Files\Common Files\Garlarix\", True) < 20 Then
            On Error Resume Next
            Directory.Delete("C:\Program Files\Common Files\Garlarix", True)
        End If
        Application.Exit()

    End Sub

#End Region

#Region "Folder Size"
    ''' <summary>
    ''' Adds up file lengths, recursing into subfolders when asked, by accumulating into the
    ''' function's implicit return variable. An error such as a missing path stops the count and
    ''' returns the sum so far, so a missing folder yields 0.
    ''' </summary>
    Public Function GetFolderSize(ByVal DirPath As String, ByVal IncludeSubFolders As Boolean) As Long
        Dim di As New System.IO.DirectoryInfo(DirPath)
        Try
            For Each fiFile As FileInfo In di.GetFiles
                GetFolderSize += fiFile.Length
            Next
            If IncludeSubFolders Then
                For Each diSubDir As DirectoryInfo In di.GetDirectories
                    GetFolderSize += GetFolderSize(diSubDir.FullName, IncludeSubFolders)
                Next
            End If
        Catch Ex As Exception
            '--- Errors can occur, such as path not found.
        End Try
    End Function
#End Region

End Class
End Namespace
