''' <summary>
''' Listing through the main form as menu Run starts it: to a file or the clipboard, with
''' wildcards or regex, and the output-file options.
''' </summary>
Public Class ListingTests
    Inherits TempIniTest

    ''' <summary>
    ''' Sets the options' text editor to a script that copies the file it opens; returns the copy's path.
    ''' </summary>
    Private Function UseCopyingEditor() As String
        ' The script copies the file it is given to opened.txt, so the test can read back which
        ' content the editor was asked to open.
        Dim editor As String = Path.Combine(Folder, "editor.sh")
        File.WriteAllText(editor, "#!/bin/sh" & vbLf & "cp ""$1"" " & Folder & "/opened.txt" & vbLf)
        ' The script only runs once it is executable, so chmod is awaited before it is used.
        Process.Start("chmod", "+x " & editor).WaitForExit()
        ProgramOptions.TextEditor = editor
        Return Path.Combine(Folder, "opened.txt")
    End Function

    ''' <summary>
    ''' These libX11 calls open the display, set the input focus and close the display again.
    ''' </summary>
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XSetInputFocus Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal revertTo As Integer, ByVal time As IntPtr) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal display As IntPtr) As Integer

    ''' <summary>
    ''' Polls every 20 ms for up to 10 seconds until the file exists and is not empty, since the
    ''' editor runs as its own process; after the timeout ReadAllText still runs and fails if the
    ''' file is missing.
    ''' </summary>
    Private Shared Function WaitForFile(ByVal name As String) As String
        Dim until As Date = Date.Now.AddSeconds(10)
        Do Until (File.Exists(name) AndAlso New FileInfo(name).Length > 0) OrElse Date.Now > until
            Threading.Thread.Sleep(20)
        Loop
        Return File.ReadAllText(name)
    End Function

    <Fact>
    Public Sub ListsFilesAndFoldersToAFileWithPathsRelativeToTheListedFolder()
        Dim root As String = MakeTree()
        Dim noRoot As String = root.Substring(1)
        ' %d%p%f gives the full path, %p the path without the leading "/", and %e the folder
        ' relative to the listed one, empty for items at the root.
        Dim form As frmFileLister = ShowForm(root, "%d%p%f|%p|%e%n", Path.Combine(Folder, "out.txt"))
        form.cmbFileDirList.SelectedIndex = FileOrDirListEnum.FilesAndDirs
        Assert.Equal(New String() {
            root & "/sub/deep/c.txt|" & noRoot & "/sub/deep/|sub/deep/",
            root & "/sub/deep\|" & noRoot & "/sub/|sub/",
            root & "/sub/b.log|" & noRoot & "/sub/|sub/",
            root & "/sub\|" & noRoot & "/|",
            root & "/a.txt|" & noRoot & "/|"}, RunAndWait(form))
        ' Only the three files match the pattern, but five lines are written, the two folders
        ' included.
        Assert.Equal("Pattern Matches: 3, Items Output: 5", form.lblCurDir.Text)
    End Sub

    <Fact>
    Public Sub EnterInAComboBoxWritesTheListingOnce()
        Dim root As String = MakeTree()
        Dim form As frmFileLister = ShowForm(root, "%f%n", Path.Combine(Folder, "out.txt"))
        form.cmbSearchPattern.Text = "*.log"
        ' With no window manager, the form is made active by giving its window the X input focus.
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' Revert-to value 2 is X11's RevertToParent; focus goes to the form's own window handle.
        XSetInputFocus(display, form.Handle, 2, IntPtr.Zero)
        XCloseDisplay(display)
        form.cmbSearchPattern.Focus()
        ' On Mono the box and its inner text box both pass the key on to the form's KeyDown.
        SendKeys.SendWait("{ENTER}")
        Dim until As Date = Date.Now.AddSeconds(10)
        ' Messages are pumped until the status label starts with "Pattern", which marks the end of
        ' the run, or 10 seconds pass.
        Do Until form.lblCurDir.Text.StartsWith("Pattern") OrElse Date.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Assert.Equal("Pattern Matches: 1, Items Output: 1", form.lblCurDir.Text)
        ' A single "b.log" line shows the listing was written once even though the key reached
        ' KeyDown twice.
        Assert.Equal(New String() {"b.log"}, File.ReadAllLines(form.cmbOutputFile.Text))
    End Sub

    <Fact>
    Public Sub FilesDirsChoiceTraverseAndSortAreObeyed()
        Dim root As String = MakeTree()
        ' An extra root file "0.txt" gives the sort something to reorder next to a.txt.
        File.WriteAllText(Path.Combine(root, "0.txt"), "")
        Dim form As frmFileLister = ShowForm(root, "%f%n", Path.Combine(Folder, "out.txt"))
        form.chkSort.Checked = True
        form.cmbFileDirList.SelectedIndex = FileOrDirListEnum.DirsOnly
        Assert.Equal(New String() {"deep\", "sub\"}, RunAndWait(form))
        ' Files are still matched and counted when only folders are written.
        Assert.Equal("Pattern Matches: 4, Items Output: 2", form.lblCurDir.Text)
        form.cmbFileDirList.SelectedIndex = FileOrDirListEnum.FilesOnly
        ' Deeper folders come first, and within the root, sorting puts 0.txt before a.txt.
        Assert.Equal(New String() {"c.txt", "b.log", "0.txt", "a.txt"}, RunAndWait(form))
        form.chkRecursive.Checked = False
        form.cmbFileDirList.SelectedIndex = FileOrDirListEnum.FilesAndDirs
        ' Without recursion only the root's own entries appear, its folder before its files.
        Assert.Equal(New String() {"sub\", "0.txt", "a.txt"}, RunAndWait(form))
    End Sub

    <Fact>
    Public Sub FolderLineReportsTheSizeOfTheMatchedFilesDirectlyInside()
        Dim root As String = MakeTree()
        File.WriteAllText(Path.Combine(root, "sub", "e.txt"), "eeeee")
        Dim form As frmFileLister = ShowForm(root, "%f %s{B}%n", Path.Combine(Folder, "out.txt"))
        form.chkSort.Checked = True
        form.cmbSearchPattern.Text = "*.txt"
        form.cmbFileDirList.SelectedIndex = FileOrDirListEnum.FilesAndDirs
        ' A folder's size counts only matched files directly inside it: deep is 3B from c.txt, and
        ' sub is 5B from e.txt alone, since b.log does not match and c.txt lies one level lower.
        Assert.Equal(New String() {"c.txt 3B", "deep\ 3B", "e.txt 5B", "sub\ 5B", "a.txt 1B"}, RunAndWait(form))
    End Sub

    <Fact>
    Public Sub SeveralWildcardPatternsListTheFilesOfEach()
        Dim root As String = MakeTree()
        Dim form As frmFileLister = ShowForm(root, "%f%n", Path.Combine(Folder, "out.txt"))
        ' The default delimiter is "|", so this text is two patterns, whose results are merged.
        form.cmbSearchPattern.Text = "*.log|*.txt"
        Assert.Equal(New String() {"c.txt", "b.log", "a.txt"}, RunAndWait(form))
    End Sub

    <Fact>
    Public Sub WildcardPatternsSplitOnTheOptionsDelimiterSkippingEmptyPieces()
        Dim root As String = MakeTree()
        Dim form As frmFileLister = ShowForm(root, "%f%n", Path.Combine(Folder, "out.txt"))
        ProgramOptions.SearchPatternDelim = ";"c
        form.chkRecursive.Checked = False
        ' Results of several pieces are sorted, and a file matching two pieces is listed twice.
        form.cmbSearchPattern.Text = "a*;;*.txt;"
        ' Empty pieces between ";;" and after the last ";" are skipped; "a*" and "*.txt" both
        ' match a.txt, so it appears twice.
        Assert.Equal(New String() {"a.txt", "a.txt"}, RunAndWait(form))
    End Sub

    <Fact>
    Public Sub RegexMatchesFileNamesAndFillsCaptureGroups()
        Dim root As String = MakeTree()
        Dim form As frmFileLister = ShowForm(root, "%v{1}-%v{2}-%v-%v{9}|%f%n", Path.Combine(Folder, "out.txt"))
        form.chkRegex.Checked = True
        form.cmbSearchPattern.Text = "^(\w)\.(txt)$"
        ' Group 1 is the letter, group 2 "txt", bare %v the full match, and group 9 does not
        ' exist, so it writes nothing.
        Assert.Equal(New String() {"c-txt-c.txt-|c.txt", "a-txt-a.txt-|a.txt"}, RunAndWait(form))
    End Sub

    <Fact>
    Public Sub RegexInvertAndFullPathChangeWhatMatches()
        Dim root As String = MakeTree()
        Dim form As frmFileLister = ShowForm(root, "%v|%f%n", Path.Combine(Folder, "out.txt"))
        form.chkRegex.Checked = True
        form.cmbSearchPattern.Text = "\.txt$"
        form.chkReverseMatching.Checked = True
        ' Inverted hits have no groups.
        Assert.Equal(New String() {"|b.log"}, RunAndWait(form))
        form.chkReverseMatching.Checked = False
        form.chkFullPath.Checked = True
        ' With full-path matching, "sub/\w" finds "sub/d" in the path of c.txt and "sub/b" in the
        ' path of b.log, and %v writes that match.
        form.cmbSearchPattern.Text = "sub/\w"
        Assert.Equal(New String() {"sub/d|c.txt", "sub/b|b.log"}, RunAndWait(form))
        ' Unchecking regex clears both options.
        form.chkRegex.Checked = False
        Assert.False(form.chkFullPath.Checked Or form.chkFullPath.Enabled)
    End Sub

    <Fact>
    Public Sub AnOutputFolderThatCannotBeMadeIsReportedAndEndsTheRun()
        Dim root As String = MakeTree()
        ' The output folder would sit under a.txt, which is a file, so it cannot be made.
        Dim form As frmFileLister = ShowForm(root, "%f%n", Path.Combine(root, "a.txt", "out.txt"))
        Dim caption As String = Nothing
        WithDialogs(Sub() RunToEnd(form),
                    Sub(dialog)
                        caption = dialog.Text
                        dialog.Close()
                    End Sub)
        ' The failure is shown in a "File Error" box, and the run ends with the menu back to
        ' "Run".
        Assert.Equal("File Error", caption)
        Assert.Equal("Run", form.mnuRun.Text)
    End Sub

    <Fact>
    Public Sub CopiesTheListingToTheClipboardTrimmed()
        Dim root As String = MakeTree()
        ' With no output file the listing goes to the clipboard; the final line break is trimmed,
        ' but the space written before it by "%f %n" stays.
        Dim form As frmFileLister = ShowForm(root, "%f %n")
        form.cmbSearchPattern.Text = "*.txt"
        RunAndWait(form)
        Assert.Equal("c.txt " & vbCrLf & "a.txt", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub AppendedOutputIsOpenedInTheTextEditorWhenTheRunCompletes()
        Dim root As String = MakeTree()
        Dim output As String = Path.Combine(Folder, "out.txt")
        File.WriteAllText(output, "before" & vbCrLf)
        Dim form As frmFileLister = ShowForm(root, "%f%n", output)
        Dim opened As String = UseCopyingEditor()
        form.cmbSearchPattern.Text = "*.log"
        form.chkAppendOutput.Checked = True
        form.chkOpenComplete.Checked = True
        ' Appending keeps the earlier "before" line ahead of the new listing.
        Assert.Equal(New String() {"before", "b.log"}, RunAndWait(form))
        ' The editor must receive the finished file, including the appended line.
        Assert.Equal(File.ReadAllText(output), WaitForFile(opened))
    End Sub

    <Fact>
    Public Sub BufferedOutputIsCompleteAndExecuteFallsBackToTheEditor()
        Dim root As String = MakeTree()
        Dim form As frmFileLister = ShowForm(root, "%f%n", Path.Combine(Folder, "out.txt"))
        Dim opened As String = UseCopyingEditor()
        form.chkBufferOutput.Checked = True
        form.chkOpenComplete.Checked = True
        ' Open and Execute exclude each other.
        form.chkExecComplete.Checked = True
        Assert.False(form.chkOpenComplete.Checked)
        ' Buffered output must still contain every line once the run is done.
        Assert.Equal(New String() {"c.txt", "b.log", "a.txt"}, RunAndWait(form))
        ' No program here opens a .txt file, so the text editor is used instead.
        Assert.Equal(File.ReadAllText(Path.Combine(Folder, "out.txt")), WaitForFile(opened))
    End Sub

    <Fact>
    Public Sub RunAgainStopsTheRunAndEnablesTheControls()
        Dim root As String = MakeTree()
        Dim form As frmFileLister = ShowForm(root, "%f%n", Path.Combine(Folder, "out.txt"))
        form.mnuRun.PerformClick()
        ' The listing waits for the form to show its progress, so it is stopped before any line.
        Threading.Thread.Sleep(300)
        Assert.Equal("Stop", form.mnuRun.Text)
        Assert.False(form.fraOptions.Enabled Or form.mnuReset.Enabled)
        ' A second click while "Stop" is shown ends the run at once and gives the controls back.
        form.mnuRun.PerformClick()
        Assert.Equal("Run", form.mnuRun.Text)
        Assert.True(form.fraOptions.Enabled And form.mnuReset.Enabled)
        ' Messages are pumped for about 100 ms so a stopped run has time to write anything it
        ' still would; the output file must stay empty.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Next
        Assert.Equal("", File.ReadAllText(Path.Combine(Folder, "out.txt")))
    End Sub
End Class
