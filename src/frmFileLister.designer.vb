Partial Class frmFileLister
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents fraOptions As System.Windows.Forms.GroupBox
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents cmdPathBrowse As System.Windows.Forms.Button
    Friend WithEvents lblFormat As System.Windows.Forms.Label
    Friend WithEvents cmdInsFormat As System.Windows.Forms.Button
    Friend WithEvents cmdDefFormat As System.Windows.Forms.Button
    Friend WithEvents fraOutput As System.Windows.Forms.GroupBox
    Friend WithEvents chkRecursive As System.Windows.Forms.CheckBox
    Friend WithEvents optOutputClipboard As System.Windows.Forms.RadioButton
    Friend WithEvents optOutputFile As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOutputFileBrowse As System.Windows.Forms.Button
    Friend WithEvents chkExecComplete As System.Windows.Forms.CheckBox
    Friend WithEvents chkOpenComplete As System.Windows.Forms.CheckBox
    Friend WithEvents lblPattern As System.Windows.Forms.Label
    Friend WithEvents chkRegex As System.Windows.Forms.CheckBox
    Friend WithEvents chkAppendOutput As System.Windows.Forms.CheckBox
    Friend WithEvents chkBufferOutput As System.Windows.Forms.CheckBox
    Friend WithEvents cmbPath As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSearchPattern As System.Windows.Forms.ComboBox
    Friend WithEvents chkFullPath As System.Windows.Forms.CheckBox
    Friend WithEvents cmbOutputFile As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFileDirList As System.Windows.Forms.ComboBox
    Friend WithEvents mnuInsFormat As System.Windows.Forms.ContextMenu
    Friend WithEvents lblCurDir As System.Windows.Forms.Label
    Friend WithEvents chkSort As System.Windows.Forms.CheckBox
    Friend WithEvents OpenDirDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents DropBox As System.Windows.Forms.PictureBox
    Friend WithEvents DropBoxFull As System.Windows.Forms.PictureBox
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents mnuRun As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReset As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents chkReverseMatching As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFileLister))
        Me.fraOptions = New System.Windows.Forms.GroupBox
        Me.chkSort = New System.Windows.Forms.CheckBox
        Me.cmbFileDirList = New System.Windows.Forms.ComboBox
        Me.cmbSearchPattern = New System.Windows.Forms.ComboBox
        Me.cmbPath = New System.Windows.Forms.ComboBox
        Me.chkRegex = New System.Windows.Forms.CheckBox
        Me.chkRecursive = New System.Windows.Forms.CheckBox
        Me.fraOutput = New System.Windows.Forms.GroupBox
        Me.chkExecComplete = New System.Windows.Forms.CheckBox
        Me.chkBufferOutput = New System.Windows.Forms.CheckBox
        Me.cmbOutputFile = New System.Windows.Forms.ComboBox
        Me.chkAppendOutput = New System.Windows.Forms.CheckBox
        Me.chkOpenComplete = New System.Windows.Forms.CheckBox
        Me.cmdOutputFileBrowse = New System.Windows.Forms.Button
        Me.optOutputFile = New System.Windows.Forms.RadioButton
        Me.optOutputClipboard = New System.Windows.Forms.RadioButton
        Me.cmdPathBrowse = New System.Windows.Forms.Button
        Me.lblPath = New System.Windows.Forms.Label
        Me.lblPattern = New System.Windows.Forms.Label
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.cmdDefFormat = New System.Windows.Forms.Button
        Me.cmdInsFormat = New System.Windows.Forms.Button
        Me.lblFormat = New System.Windows.Forms.Label
        Me.DropBox = New System.Windows.Forms.PictureBox
        Me.DropBoxFull = New System.Windows.Forms.PictureBox
        Me.mnuInsFormat = New System.Windows.Forms.ContextMenu
        Me.lblCurDir = New System.Windows.Forms.Label
        Me.OpenDirDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.MainMenu = New System.Windows.Forms.MainMenu
        Me.mnuRun = New System.Windows.Forms.MenuItem
        Me.mnuReset = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.chkReverseMatching = New System.Windows.Forms.CheckBox
        Me.chkFullPath = New System.Windows.Forms.CheckBox
        Me.fraOptions.SuspendLayout()
        Me.fraOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraOptions
        '
        Me.fraOptions.Controls.Add(Me.chkFullPath)
        Me.fraOptions.Controls.Add(Me.chkReverseMatching)
        Me.fraOptions.Controls.Add(Me.chkSort)
        Me.fraOptions.Controls.Add(Me.cmbFileDirList)
        Me.fraOptions.Controls.Add(Me.cmbSearchPattern)
        Me.fraOptions.Controls.Add(Me.cmbPath)
        Me.fraOptions.Controls.Add(Me.chkRegex)
        Me.fraOptions.Controls.Add(Me.chkRecursive)
        Me.fraOptions.Controls.Add(Me.fraOutput)
        Me.fraOptions.Controls.Add(Me.cmdPathBrowse)
        Me.fraOptions.Controls.Add(Me.lblPath)
        Me.fraOptions.Controls.Add(Me.lblPattern)
        Me.fraOptions.Controls.Add(Me.cmbFormat)
        Me.fraOptions.Controls.Add(Me.cmdDefFormat)
        Me.fraOptions.Controls.Add(Me.cmdInsFormat)
        Me.fraOptions.Controls.Add(Me.lblFormat)
        Me.fraOptions.Controls.Add(Me.DropBox)
        Me.fraOptions.Controls.Add(Me.DropBoxFull)
        Me.fraOptions.Location = New System.Drawing.Point(3, 22)
        Me.fraOptions.Name = "fraOptions"
        Me.fraOptions.Size = New System.Drawing.Size(389, 246)
        Me.fraOptions.TabIndex = 1
        Me.fraOptions.TabStop = False
        Me.fraOptions.Text = "Options"
        '
        'chkSort
        '
        Me.chkSort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSort.Location = New System.Drawing.Point(154, 131)
        Me.chkSort.Name = "chkSort"
        Me.chkSort.Size = New System.Drawing.Size(83, 17)
        Me.chkSort.TabIndex = 9
        Me.chkSort.Text = "Sort Results"
        '
        'cmbFileDirList
        '
        Me.cmbFileDirList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileDirList.Items.AddRange(New Object() {"List Files + Dirs", "List Files Only", "List Dirs Only"})
        Me.cmbFileDirList.Location = New System.Drawing.Point(274, 129)
        Me.cmbFileDirList.Name = "cmbFileDirList"
        Me.cmbFileDirList.Size = New System.Drawing.Size(108, 21)
        Me.cmbFileDirList.TabIndex = 10
        '
        'cmbSearchPattern
        '
        Me.cmbSearchPattern.AllowDrop = True
        Me.cmbSearchPattern.Location = New System.Drawing.Point(91, 48)
        Me.cmbSearchPattern.Name = "cmbSearchPattern"
        Me.cmbSearchPattern.Size = New System.Drawing.Size(294, 21)
        Me.cmbSearchPattern.TabIndex = 3
        Me.cmbSearchPattern.Text = "*"
        '
        'cmbPath
        '
        Me.cmbPath.AllowDrop = True
        Me.cmbPath.Location = New System.Drawing.Point(42, 20)
        Me.cmbPath.Name = "cmbPath"
        Me.cmbPath.Size = New System.Drawing.Size(273, 21)
        Me.cmbPath.TabIndex = 1
        '
        'chkRegex
        '
        Me.chkRegex.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRegex.Location = New System.Drawing.Point(26, 75)
        Me.chkRegex.Name = "chkRegex"
        Me.chkRegex.Size = New System.Drawing.Size(80, 16)
        Me.chkRegex.TabIndex = 4
        Me.chkRegex.Text = "Use Regex"
        '
        'chkRecursive
        '
        Me.chkRecursive.Checked = True
        Me.chkRecursive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRecursive.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRecursive.Location = New System.Drawing.Point(10, 131)
        Me.chkRecursive.Name = "chkRecursive"
        Me.chkRecursive.Size = New System.Drawing.Size(135, 17)
        Me.chkRecursive.TabIndex = 8
        Me.chkRecursive.Text = "Traverse Subdirectories"
        '
        'fraOutput
        '
        Me.fraOutput.Controls.Add(Me.chkExecComplete)
        Me.fraOutput.Controls.Add(Me.chkBufferOutput)
        Me.fraOutput.Controls.Add(Me.cmbOutputFile)
        Me.fraOutput.Controls.Add(Me.chkAppendOutput)
        Me.fraOutput.Controls.Add(Me.chkOpenComplete)
        Me.fraOutput.Controls.Add(Me.cmdOutputFileBrowse)
        Me.fraOutput.Controls.Add(Me.optOutputFile)
        Me.fraOutput.Controls.Add(Me.optOutputClipboard)
        Me.fraOutput.Location = New System.Drawing.Point(4, 157)
        Me.fraOutput.Name = "fraOutput"
        Me.fraOutput.Size = New System.Drawing.Size(381, 85)
        Me.fraOutput.TabIndex = 11
        Me.fraOutput.TabStop = False
        Me.fraOutput.Text = "Output"
        '
        'chkExecComplete
        '
        Me.chkExecComplete.Enabled = False
        Me.chkExecComplete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkExecComplete.Location = New System.Drawing.Point(306, 60)
        Me.chkExecComplete.Name = "chkExecComplete"
        Me.chkExecComplete.Size = New System.Drawing.Size(59, 17)
        Me.chkExecComplete.TabIndex = 18
        Me.chkExecComplete.Text = "Execute"
        '
        'chkBufferOutput
        '
        Me.chkBufferOutput.Enabled = False
        Me.chkBufferOutput.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkBufferOutput.Location = New System.Drawing.Point(28, 60)
        Me.chkBufferOutput.Name = "chkBufferOutput"
        Me.chkBufferOutput.Size = New System.Drawing.Size(84, 17)
        Me.chkBufferOutput.TabIndex = 15
        Me.chkBufferOutput.Text = "Buffer Output"
        '
        'cmbOutputFile
        '
        Me.cmbOutputFile.AllowDrop = True
        Me.cmbOutputFile.Enabled = False
        Me.cmbOutputFile.Location = New System.Drawing.Point(101, 34)
        Me.cmbOutputFile.Name = "cmbOutputFile"
        Me.cmbOutputFile.Size = New System.Drawing.Size(239, 21)
        Me.cmbOutputFile.TabIndex = 13
        '
        'chkAppendOutput
        '
        Me.chkAppendOutput.Enabled = False
        Me.chkAppendOutput.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAppendOutput.Location = New System.Drawing.Point(130, 60)
        Me.chkAppendOutput.Name = "chkAppendOutput"
        Me.chkAppendOutput.Size = New System.Drawing.Size(93, 17)
        Me.chkAppendOutput.TabIndex = 16
        Me.chkAppendOutput.Text = "Append Output"
        '
        'chkOpenComplete
        '
        Me.chkOpenComplete.Enabled = False
        Me.chkOpenComplete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOpenComplete.Location = New System.Drawing.Point(242, 60)
        Me.chkOpenComplete.Name = "chkOpenComplete"
        Me.chkOpenComplete.Size = New System.Drawing.Size(47, 17)
        Me.chkOpenComplete.TabIndex = 17
        Me.chkOpenComplete.Text = "Open"
        '
        'cmdOutputFileBrowse
        '
        Me.cmdOutputFileBrowse.Enabled = False
        Me.cmdOutputFileBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOutputFileBrowse.Location = New System.Drawing.Point(344, 34)
        Me.cmdOutputFileBrowse.Name = "cmdOutputFileBrowse"
        Me.cmdOutputFileBrowse.Size = New System.Drawing.Size(28, 19)
        Me.cmdOutputFileBrowse.TabIndex = 14
        Me.cmdOutputFileBrowse.Text = "..."
        '
        'optOutputFile
        '
        Me.optOutputFile.Checked = True
        Me.optOutputFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optOutputFile.Location = New System.Drawing.Point(10, 38)
        Me.optOutputFile.Name = "optOutputFile"
        Me.optOutputFile.Size = New System.Drawing.Size(91, 15)
        Me.optOutputFile.TabIndex = 12
        Me.optOutputFile.TabStop = True
        Me.optOutputFile.Text = "Output to File:"
        '
        'optOutputClipboard
        '
        Me.optOutputClipboard.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optOutputClipboard.Location = New System.Drawing.Point(10, 17)
        Me.optOutputClipboard.Name = "optOutputClipboard"
        Me.optOutputClipboard.Size = New System.Drawing.Size(120, 15)
        Me.optOutputClipboard.TabIndex = 11
        Me.optOutputClipboard.Text = "Copy to Clipboard"
        '
        'cmdPathBrowse
        '
        Me.cmdPathBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPathBrowse.Location = New System.Drawing.Point(320, 20)
        Me.cmdPathBrowse.Name = "cmdPathBrowse"
        Me.cmdPathBrowse.Size = New System.Drawing.Size(28, 19)
        Me.cmdPathBrowse.TabIndex = 2
        Me.cmdPathBrowse.Text = "..."
        '
        'lblPath
        '
        Me.lblPath.Location = New System.Drawing.Point(8, 24)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(34, 15)
        Me.lblPath.TabIndex = 0
        Me.lblPath.Text = "Path:"
        '
        'lblPattern
        '
        Me.lblPattern.Location = New System.Drawing.Point(8, 52)
        Me.lblPattern.Name = "lblPattern"
        Me.lblPattern.Size = New System.Drawing.Size(86, 15)
        Me.lblPattern.TabIndex = 3
        Me.lblPattern.Text = "Search Pattern:"
        '
        'cmbFormat
        '
        Me.cmbFormat.AllowDrop = True
        Me.cmbFormat.Location = New System.Drawing.Point(86, 101)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.Size = New System.Drawing.Size(213, 21)
        Me.cmbFormat.TabIndex = 5
        '
        'cmdDefFormat
        '
        Me.cmdDefFormat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDefFormat.Location = New System.Drawing.Point(328, 101)
        Me.cmdDefFormat.Name = "cmdDefFormat"
        Me.cmdDefFormat.Size = New System.Drawing.Size(52, 20)
        Me.cmdDefFormat.TabIndex = 7
        Me.cmdDefFormat.Text = "Default"
        '
        'cmdInsFormat
        '
        Me.cmdInsFormat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInsFormat.Location = New System.Drawing.Point(304, 101)
        Me.cmdInsFormat.Name = "cmdInsFormat"
        Me.cmdInsFormat.Size = New System.Drawing.Size(19, 20)
        Me.cmdInsFormat.TabIndex = 6
        Me.cmdInsFormat.Text = "+"
        '
        'lblFormat
        '
        Me.lblFormat.Location = New System.Drawing.Point(8, 105)
        Me.lblFormat.Name = "lblFormat"
        Me.lblFormat.Size = New System.Drawing.Size(83, 15)
        Me.lblFormat.TabIndex = 5
        Me.lblFormat.Text = "Output Format:"
        '
        'DropBox
        '
        Me.DropBox.AllowDrop = True
        Me.DropBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DropBox.Image = CType(resources.GetObject("DropBox.Image"), System.Drawing.Image)
        Me.DropBox.Location = New System.Drawing.Point(352, 16)
        Me.DropBox.Name = "DropBox"
        Me.DropBox.Size = New System.Drawing.Size(30, 28)
        Me.DropBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.DropBox.TabIndex = 15
        Me.DropBox.TabStop = False
        '
        'DropBoxFull
        '
        Me.DropBoxFull.AllowDrop = True
        Me.DropBoxFull.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DropBoxFull.Image = CType(resources.GetObject("DropBoxFull.Image"), System.Drawing.Image)
        Me.DropBoxFull.Location = New System.Drawing.Point(352, 16)
        Me.DropBoxFull.Name = "DropBoxFull"
        Me.DropBoxFull.Size = New System.Drawing.Size(30, 28)
        Me.DropBoxFull.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.DropBoxFull.TabIndex = 16
        Me.DropBoxFull.TabStop = False
        Me.DropBoxFull.Visible = False
        '
        'lblCurDir
        '
        Me.lblCurDir.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCurDir.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCurDir.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblCurDir.Location = New System.Drawing.Point(4, 4)
        Me.lblCurDir.Name = "lblCurDir"
        Me.lblCurDir.Size = New System.Drawing.Size(386, 17)
        Me.lblCurDir.TabIndex = 0
        Me.lblCurDir.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCurDir.UseMnemonic = False
        '
        'OpenDirDialog
        '
        Me.OpenDirDialog.ShowNewFolderButton = False
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.AddExtension = False
        Me.SaveFileDialog.CheckPathExists = False
        Me.SaveFileDialog.Filter = "Plaintext Files|*.txt|All Files|*.*"
        Me.SaveFileDialog.FilterIndex = 2
        Me.SaveFileDialog.Title = "Select Output File"
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRun, Me.mnuReset, Me.mnuOptions, Me.mnuHelp, Me.mnuAbout})
        '
        'mnuRun
        '
        Me.mnuRun.Index = 0
        Me.mnuRun.Text = "Run"
        '
        'mnuReset
        '
        Me.mnuReset.Index = 1
        Me.mnuReset.Text = "Reset"
        '
        'mnuOptions
        '
        Me.mnuOptions.Index = 2
        Me.mnuOptions.Text = "Options"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 3
        Me.mnuHelp.Text = "Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 4
        Me.mnuAbout.Text = "About"
        '
        'chkReverseMatching
        '
        Me.chkReverseMatching.Enabled = False
        Me.chkReverseMatching.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkReverseMatching.Location = New System.Drawing.Point(113, 75)
        Me.chkReverseMatching.Name = "chkReverseMatching"
        Me.chkReverseMatching.Size = New System.Drawing.Size(112, 16)
        Me.chkReverseMatching.TabIndex = 17
        Me.chkReverseMatching.Text = "Invert Matching"
        '
        'chkFullPath
        '
        Me.chkFullPath.Enabled = False
        Me.chkFullPath.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFullPath.Location = New System.Drawing.Point(234, 75)
        Me.chkFullPath.Name = "chkFullPath"
        Me.chkFullPath.Size = New System.Drawing.Size(88, 16)
        Me.chkFullPath.TabIndex = 18
        Me.chkFullPath.Text = "Use Full Path"
        '
        'frmFileLister
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(394, 269)
        Me.Controls.Add(Me.lblCurDir)
        Me.Controls.Add(Me.fraOptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu
        Me.Name = "frmFileLister"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File Lister"
        Me.fraOptions.ResumeLayout(False)
        Me.fraOutput.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
