''' <summary>
''' The menus, buttons and dialogs of the main form, answered as a person would.
''' </summary>
Public Class DialogTests
    Inherits TempIniTest

    ''' <summary>
    ''' Double-clicks the selected item of a list, as the dialogs' pick lists expect.
    ''' </summary>
    Private Shared Sub DoubleClick(ByVal list As ListBox, ByVal index As Integer)
        ' OnDoubleClick is protected on Control, so it is called through CallPrivate after the
        ' index is set, raising DoubleClick on the chosen item.
        list.SelectedIndex = index
        CallPrivate(list, "OnDoubleClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub PlusMenuInsertsTheDirectiveBuiltInItsDialogAtTheCaret()
        ' The format box starts as "%n" with the caret before it, so an insert goes in front of
        ' the "%n".
        Dim form As frmFileLister = ShowForm(Folder, "%n")
        ' WithDialogs performs the first action and answers each dialog that opens with the next
        ' handler in order; menu item 3 opens the size dialog.
        WithDialogs(Sub() form.mnuInsFormat.MenuItems(3).PerformClick(),
                    Sub(dialog)
                        Dim size As frmSizeDiag = dialog
                        ' Order index 2 comes out as the KB unit in the inserted directive.
                        size.cmbOrder.SelectedIndex = 2
                        size.cmdOK.PerformClick()
                    End Sub)
        Assert.Equal("%s{KB,}%n", form.cmbFormat.Text)
        ' The caret ends up after the directive just inserted, so menu item 0 puts "%f" between it
        ' and "%n".
        form.mnuInsFormat.MenuItems(0).PerformClick()
        Assert.Equal("%s{KB,}%f%n", form.cmbFormat.Text)
        ' The default-format button replaces the whole text instead of inserting at the caret.
        form.cmdDefFormat.PerformClick()
        Assert.Equal("%d%p%f%n", form.cmbFormat.Text)
    End Sub

    <Fact>
    Public Sub FormatDialogsReturnWhatIsPickedAndNothingWhenCancelled()
        Dim form As frmFileLister = ShowForm(Folder, "")
        ' Regex is switched on with a pattern holding capturing and non-capturing groups, so the
        ' group dialog of menu item 12 has groups to list.
        form.chkRegex.Checked = True
        form.cmbSearchPattern.Text = "^((\w)\w*)(?:x)(\d)$"
        ' Eight clicks open eight dialogs, answered in the order below; the dialog of item 5 is
        ' closed and adds nothing to the format.
        WithDialogs(Sub()
                        form.mnuInsFormat.MenuItems(4).PerformClick()
                        form.mnuInsFormat.MenuItems(5).PerformClick()
                        form.mnuInsFormat.MenuItems(6).PerformClick()
                        form.mnuInsFormat.MenuItems(7).PerformClick()
                        form.mnuInsFormat.MenuItems(9).PerformClick()
                        form.mnuInsFormat.MenuItems(11).PerformClick()
                        form.mnuInsFormat.MenuItems(11).PerformClick()
                        form.mnuInsFormat.MenuItems(12).PerformClick()
                    End Sub,
                    Sub(dialog)
                        Dim dates As frmDateDiag = dialog
                        ' Standard entry 1 is written as "D", and picking it leaves the pattern
                        ' box disabled.
                        DoubleClick(dates.lstStandard, 1)
                        Assert.False(dates.txtPattern.Enabled)
                        dates.cmdOK.PerformClick()
                    End Sub,
                    Sub(dialog) dialog.Close(),
                    Sub(dialog)
                        ' One letter on the Custom tab, the day, is marked as a custom pattern.
                        Dim dates As frmDateDiag = dialog
                        dates.tabPattern.SelectedIndex = 1
                        ' The custom pick comes back wrapped as "%a{%d}", with the day letter
                        ' after a percent sign.
                        DoubleClick(dates.lstCustom, 0)
                        dates.cmdOK.PerformClick()
                    End Sub,
                    Sub(dialog)
                        Dim attribs As frmAttribDiag = dialog
                        ' The two picks are appended to each other and together give "RSp".
                        DoubleClick(attribs.lstPatternSelect, 2)
                        DoubleClick(attribs.lstPatternSelect, 7)
                        attribs.cmdOK.PerformClick()
                    End Sub,
                    Sub(dialog)
                        Dim hash As frmHashDiag = dialog
                        ' Algorithm index 3 is written as "SHA256".
                        hash.cmbAlgorithm.SelectedIndex = 3
                        hash.cmdOK.PerformClick()
                    End Sub,
                    Sub(dialog)
                        Dim counter As frmCounterDiag = dialog
                        ' With start and step left blank, the directive keeps them as empty fields
                        ' and quotes the space, giving %i{, , 3, " "}.
                        counter.txtPadLen.Text = "3"
                        counter.txtPadChar.Text = " "
                        counter.cmdOK.PerformClick()
                    End Sub,
                    Sub(dialog)
                        Dim counter As frmCounterDiag = dialog
                        ' The default button ends the dialog with a bare "%i" and no options.
                        counter.cmdDefault.PerformClick()
                    End Sub,
                    Sub(dialog)
                        Dim groups As frmGroupDiag = dialog
                        ' Only capturing groups are listed, a nested one after the group holding it.
                        Assert.Equal(New Object() {"Group 0: Full Match", "Group 1: ((\w)\w*)", "Group 2: (\w)", "Group 3: (\d)"}, groups.lstGroupSelect.Items.Cast(Of Object).ToArray())
                        ' Index 3 is "Group 3: (\d)", so the directive written is "%v{3}".
                        groups.lstGroupSelect.SelectedIndex = 3
                        groups.cmdOK.PerformClick()
                    End Sub)
        Assert.Equal("%m{D}%a{%d}%x{RSp}%z{SHA256}%i{, , 3, "" ""}%i%v{3}", form.cmbFormat.Text)
    End Sub

    <Fact>
    Public Sub OptionsAreUsedByLaterRunsAndKeptForTheNextStart()
        ' MakeTree's files are a.txt of 1 byte, sub/b.log of 2 bytes and sub/deep/c.txt of 3
        ' bytes, as the sizes asserted across these tests show.
        Dim root As String = MakeTree()
        Dim form As frmFileLister = ShowForm(root, "%f %s%n", Path.Combine(Folder, "out.txt"))
        WithDialogs(Sub() form.mnuOptions.PerformClick(),
                    Sub(dialog)
                        Dim options As frmOptionsDiag = dialog
                        options.txtEditor.Text = "vi"
                        options.txtDelimiter.Text = ";"
                        ' The default-size button opens a size dialog of its own, answered by the
                        ' second handler: order 1 is bytes, "B", with grouping off.
                        options.cmdDefFilesize.PerformClick()
                        options.cmdOK.PerformClick()
                    End Sub,
                    Sub(dialog)
                        Dim size As frmSizeDiag = dialog
                        size.cmbOrder.SelectedIndex = 1
                        size.chkGrouping.Checked = False
                        size.cmdOK.PerformClick()
                    End Sub)
        ' The new ";" delimiter splits this text into "*.log" and "a*", and the bare "%s" uses the
        ' new default unit, so b.log shows as 2B.
        form.cmbSearchPattern.Text = "*.log;a*"
        Assert.Equal(New String() {"b.log 2B", "a.txt 1B"}, RunAndWait(form))
        form.Close()
        ' With ProgramOptions set to Nothing, the fresh form must load the options from the INI
        ' file again, proving they were saved when OK was pressed.
        ProgramOptions = Nothing
        ShowForm()
        Assert.Equal("vi", ProgramOptions.TextEditor)
        Assert.Equal(";"c, ProgramOptions.SearchPatternDelim)
        Assert.Equal("B", ProgramOptions.DefaultFilesizeFormat)
    End Sub

    <Fact>
    Public Sub CancellingTheDateAndAttributesDialogsOfOptionsKeepsTheirBoxes()
        Dim form As frmFileLister = ShowForm()
        WithDialogs(Sub() form.mnuOptions.PerformClick(),
                    Sub(dialog)
                        Dim options As frmOptionsDiag = dialog
                        options.txtDefDate.Text = "yyyy"
                        options.txtDefAttrib.Text = "RH"
                        ' Each button opens its dialog, which is closed without OK; the boxes must
                        ' keep "yyyy" and "RH", and those values are saved.
                        options.cmdDefDate.PerformClick()
                        options.cmdDefAttrib.PerformClick()
                        options.cmdOK.PerformClick()
                    End Sub,
                    Sub(dialog) dialog.Close(),
                    Sub(dialog) dialog.Close())
        Assert.Equal("yyyy", ProgramOptions.DefaultDateTimeFormat)
        Assert.Equal("RH", ProgramOptions.DefaultAttribFormat)
    End Sub

    <Fact>
    Public Sub SuccessfulRunsKeepTheLastTwentyEntriesOfEachCombo()
        Dim root As String = MakeTree()
        ' There are 25 stored paths; after a run the run's root goes first and the list is cut to
        ' 20, so /p0 to /p18 follow it and /p19 to /p24 are dropped.
        WriteKey("Paths", "Count", "25")
        For i As Integer = 0 To 24
            WriteKey("Paths", "Path" & i, "/p" & i)
        Next
        ' "%f%n" is already stored as the second format, so the run moves it to the front instead
        ' of adding a duplicate.
        WriteKey("LineFormats", "Count", "2")
        WriteKey("LineFormats", "Format0", "%g%n")
        WriteKey("LineFormats", "Format1", "%f%n")
        Dim output As String = Path.Combine(Folder, "out.txt")
        Dim form As frmFileLister = ShowForm(root, "%f%n", output)
        ' The search pattern and output file had nothing stored, so each list holds only the value
        ' of this run.
        form.cmbSearchPattern.Text = "a*"
        RunAndWait(form)
        form.Close()
        form = ShowForm()
        Assert.Equal(20, form.cmbPath.Items.Count)
        Assert.Equal(root, form.cmbPath.Items(0))
        Assert.Equal("/p18", form.cmbPath.Items(19))
        Assert.Equal(New Object() {"a*"}, form.cmbSearchPattern.Items.Cast(Of Object).ToArray())
        Assert.Equal(New Object() {"%f%n", "%g%n"}, form.cmbFormat.Items.Cast(Of Object).ToArray())
        Assert.Equal(New Object() {output}, form.cmbOutputFile.Items.Cast(Of Object).ToArray())
    End Sub

    <Fact>
    Public Sub BrowseButtonsPutTheChosenFolderAndFileInTheirBoxes()
        ' The path and output boxes start empty, so what the browse buttons put there is plain to
        ' see.
        Dim form As frmFileLister = ShowForm("", "%f%n", "")
        Dim chosen As String = Path.Combine(Folder, "chosen.txt")
        WithDialogs(Sub() form.cmdOutputFileBrowse.PerformClick(),
                    Sub(dialog)
                        ' The path is typed into the dialog's focused control and its accept
                        ' button is pressed, as a person would choose a file.
                        dialog.ActiveControl.Text = chosen
                        CType(dialog.AcceptButton, Button).PerformClick()
                    End Sub)
        Assert.Equal(chosen, form.cmbOutputFile.Text)
        ' Choosing an output file also stores its folder under General/LastOutputDirectory.
        Assert.Equal(Folder, ReadStringKey("General", "LastOutputDirectory"))
        WithDialogs(Sub() form.cmdPathBrowse.PerformClick(),
                    Sub(dialog)
                        Dim tree As TreeView = dialog.Controls.OfType(Of TreeView).First()
                        ' The first child of the tree's first node is expected to be the user's
                        ' Personal folder, which the path box then shows.
                        tree.SelectedNode = tree.Nodes(0).Nodes(0)
                        CType(dialog.AcceptButton, Button).PerformClick()
                    End Sub)
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal), form.cmbPath.Text)
    End Sub

    <Fact>
    Public Sub DroppedItemsAreListedInsteadOfThePathUntilTheBoxIsCleared()
        Dim root As String = MakeTree()
        Dim form As frmFileLister = ShowForm("", "%f%n", Path.Combine(Folder, "out.txt"))
        ' One file and one folder are dropped, so the listing must cover both the file itself and
        ' the folder's contents.
        Dim dropped As New DataObject(DataFormats.FileDrop, New String() {Path.Combine(root, "a.txt"), Path.Combine(root, "sub")})
        CallPrivate(form.DropBox, "OnDragDrop", New DragEventArgs(dropped, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        ' A drop shows the dropped-items box, forces regex on and locks it, disables the path box
        ' and sets the pattern to ".*".
        Assert.True(form.DropBoxFull.Visible And form.chkRegex.Checked)
        Assert.False(form.cmbPath.Enabled Or form.chkRegex.Enabled)
        Assert.Equal(".*", form.cmbSearchPattern.Text)
        ' The run lists the dropped items instead of the path box: c.txt and b.log from inside
        ' sub, then the dropped a.txt.
        Assert.Equal(New String() {"c.txt", "b.log", "a.txt"}, RunAndWait(form))
        ' Clicking the full drop box clears the drop and gives back the path box and the regex
        ' choice.
        CallPrivate(form.DropBoxFull, "OnClick", EventArgs.Empty)
        Assert.True(form.DropBox.Visible And form.cmbPath.Enabled And form.chkRegex.Enabled)
        Assert.False(form.DropBoxFull.Visible)
    End Sub

    <Fact>
    Public Sub ResetPutsEveryFieldBackToItsStartValue()
        Dim form As frmFileLister = ShowForm(Folder, "%f%n")
        Dim dropped As New DataObject(DataFormats.FileDrop, New String() {Folder})
        ' A drop is made as well, so the reset must also undo the drop state.
        CallPrivate(form.DropBox, "OnDragDrop", New DragEventArgs(dropped, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        form.chkFullPath.Checked = True
        form.chkRecursive.Checked = False
        form.chkSort.Checked = True
        form.cmbFileDirList.SelectedIndex = 0
        form.cmbOutputFile.Text = "out.txt"
        form.chkAppendOutput.Checked = True
        form.chkBufferOutput.Checked = True
        form.chkOpenComplete.Checked = True
        ' Reset empties the text boxes, sets the pattern to "*" and list choice 1, turns recursion
        ' and file output on, and turns every other box shown here off.
        form.mnuReset.PerformClick()
        Assert.Equal("", form.cmbPath.Text & form.cmbFormat.Text & form.cmbOutputFile.Text)
        Assert.Equal("*", form.cmbSearchPattern.Text)
        Assert.Equal(1, form.cmbFileDirList.SelectedIndex)
        Assert.True(form.chkRecursive.Checked And form.optOutputFile.Checked And form.DropBox.Visible And form.cmbPath.Enabled)
        Assert.False(form.chkRegex.Checked Or form.chkFullPath.Checked Or form.chkSort.Checked Or form.chkAppendOutput.Checked Or
                     form.chkBufferOutput.Checked Or form.chkOpenComplete.Checked Or form.DropBoxFull.Visible)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        Dim form As frmFileLister = ShowForm()
        Dim version As String = Nothing
        WithDialogs(Sub() form.mnuAbout.PerformClick(),
                    Sub(dialog)
                        version = CType(dialog, frmAbout).lblVersion.Text
                        dialog.Close()
                    End Sub)
        ' The version shows only two numbers, major and minor.
        Assert.Matches("^Version: \d+\.\d+$", version)
    End Sub

    <Fact>
    Public Sub HelpSaysWhenTheHelpFileIsMissing()
        Dim form As frmFileLister = ShowForm()
        Dim caption As String = Nothing, text As Object = Nothing
        WithDialogs(Sub() form.mnuHelp.PerformClick(),
                    Sub(dialog)
                        caption = dialog.Text
                        ' The message box's text is kept in its non-public instance field
                        ' msgbox_text, so it is read by reflection before the box is closed.
                        text = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog)
                        dialog.Close()
                    End Sub)
        Assert.Equal("Help Error", caption)
        ' The missing help file is reported in a box captioned "Help Error" that names "help.chm".
        Assert.Equal("Help file (""help.chm"") could not be found.", text)
    End Sub
End Class
