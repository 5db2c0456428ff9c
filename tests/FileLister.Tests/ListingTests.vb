''' <summary>
''' Listing a folder to a file, through the main form as menu Run starts it.
''' </summary>
Public Class ListingTests
    Inherits TempIniTest

    <Fact>
    Public Sub ListsFilesAndFoldersToAFileWithPathsRelativeToTheListedFolder()
        Dim root As String = Path.Combine(Folder, "lt")
        Directory.CreateDirectory(Path.Combine(root, "sub", "deep"))
        File.WriteAllText(Path.Combine(root, "a.txt"), "a")
        File.WriteAllText(Path.Combine(root, "sub", "b.log"), "bb")
        File.WriteAllText(Path.Combine(root, "sub", "deep", "c.txt"), "ccc")
        Dim output As String = Path.Combine(Folder, "out.txt")
        Dim noRoot As String = root.Substring(1)
        Using form As New frmFileLister
            form.Show()
            form.cmbPath.Text = root
            form.cmbFormat.Text = "%d%p%f|%p|%e%n"
            form.cmbFileDirList.SelectedIndex = FileOrDirListEnum.FilesAndDirs
            form.cmbOutputFile.Text = output
            RunAndWait(form)
            Assert.Equal("Pattern Matches: 3, Items Output: 5", form.lblCurDir.Text)
            form.Close()
        End Using
        Assert.Equal(New String() {
            root & "/sub/deep/c.txt|" & noRoot & "/sub/deep/|sub/deep/",
            root & "/sub/deep\|" & noRoot & "/sub/|sub/",
            root & "/sub/b.log|" & noRoot & "/sub/|sub/",
            root & "/sub\|" & noRoot & "/|",
            root & "/a.txt|" & noRoot & "/|"}, File.ReadAllLines(output))
    End Sub
End Class
