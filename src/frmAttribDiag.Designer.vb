<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAttribDiag
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtPattern = New System.Windows.Forms.TextBox
        Me.lstPatternSelect = New System.Windows.Forms.ListBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdDefault = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPattern)
        Me.GroupBox1.Controls.Add(Me.lstPatternSelect)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(131, 104)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "File Attribute Pattern"
        '
        'txtPattern
        '
        Me.txtPattern.Location = New System.Drawing.Point(6, 77)
        Me.txtPattern.Name = "txtPattern"
        Me.txtPattern.Size = New System.Drawing.Size(117, 20)
        Me.txtPattern.TabIndex = 1
        Me.txtPattern.Text = ""
        '
        'lstPatternSelect
        '
        Me.lstPatternSelect.Items.AddRange(New Object() {"All Attributes", "Directory", "Read-Only", "Hidden", "System", "Archive", "Compressed", "Sparse", "Encrypted", "Temporary"})
        Me.lstPatternSelect.Location = New System.Drawing.Point(6, 16)
        Me.lstPatternSelect.Name = "lstPatternSelect"
        Me.lstPatternSelect.ScrollAlwaysVisible = True
        Me.lstPatternSelect.Size = New System.Drawing.Size(119, 56)
        Me.lstPatternSelect.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(94, 110)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(39, 19)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        '
        'cmdDefault
        '
        Me.cmdDefault.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDefault.Location = New System.Drawing.Point(32, 110)
        Me.cmdDefault.Name = "cmdDefault"
        Me.cmdDefault.Size = New System.Drawing.Size(57, 19)
        Me.cmdDefault.TabIndex = 4
        Me.cmdDefault.Text = "Default"
        '
        'frmAttribDiag
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(138, 134)
        Me.Controls.Add(Me.cmdDefault)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmAttribDiag"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "File Attributes..."
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lstPatternSelect As System.Windows.Forms.ListBox
    Friend WithEvents txtPattern As System.Windows.Forms.TextBox
    Friend WithEvents cmdDefault As System.Windows.Forms.Button
End Class
