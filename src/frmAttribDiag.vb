''' <summary>
''' A modal dialog for building a pattern string, which MyShowDialog returns only when ShowDialog
''' reports OK and otherwise reports as Nothing. Double-clicking a list entry appends a code to the
''' text box, and the OK click copies non-empty text into the shared ReturnPattern field.
''' </summary>
Public Class frmAttribDiag

    ''' <summary>
    ''' Only non-empty text overwrites this, so it keeps its last value when OK is clicked with an
    ''' empty box.
    ''' </summary>
    Private ReturnPattern As String = ""

    Private Sub AttribDiag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Function MyShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As String

        If ShowDialog(owner) = System.Windows.Forms.DialogResult.OK Then
            Return ReturnPattern
        End If

        ' Nothing, unlike an empty string, tells the caller the dialog was cancelled.
        Return Nothing
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If txtPattern.Text.Length > 0 Then
            ReturnPattern = txtPattern.Text
        End If
    End Sub

    Private Sub cmdDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefault.Click
        ReturnPattern = ""
    End Sub

    Private Sub frmAttribDiag_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Closing a modal form this way leaves a Cancel result, so MyShowDialog returns Nothing.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub


    Private Sub lstPatternSelect_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPatternSelect.DoubleClick
        If lstPatternSelect.SelectedIndices.Count > 0 Then
            ' Only the first selected index counts. Index 7 appends the two characters "Sp", and
            ' indices above 9 append nothing.
            Select Case lstPatternSelect.SelectedIndices(0)
                Case 0
                    txtPattern.Text &= "X"

                Case 1
                    txtPattern.Text &= "D"
                Case 2
                    txtPattern.Text &= "R"
                Case 3
                    txtPattern.Text &= "H"
                Case 4
                    txtPattern.Text &= "S"
                Case 5
                    txtPattern.Text &= "A"
                Case 6
                    txtPattern.Text &= "C"
                Case 7
                    txtPattern.Text &= "Sp"
                Case 8
                    txtPattern.Text &= "E"
                Case 9
                    txtPattern.Text &= "T"
            End Select
        End If
    End Sub
End Class
