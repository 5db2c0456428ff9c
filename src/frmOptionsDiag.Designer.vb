<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionsDiag
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txtEditor As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDelimiter As System.Windows.Forms.TextBox
    Friend WithEvents txtDefDate As System.Windows.Forms.TextBox
    Friend WithEvents fraAdvOptions As System.Windows.Forms.GroupBox
    Friend WithEvents fraDefOptions As System.Windows.Forms.GroupBox
    Friend WithEvents txtDefFilesize As System.Windows.Forms.TextBox
    Friend WithEvents lblDefFilesize As System.Windows.Forms.Label
    Friend WithEvents cmdDefFilesize As System.Windows.Forms.Button
    Friend WithEvents lblDefDate As System.Windows.Forms.Label
    Friend WithEvents cmdDefDate As System.Windows.Forms.Button
    Friend WithEvents lblDefHash As System.Windows.Forms.Label
    Friend WithEvents lblDefAttrib As System.Windows.Forms.Label
    Friend WithEvents cmdDefAttrib As System.Windows.Forms.Button
    Friend WithEvents cmdEditor As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtDefAttrib As System.Windows.Forms.TextBox
    Friend WithEvents cmdDefHash As System.Windows.Forms.Button
    Friend WithEvents txtDefHash As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.fraAdvOptions = New System.Windows.Forms.GroupBox
        Me.txtDelimiter = New System.Windows.Forms.TextBox
        Me.txtEditor = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdEditor = New System.Windows.Forms.Button
        Me.fraDefOptions = New System.Windows.Forms.GroupBox
        Me.txtDefHash = New System.Windows.Forms.TextBox
        Me.cmdDefHash = New System.Windows.Forms.Button
        Me.txtDefAttrib = New System.Windows.Forms.TextBox
        Me.lblDefAttrib = New System.Windows.Forms.Label
        Me.cmdDefAttrib = New System.Windows.Forms.Button
        Me.lblDefHash = New System.Windows.Forms.Label
        Me.txtDefDate = New System.Windows.Forms.TextBox
        Me.lblDefDate = New System.Windows.Forms.Label
        Me.cmdDefDate = New System.Windows.Forms.Button
        Me.txtDefFilesize = New System.Windows.Forms.TextBox
        Me.lblDefFilesize = New System.Windows.Forms.Label
        Me.cmdDefFilesize = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.fraAdvOptions.SuspendLayout()
        Me.fraDefOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraAdvOptions
        '
        Me.fraAdvOptions.Controls.Add(Me.txtDelimiter)
        Me.fraAdvOptions.Controls.Add(Me.txtEditor)
        Me.fraAdvOptions.Controls.Add(Me.Label2)
        Me.fraAdvOptions.Controls.Add(Me.Label1)
        Me.fraAdvOptions.Controls.Add(Me.cmdEditor)
        Me.fraAdvOptions.Location = New System.Drawing.Point(4, 4)
        Me.fraAdvOptions.Name = "fraAdvOptions"
        Me.fraAdvOptions.Size = New System.Drawing.Size(281, 72)
        Me.fraAdvOptions.TabIndex = 0
        Me.fraAdvOptions.TabStop = False
        Me.fraAdvOptions.Text = "Advanced Options"
        '
        'txtDelimiter
        '
        Me.txtDelimiter.Location = New System.Drawing.Point(130, 44)
        Me.txtDelimiter.MaxLength = 1
        Me.txtDelimiter.Name = "txtDelimiter"
        Me.txtDelimiter.Size = New System.Drawing.Size(18, 20)
        Me.txtDelimiter.TabIndex = 2
        Me.txtDelimiter.Text = ""
        '
        'txtEditor
        '
        Me.txtEditor.Location = New System.Drawing.Point(67, 18)
        Me.txtEditor.MaxLength = 1024
        Me.txtEditor.Name = "txtEditor"
        Me.txtEditor.Size = New System.Drawing.Size(178, 20)
        Me.txtEditor.TabIndex = 0
        Me.txtEditor.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(141, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Search Pattern Delimiter:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Text Editor:"
        '
        'cmdEditor
        '
        Me.cmdEditor.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdEditor.Location = New System.Drawing.Point(250, 18)
        Me.cmdEditor.Name = "cmdEditor"
        Me.cmdEditor.Size = New System.Drawing.Size(23, 19)
        Me.cmdEditor.TabIndex = 1
        Me.cmdEditor.Text = "..."
        '
        'fraDefOptions
        '
        Me.fraDefOptions.Controls.Add(Me.txtDefHash)
        Me.fraDefOptions.Controls.Add(Me.cmdDefHash)
        Me.fraDefOptions.Controls.Add(Me.txtDefAttrib)
        Me.fraDefOptions.Controls.Add(Me.lblDefAttrib)
        Me.fraDefOptions.Controls.Add(Me.cmdDefAttrib)
        Me.fraDefOptions.Controls.Add(Me.lblDefHash)
        Me.fraDefOptions.Controls.Add(Me.txtDefDate)
        Me.fraDefOptions.Controls.Add(Me.lblDefDate)
        Me.fraDefOptions.Controls.Add(Me.cmdDefDate)
        Me.fraDefOptions.Controls.Add(Me.txtDefFilesize)
        Me.fraDefOptions.Controls.Add(Me.lblDefFilesize)
        Me.fraDefOptions.Controls.Add(Me.cmdDefFilesize)
        Me.fraDefOptions.Location = New System.Drawing.Point(4, 80)
        Me.fraDefOptions.Name = "fraDefOptions"
        Me.fraDefOptions.Size = New System.Drawing.Size(281, 119)
        Me.fraDefOptions.TabIndex = 3
        Me.fraDefOptions.TabStop = False
        Me.fraDefOptions.Text = "Default Parameters"
        '
        'txtDefHash
        '
        Me.txtDefHash.Location = New System.Drawing.Point(76, 90)
        Me.txtDefHash.MaxLength = 128
        Me.txtDefHash.Name = "txtDefHash"
        Me.txtDefHash.Size = New System.Drawing.Size(168, 20)
        Me.txtDefHash.TabIndex = 9
        Me.txtDefHash.Text = ""
        '
        'cmdDefHash
        '
        Me.cmdDefHash.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDefHash.Location = New System.Drawing.Point(250, 90)
        Me.cmdDefHash.Name = "cmdDefHash"
        Me.cmdDefHash.Size = New System.Drawing.Size(23, 19)
        Me.cmdDefHash.TabIndex = 10
        Me.cmdDefHash.Text = "..."
        '
        'txtDefAttrib
        '
        Me.txtDefAttrib.Location = New System.Drawing.Point(96, 66)
        Me.txtDefAttrib.MaxLength = 128
        Me.txtDefAttrib.Name = "txtDefAttrib"
        Me.txtDefAttrib.Size = New System.Drawing.Size(148, 20)
        Me.txtDefAttrib.TabIndex = 7
        Me.txtDefAttrib.Text = ""
        '
        'lblDefAttrib
        '
        Me.lblDefAttrib.Location = New System.Drawing.Point(4, 70)
        Me.lblDefAttrib.Name = "lblDefAttrib"
        Me.lblDefAttrib.Size = New System.Drawing.Size(102, 16)
        Me.lblDefAttrib.TabIndex = 7
        Me.lblDefAttrib.Text = "Default Attributes:"
        '
        'cmdDefAttrib
        '
        Me.cmdDefAttrib.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDefAttrib.Location = New System.Drawing.Point(250, 66)
        Me.cmdDefAttrib.Name = "cmdDefAttrib"
        Me.cmdDefAttrib.Size = New System.Drawing.Size(23, 19)
        Me.cmdDefAttrib.TabIndex = 8
        Me.cmdDefAttrib.Text = "..."
        '
        'lblDefHash
        '
        Me.lblDefHash.Location = New System.Drawing.Point(4, 94)
        Me.lblDefHash.Name = "lblDefHash"
        Me.lblDefHash.Size = New System.Drawing.Size(79, 16)
        Me.lblDefHash.TabIndex = 9
        Me.lblDefHash.Text = "Default Hash:"
        '
        'txtDefDate
        '
        Me.txtDefDate.Location = New System.Drawing.Point(103, 42)
        Me.txtDefDate.MaxLength = 128
        Me.txtDefDate.Name = "txtDefDate"
        Me.txtDefDate.Size = New System.Drawing.Size(142, 20)
        Me.txtDefDate.TabIndex = 5
        Me.txtDefDate.Text = ""
        '
        'lblDefDate
        '
        Me.lblDefDate.Location = New System.Drawing.Point(4, 46)
        Me.lblDefDate.Name = "lblDefDate"
        Me.lblDefDate.Size = New System.Drawing.Size(102, 16)
        Me.lblDefDate.TabIndex = 5
        Me.lblDefDate.Text = "Default Date/Time:"
        '
        'cmdDefDate
        '
        Me.cmdDefDate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDefDate.Location = New System.Drawing.Point(250, 42)
        Me.cmdDefDate.Name = "cmdDefDate"
        Me.cmdDefDate.Size = New System.Drawing.Size(23, 19)
        Me.cmdDefDate.TabIndex = 6
        Me.cmdDefDate.Text = "..."
        '
        'txtDefFilesize
        '
        Me.txtDefFilesize.Location = New System.Drawing.Point(87, 18)
        Me.txtDefFilesize.MaxLength = 128
        Me.txtDefFilesize.Name = "txtDefFilesize"
        Me.txtDefFilesize.Size = New System.Drawing.Size(158, 20)
        Me.txtDefFilesize.TabIndex = 3
        Me.txtDefFilesize.Text = ""
        '
        'lblDefFilesize
        '
        Me.lblDefFilesize.Location = New System.Drawing.Point(4, 22)
        Me.lblDefFilesize.Name = "lblDefFilesize"
        Me.lblDefFilesize.Size = New System.Drawing.Size(86, 16)
        Me.lblDefFilesize.TabIndex = 3
        Me.lblDefFilesize.Text = "Default Filesize:"
        '
        'cmdDefFilesize
        '
        Me.cmdDefFilesize.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDefFilesize.Location = New System.Drawing.Point(250, 18)
        Me.cmdDefFilesize.Name = "cmdDefFilesize"
        Me.cmdDefFilesize.Size = New System.Drawing.Size(23, 19)
        Me.cmdDefFilesize.TabIndex = 4
        Me.cmdDefFilesize.Text = "..."
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdOK.Location = New System.Drawing.Point(244, 204)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(39, 19)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.AddExtension = False
        Me.OpenFileDialog.Filter = "Executables|*.bat;*.exe|All files|*.*"
        Me.OpenFileDialog.Title = "Text Editor..."
        '
        'frmOptionsDiag
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(288, 228)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraDefOptions)
        Me.Controls.Add(Me.fraAdvOptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmOptionsDiag"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options..."
        Me.fraAdvOptions.ResumeLayout(False)
        Me.fraDefOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
