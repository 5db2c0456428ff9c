Public Class frmGroupDiag

    ''' <summary>
    ''' Stays 0, the full match, when OK is pressed with nothing selected.
    ''' </summary>
    Dim ReturnGroup As Integer = 0
    Dim RegexString As String

    Private Sub GroupDiag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Regex.Matches throws if RegexString is Nothing, as when the form is shown without
        ' MyShowDialog; the Catch then lists plain groups 1 to 10.
        Try
            Dim MyMatches As System.Text.RegularExpressions.MatchCollection

            ' Matches parentheses not escaped by a backslash and not opening with '?', so
            ' non-capturing and lookaround groups are not listed. The match takes no width and
            ' captures the group up to its balancing ")", so a nested group is listed after the
            ' one holding it, in the order its "(" gives its number.
            MyMatches = System.Text.RegularExpressions.Regex.Matches(RegexString, "(?<!\\)(?=(\((?!\?)(?>\\.|[^\\()]+|\((?<d>)|\)(?<-d>))*(?(d)(?!))\)))", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lstGroupSelect.Items.Add("Group 0: Full Match")
            For iItem As Integer = 1 To MyMatches.Count
                lstGroupSelect.Items.Add("Group " & CStr(iItem) & ": " & MyMatches(iItem - 1).Groups(1).Value)
            Next
        Catch
            'An exception occured
            'Fill the list like usual
            lstGroupSelect.Items.Clear()
            lstGroupSelect.Items.Add("Group 0: Full Match")
            For iItem As Integer = 1 To 10
                lstGroupSelect.Items.Add("Group " & CStr(iItem))
            Next
        End Try
    End Sub

    Public Function MyShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal Regex As String) As String
        ' Load reads this, so it must be set before ShowDialog.
        RegexString = Regex
        If Me.ShowDialog(owner) = Windows.Forms.DialogResult.OK Then
            Return CStr(ReturnGroup)
        Else
            Return CStr(-1)
        End If
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If lstGroupSelect.SelectedIndices.Count > 0 Then
            ' Item 0 is the full match, so the list index is the group number.
            ReturnGroup = lstGroupSelect.SelectedIndex
        End If
    End Sub

    Private Sub frmGroupDiag_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub lstGroupSelect_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstGroupSelect.DoubleClick
        If lstGroupSelect.SelectedIndices.Count > 0 Then
            ReturnGroup = lstGroupSelect.SelectedIndex
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
