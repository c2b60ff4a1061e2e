''' <summary>
''' Tests drive the Removals form the way a user would, by showing it and clicking its one button,
''' then check what is left under the product key in the current user's registry or on disk. They
''' also call its folder-size helper directly. Dispose deletes the product key tree after every
''' test, passing False so that an absent key raises no error, which gives each test the same
''' starting registry state. The shared-folder test points the process-wide current directory at a
''' scratch folder and restores it in Finally before removing that folder.
''' </summary>
Public Class RemovalsTests
    Implements IDisposable

    Private Const ProductKey As String = "Software\Garlarix"

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.CurrentUser.DeleteSubKeyTree(ProductKey, False)
    End Sub

    ''' <summary>Shows the form and clicks OK, as a user would.</summary>
    Private Shared Sub ClickOk()
        Using Form As New Removals()
            Form.Show()
            ' Single throws unless the form's top-level controls hold exactly one Button, so
            ' adding a second button directly on the form breaks every click test.
            Dim Ok As Button = Form.Controls.OfType(Of Button)().Single()
            Ok.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub OkRemovesSdFolderKeyThenProductKey()
        Registry.CurrentUser.CreateSubKey(ProductKey & "\sdFolder").SetValue("Path", "x")
        ClickOk()
        Assert.Null(Registry.CurrentUser.OpenSubKey(ProductKey))
    End Sub

    <Fact>
    Public Sub OkKeepsProductKeyWhileAnotherSubkeyRemains()
        Registry.CurrentUser.CreateSubKey(ProductKey & "\sdFolder").Close()
        Registry.CurrentUser.CreateSubKey(ProductKey & "\Other").Close()
        ClickOk()
        ' Names are lowercased before comparing because registry key names are case-insensitive
        ' and the returned casing is not what is being tested; only "Other" may survive once
        ' sdFolder is removed.
        Assert.Equal({"other"}, Registry.CurrentUser.OpenSubKey(ProductKey).GetSubKeyNames().Select(Function(Name) Name.ToLowerInvariant()))
    End Sub

    <Fact>
    Public Sub OkWithNoKeyEndsCleanly()
        ClickOk()
        Assert.Null(Registry.CurrentUser.OpenSubKey(ProductKey))
    End Sub

    <Fact>
    Public Sub OkKeepsSharedFolderHoldingOverTwoGigabytes()
        ' Drive letters are not mapped here, so C:\... is read under the current folder.
        Dim WorkDir As String = Path.Combine(Path.GetTempPath(), "uninstall-" & Guid.NewGuid().ToString("N"))
        Dim SharedFolder As String = Path.Combine(WorkDir, "C:", "Program Files", "Common Files", "Garlarix")
        Directory.CreateDirectory(SharedFolder)
        Dim OldDir As String = Environment.CurrentDirectory
        Try
            ' Another program's 3 GB file, sparse so that it takes no disk space.
            Using Other As New FileStream(Path.Combine(SharedFolder, "other.dat"), FileMode.Create)
                ' 3 × 1024³ is 3,221,225,472 bytes, more than Int32.MaxValue (2,147,483,647), so a
                ' folder size held in a 32-bit integer would overflow here.
                Other.SetLength(3L * 1024 * 1024 * 1024)
            End Using
            Environment.CurrentDirectory = WorkDir
            ClickOk()
            Assert.True(File.Exists(Path.Combine(SharedFolder, "other.dat")))
        Finally
            Environment.CurrentDirectory = OldDir
            Directory.Delete(WorkDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub GetFolderSizeSumsSubfoldersAndIsZeroForMissingPath()
        Dim Root As String = Path.Combine(Path.GetTempPath(), "size-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(Root, "sub"))
        Try
            File.WriteAllText(Path.Combine(Root, "a.txt"), "12345")
            File.WriteAllText(Path.Combine(Root, "sub", "b.txt"), "1234567890")
            Using Form As New Removals()
                ' 15 is the 5 bytes of a.txt plus the 10 bytes of sub\b.txt, since WriteAllText
                ' writes these ASCII strings as UTF-8 without a byte-order mark; with True passed,
                ' the file in the subfolder is counted.
                Assert.Equal(15L, Form.GetFolderSize(Root, True))
                Assert.Equal(0L, Form.GetFolderSize(Path.Combine(Root, "missing"), True))
            End Using
        Finally
            Directory.Delete(Root, True)
        End Try
    End Sub

End Class
