' Lets the user pick a file-size unit and digit grouping, previews the choice live, and returns it
' as a short pattern string. Loading selects auto sizing with grouping. Each change to the combo
' or checkbox reruns the preview through SharedMod.ResizeBytes. OK builds the pattern from the
' combo index plus an optional comma, and MyShowDialog returns it only when the dialog ends with
' OK.
Option Explicit On

Partial Public Class frmSizeDiag

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private SizePattern As String = ""

    Private Sub SizeDiag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Index 10 is the last entry, auto sizing, which TestExample maps to SizeOrder.AutoSize.
        cmbOrder.SelectedIndex = 10
        chkGrouping.Checked = True

        'Set initial focus to the combo box
        Me.ActiveControl = cmbOrder

        TestExample()
    End Sub

    ''' <summary>
    ''' The combo index is one above the SizeOrder value, so 0 gives None and 10 gives AutoSize.
    ''' With AutoSize, 1234567890 is divided by 1024 three times and shows as "1.1GB".
    ''' </summary>
    Private Sub TestExample()
        'Test the sizing function against a 1.x GB's value
        lblExample.Text = SharedMod.ResizeBytes(1234567890.0, CType(cmbOrder.SelectedIndex - 1, FileLister.SizeOrder), chkGrouping.Checked)
    End Sub

    Public Function MyShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As String
        ' Any other result, such as Escape closing the form, returns an empty string.
        If ShowDialog(owner) = Windows.Forms.DialogResult.OK Then
            MyShowDialog = SizePattern
        Else
            MyShowDialog = ""
        End If
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Index 0 gives "-" (no unit), index 10 gives "A" (auto), and the indexes between give
        ' that unit's suffix. For example, index 4 with grouping checked gives "GB,".
        Select Case cmbOrder.SelectedIndex
            Case 0
                SizePattern = "-"
            Case 1
                SizePattern = "B"
            Case 2
                SizePattern = "KB"
            Case 3
                SizePattern = "MB"
            Case 4
                SizePattern = "GB"
            Case 5
                SizePattern = "TB"
            Case 6
                SizePattern = "PB"
            Case 7
                SizePattern = "EB"
            Case 8
                SizePattern = "ZB"
            Case 9
                SizePattern = "YB"
            Case 10
                SizePattern = "A"
        End Select

        If chkGrouping.Checked Then SizePattern += ","
    End Sub

    Private Sub cmdDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDefault.Click
        ' This empty pattern is the same value MyShowDialog returns when the dialog is cancelled.
        SizePattern = ""
    End Sub

    Private Sub cmbOrder_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrder.SelectedIndexChanged
        TestExample()
    End Sub

    Private Sub chkGrouping_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGrouping.CheckedChanged
        TestExample()
    End Sub

    Private Sub frmSizeDiag_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
End Class
