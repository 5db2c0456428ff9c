<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCounterDiag
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblExample As System.Windows.Forms.Label
    Friend WithEvents cmdDefault As System.Windows.Forms.Button
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents lblStep As System.Windows.Forms.Label
    Friend WithEvents txtStep As System.Windows.Forms.TextBox
    Friend WithEvents lblPadLen As System.Windows.Forms.Label
    Friend WithEvents txtPadLen As System.Windows.Forms.TextBox
    Friend WithEvents txtPadChar As System.Windows.Forms.TextBox
    Friend WithEvents lblPadChar As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtPadChar = New System.Windows.Forms.TextBox
        Me.lblPadChar = New System.Windows.Forms.Label
        Me.txtPadLen = New System.Windows.Forms.TextBox
        Me.txtStep = New System.Windows.Forms.TextBox
        Me.txtStart = New System.Windows.Forms.TextBox
        Me.lblPadLen = New System.Windows.Forms.Label
        Me.lblStep = New System.Windows.Forms.Label
        Me.lblStart = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblExample = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdDefault = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPadChar)
        Me.GroupBox1.Controls.Add(Me.lblPadChar)
        Me.GroupBox1.Controls.Add(Me.txtPadLen)
        Me.GroupBox1.Controls.Add(Me.txtStep)
        Me.GroupBox1.Controls.Add(Me.txtStart)
        Me.GroupBox1.Controls.Add(Me.lblPadLen)
        Me.GroupBox1.Controls.Add(Me.lblStep)
        Me.GroupBox1.Controls.Add(Me.lblStart)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(150, 126)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Settings"
        '
        'txtPadChar
        '
        Me.txtPadChar.Location = New System.Drawing.Point(60, 98)
        Me.txtPadChar.MaxLength = 1
        Me.txtPadChar.Name = "txtPadChar"
        Me.txtPadChar.Size = New System.Drawing.Size(28, 20)
        Me.txtPadChar.TabIndex = 10
        Me.txtPadChar.Text = ""
        '
        'lblPadChar
        '
        Me.lblPadChar.Location = New System.Drawing.Point(4, 102)
        Me.lblPadChar.Name = "lblPadChar"
        Me.lblPadChar.Size = New System.Drawing.Size(60, 14)
        Me.lblPadChar.TabIndex = 11
        Me.lblPadChar.Text = "Pad Char:"
        '
        'txtPadLen
        '
        Me.txtPadLen.Location = New System.Drawing.Point(72, 72)
        Me.txtPadLen.Name = "txtPadLen"
        Me.txtPadLen.Size = New System.Drawing.Size(70, 20)
        Me.txtPadLen.TabIndex = 8
        Me.txtPadLen.Text = ""
        '
        'txtStep
        '
        Me.txtStep.Location = New System.Drawing.Point(40, 46)
        Me.txtStep.Name = "txtStep"
        Me.txtStep.Size = New System.Drawing.Size(102, 20)
        Me.txtStep.TabIndex = 6
        Me.txtStep.Text = ""
        '
        'txtStart
        '
        Me.txtStart.Location = New System.Drawing.Point(40, 20)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(102, 20)
        Me.txtStart.TabIndex = 5
        Me.txtStart.Text = ""
        '
        'lblPadLen
        '
        Me.lblPadLen.Location = New System.Drawing.Point(4, 76)
        Me.lblPadLen.Name = "lblPadLen"
        Me.lblPadLen.Size = New System.Drawing.Size(66, 14)
        Me.lblPadLen.TabIndex = 9
        Me.lblPadLen.Text = "Pad Length:"
        '
        'lblStep
        '
        Me.lblStep.Location = New System.Drawing.Point(4, 50)
        Me.lblStep.Name = "lblStep"
        Me.lblStep.Size = New System.Drawing.Size(32, 14)
        Me.lblStep.TabIndex = 7
        Me.lblStep.Text = "Step:"
        '
        'lblStart
        '
        Me.lblStart.Location = New System.Drawing.Point(4, 24)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(32, 14)
        Me.lblStart.TabIndex = 5
        Me.lblStart.Text = "Start:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblExample)
        Me.GroupBox2.Location = New System.Drawing.Point(158, 2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(82, 126)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Test"
        '
        'lblExample
        '
        Me.lblExample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExample.Location = New System.Drawing.Point(8, 18)
        Me.lblExample.Name = "lblExample"
        Me.lblExample.Size = New System.Drawing.Size(66, 100)
        Me.lblExample.TabIndex = 4
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(200, 134)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(39, 19)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        '
        'cmdDefault
        '
        Me.cmdDefault.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDefault.Location = New System.Drawing.Point(138, 134)
        Me.cmdDefault.Name = "cmdDefault"
        Me.cmdDefault.Size = New System.Drawing.Size(57, 19)
        Me.cmdDefault.TabIndex = 4
        Me.cmdDefault.Text = "Default"
        '
        'frmCounterDiag
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(244, 158)
        Me.Controls.Add(Me.cmdDefault)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmCounterDiag"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Counter..."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
