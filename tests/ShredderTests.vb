' One test at a time: the shredders and the form share the UI thread's message pump.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ShredderTests
    Implements IDisposable

    ''' <summary>
    ''' Every test instance gets its own GUID-named root, so files left by one test cannot affect
    ''' another test's emptiness check; Dispose deletes the root recursively.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "shred-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Root)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
    End Sub

    ''' <summary>Root files, a read-only file and two levels of subfolders under Root\tree.</summary>
    Private Function MakeTree() As String
        Dim Tree As String = Path.Combine(Root, "tree")
        Directory.CreateDirectory(Path.Combine(Tree, "sub", "deeper"))
        File.WriteAllText(Path.Combine(Tree, "a.txt"), "secret a")
        File.WriteAllText(Path.Combine(Tree, "b.txt"), "secret b")
        File.WriteAllText(Path.Combine(Tree, "sub", "c.txt"), "secret c")
        File.WriteAllText(Path.Combine(Tree, "sub", "deeper", "d.txt"), "secret d")
        ' The read-only b.txt checks that folder shredding also removes files whose attribute
        ' would make a plain delete fail.
        File.SetAttributes(Path.Combine(Tree, "b.txt"), FileAttributes.ReadOnly)
        Return Tree
    End Function

    <Fact>
    Public Sub FolderShredderShredFolderLeavesNothing()
        Dim Tree As String = MakeTree()
        Call New FolderShredder().ShredFolder(Tree, 1)
        ' Checking Root rather than Tree confirms that the tree folder itself is gone, not only
        ' its contents.
        Assert.Empty(Directory.GetFileSystemEntries(Root))
    End Sub

    <Fact>
    Public Sub FolderShredderShredFileWritesLastPassByte()
        Dim FilePath As String = Path.Combine(Root, "f.txt")
        File.WriteAllText(FilePath, "hello")
        File.SetAttributes(FilePath, FileAttributes.ReadOnly)
        Call New FolderShredder().ShredFile(FilePath, 1, False)
        ' Two passes, "1" then "2", each writing one byte more than the file held.
        Assert.Equal("222222", File.ReadAllText(FilePath))
    End Sub

    <Fact>
    Public Sub FolderShredderShredFileOnMissingFileIsSilent()
        Call New FolderShredder().ShredFile(Path.Combine(Root, "missing.txt"), 1, False)
        ' An empty Root shows that a missing file makes ShredFile neither throw nor create the
        ' file.
        Assert.Empty(Directory.GetFileSystemEntries(Root))
    End Sub

    <Fact>
    Public Sub Shredder1ShredFolderLeavesNothing()
        Dim Tree As String = MakeTree()
        Call New Shredder1().ShredFolder(Tree, 1)
        Assert.Empty(Directory.GetFileSystemEntries(Root))
    End Sub

    <Fact>
    Public Sub Shredder1ShredFileOverwritesContent()
        Dim FilePath As String = Path.Combine(Root, "f.txt")
        File.WriteAllText(FilePath, "hello")
        Call New Shredder1().ShredFile(FilePath, 2, False)
        ' "hello" is 5 bytes and the result is six '3' characters, so the last pass writes one
        ' byte past the original length.
        Assert.Equal("333333", File.ReadAllText(FilePath))
    End Sub

End Class
