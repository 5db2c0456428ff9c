''' <summary>
''' Lets the user choose a hash algorithm from a combo box and returns its name. Load selects the
''' first entry with "CRC" as the default, OK maps the chosen index to a name, and MyShowDialog
''' returns that name only when ShowDialog reports OK, otherwise an empty string.
''' </summary>
Public Class frmHashDiag
    Dim ReturnPattern As String

    Private Sub HashDiag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'select CRC, and set default
        cmbAlgorithm.SelectedIndex = 0
        ReturnPattern = "CRC"
        Me.ActiveControl = cmbAlgorithm
    End Sub

    Public Function MyShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As String
        If Me.ShowDialog(owner) = Windows.Forms.DialogResult.OK Then
            Return ReturnPattern
        Else
            Return ""
        End If
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Any index outside 0 to 5 leaves ReturnPattern unchanged, so the earlier value, at first
        ' "CRC", is returned.
        Select Case cmbAlgorithm.SelectedIndex
            Case 0
                ReturnPattern = "CRC"
            Case 1
                ReturnPattern = "MD5"
            Case 2
                ReturnPattern = "SHA1"
            Case 3
                ReturnPattern = "SHA256"
            Case 4
                ReturnPattern = "SHA384"
            Case 5
                ReturnPattern = "SHA512"
        End Select
    End Sub

    Private Sub frmHashDiag_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Closing a modal form this way gives Cancel, so MyShowDialog returns "".
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
End Class
