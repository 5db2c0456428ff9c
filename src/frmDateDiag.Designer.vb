Partial Class frmDateDiag
    Inherits System.Windows.Forms.Form

	#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.lstCustom = New System.Windows.Forms.ListBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.fraTest = New System.Windows.Forms.GroupBox
		Me.lblExample = New System.Windows.Forms.Label
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.txtPattern = New System.Windows.Forms.TextBox
		Me.tabPattern = New System.Windows.Forms.TabControl
		Me.tabStandard = New System.Windows.Forms.TabPage
		Me.lstStandard = New System.Windows.Forms.ListBox
		Me.tabCustom = New System.Windows.Forms.TabPage
		Me.cmdDefault = New System.Windows.Forms.Button
		Me.fraTest.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.tabPattern.SuspendLayout()
		Me.tabStandard.SuspendLayout()
		Me.tabCustom.SuspendLayout()
		Me.SuspendLayout()
		'
		'lstCustom
		'
		Me.lstCustom.Items.AddRange(New Object() {"Day", "Day (Leading Zero)", "Abbreviated Day of the Week", "Full Day of the Week", "Numeric Month", "Numeric Month (Leading Zero)", "Abbreviated Month", "Full Month", "Year (No Century)", "Year (No Century, Leading Zero)", "Year", "Era", "Hour (12-hour)", "Hour (12-hour, Leading Zero)", "Hour (24-hour)", "Hour (24-hour, Leading Zero)", "Minute", "Minute (Leading Zero)", "Second", "Second (Leading Zero)", "Fractional Second (Single-Digit Precision)", "Fractional Second (Double-Digit Precision)", "Fractional Second (Triple-Digit Precision)", "Fractional Second (Four-Digit Precision)", "Fractional Second (Five-Digit Precision)", "Fractional Second (Six-Digit Precision)", "Fractional Second (Seven-Digit Precision)", "AM/PM Designator (Single Character)", "AM/PM Designator (Two Characters)", "Time Zone Offset", "Time Zone Offset (Leading Zero)", "Time Zone Offset (With Minutes, Leading Zero)", "Time Separator (i.e. :)", "Date Separator (i.e. /)", "Pattern Escape (i.e. %)", "Literal Character (i.e. \)"})
		Me.lstCustom.Location = New System.Drawing.Point(2, 4)
		Me.lstCustom.Name = "lstCustom"
		Me.lstCustom.ScrollAlwaysVisible = True
		Me.lstCustom.Size = New System.Drawing.Size(258, 95)
		Me.lstCustom.TabIndex = 2
		'
		'cmdOK
		'
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdOK.Location = New System.Drawing.Point(410, 112)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(39, 19)
		Me.cmdOK.TabIndex = 6
		Me.cmdOK.Text = "OK"
		'
		'fraTest
		'
		Me.fraTest.Controls.Add(Me.lblExample)
		Me.fraTest.Location = New System.Drawing.Point(280, 46)
		Me.fraTest.Name = "fraTest"
		Me.fraTest.Size = New System.Drawing.Size(170, 56)
		Me.fraTest.TabIndex = 5
		Me.fraTest.TabStop = False
		Me.fraTest.Text = "Test"
		'
		'lblExample
		'
		Me.lblExample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblExample.Location = New System.Drawing.Point(6, 16)
		Me.lblExample.Name = "lblExample"
		Me.lblExample.Size = New System.Drawing.Size(158, 35)
		Me.lblExample.TabIndex = 4
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.txtPattern)
		Me.GroupBox1.Location = New System.Drawing.Point(280, 2)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(170, 42)
		Me.GroupBox1.TabIndex = 3
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "File Date Pattern"
		'
		'txtPattern
		'
		Me.txtPattern.Location = New System.Drawing.Point(6, 16)
		Me.txtPattern.Name = "txtPattern"
		Me.txtPattern.Size = New System.Drawing.Size(158, 20)
		Me.txtPattern.TabIndex = 3
		Me.txtPattern.Text = ""
		'
		'tabPattern
		'
		Me.tabPattern.Controls.Add(Me.tabStandard)
		Me.tabPattern.Controls.Add(Me.tabCustom)
		Me.tabPattern.Location = New System.Drawing.Point(4, 4)
		Me.tabPattern.Name = "tabPattern"
		Me.tabPattern.SelectedIndex = 0
		Me.tabPattern.Size = New System.Drawing.Size(271, 128)
		Me.tabPattern.TabIndex = 0
		'
		'tabStandard
		'
		Me.tabStandard.Controls.Add(Me.lstStandard)
		Me.tabStandard.Location = New System.Drawing.Point(4, 22)
		Me.tabStandard.Name = "tabStandard"
		Me.tabStandard.Size = New System.Drawing.Size(263, 102)
		Me.tabStandard.TabIndex = 0
		Me.tabStandard.Text = "Standard"
		'
		'lstStandard
		'
		Me.lstStandard.Items.AddRange(New Object() {"Short Date", "Long Date", "Short Time", "Long Time", "Long Date / Short Time", "Long Date / Long Time", "Short Date / Short Time", "Short Date / Long Time", "Full Month and Day", "Full Month and Year", "RFC1123 Date & Time", "Sortable UTC Date & Time", "Sortable ISO-8601 Date & Time", "UTC Long Date / Long Time"})
		Me.lstStandard.Location = New System.Drawing.Point(2, 4)
		Me.lstStandard.Name = "lstStandard"
		Me.lstStandard.ScrollAlwaysVisible = True
		Me.lstStandard.Size = New System.Drawing.Size(258, 95)
		Me.lstStandard.TabIndex = 1
		'
		'tabCustom
		'
		Me.tabCustom.Controls.Add(Me.lstCustom)
		Me.tabCustom.Location = New System.Drawing.Point(4, 22)
		Me.tabCustom.Name = "tabCustom"
		Me.tabCustom.Size = New System.Drawing.Size(263, 102)
		Me.tabCustom.TabIndex = 1
		Me.tabCustom.Text = "Custom"
		'
		'cmdDefault
		'
		Me.cmdDefault.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdDefault.Location = New System.Drawing.Point(348, 112)
		Me.cmdDefault.Name = "cmdDefault"
		Me.cmdDefault.Size = New System.Drawing.Size(57, 19)
		Me.cmdDefault.TabIndex = 5
		Me.cmdDefault.Text = "Default"
		'
		'frmDateDiag
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(453, 135)
		Me.Controls.Add(Me.cmdDefault)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.fraTest)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.tabPattern)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.Name = "frmDateDiag"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "File Date..."
		Me.fraTest.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.tabPattern.ResumeLayout(False)
		Me.tabStandard.ResumeLayout(False)
		Me.tabCustom.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents fraTest As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents txtPattern As System.Windows.Forms.TextBox
	Friend WithEvents tabPattern As System.Windows.Forms.TabControl
	Friend WithEvents tabStandard As System.Windows.Forms.TabPage
	Friend WithEvents tabCustom As System.Windows.Forms.TabPage
	Friend WithEvents lstCustom As System.Windows.Forms.ListBox
	Friend WithEvents lstStandard As System.Windows.Forms.ListBox
	Friend WithEvents lblExample As System.Windows.Forms.Label
	Friend WithEvents cmdDefault As System.Windows.Forms.Button
#End Region

End Class
