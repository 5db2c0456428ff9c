Public Class frmDateDiag
    Inherits System.Windows.Forms.Form

    Dim ReturnPattern As String = ""
    ''' <summary>
    ''' These mirror the text box caret, because double-clicking a list takes focus away from the
    ''' box.
    ''' </summary>
    Dim PatternStartSel As Integer = 0
    Dim PatternLenSel As Integer = 0

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub DateDiag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshExample()
    End Sub

    Public Function MyShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As String
        If Me.ShowDialog(owner) = Windows.Forms.DialogResult.OK Then
            Return ReturnPattern
        Else
            ' Cancel returns Nothing, which is distinct from "" for the default.
            Return Nothing
        End If
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' An empty box leaves ReturnPattern as it was, which starts as "" (the default).
        If txtPattern.Text.Length > 0 Then ReturnPattern = txtPattern.Text
        ' As in the preview, one character on the Custom tab is a custom pattern; "%" marks it so,
        ' and "%d" gives the day number.
        If (ReturnPattern.Length = 1) And (tabPattern.SelectedIndex = 1) Then ReturnPattern = "%" & ReturnPattern

    End Sub

    Private Sub cmdDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefault.Click
        ' This button also closes the dialog with OK, so the caller gets "", meaning the default.
        ReturnPattern = ""
    End Sub

    Private Sub RefreshExample()
        Static ExampleDate As DateTime = #1/1/1970#
        Dim DatePattern As String

        If txtPattern.Text.Length > 0 Then
            'Just some logic to make typing custom patterns easier by the user.
            'Mostly stolen from frmSizeDiag
            DatePattern = txtPattern.Text
            ' A single character alone is read by .NET as a standard format specifier, so on the
            ' Custom tab a trailing space makes it a custom pattern. For example, "d" alone gives
            ' the short date, but "d " gives the day number 1.
            If (DatePattern.Length = 1) And (tabPattern.SelectedIndex = 1) Then DatePattern &= " "

            Try
                ' An invalid pattern throws a FormatException, which is shown in the label instead
                ' of being raised.
                lblExample.Text = ExampleDate.ToString(DatePattern)
            Catch
                lblExample.Text = "Error - Bad Pattern Syntax"
            End Try
        Else
            ' An empty pattern previews as "G", the general date and long time.
            lblExample.Text = ExampleDate.ToString("G")
        End If

    End Sub

    Private Sub frmDateDiag_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Closing a modal dialog this way gives Cancel. KeyPreview lets the form see the key
        ' first.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub lstCustom_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCustom.DoubleClick
        'When user double clicks a custom pattern,
        'insert it at the current cursor location.
        'Hard code the strings for simplicity (and in the order as they appear in the list)
        'All of the standard examples from DateTimeFormatInfo page
        'in MSDN .Net library
        If lstCustom.SelectedIndices.Count > 0 Then
            ' These case numbers must follow the order of the lstCustom items in the designer.
            ' Reordering or inserting items shifts every mapping.
            Select Case lstCustom.SelectedIndices(0)
                Case 0 : InsertPattern("d") 'Day - 1-31
                Case 1 : InsertPattern("dd") 'Day Leading Zero - 01-31
                Case 2 : InsertPattern("ddd") 'Abbreviated Day of the Week Sun-Sat
                Case 3 : InsertPattern("dddd") 'Full Day of the Week Sunday-Saturday
                Case 4 : InsertPattern("M") 'Numeric Month - 1-12
                Case 5 : InsertPattern("MM") 'Numeric Month with Leadings Zeros - 01-12
                Case 6 : InsertPattern("MMM") 'Abbreivated Month - Jan-Dec
                Case 7 : InsertPattern("MMMM") 'Full Month - January-December
                Case 8 : InsertPattern("y") 'Year - 0-99
                Case 9 : InsertPattern("yy") '2-Year with Leading Zeros - 00-99
                Case 10 : InsertPattern("yyyy") '4-Year - 0000-9999
                Case 11 : InsertPattern("gg") 'Era Name AD
                Case 12 : InsertPattern("h") 'Hour 12-Hour format - 1-12
                Case 13 : InsertPattern("hh") 'Hour 12 with leading zeros - 01-12
                Case 14 : InsertPattern("H") 'Hour 24 format - 0-23
                Case 15 : InsertPattern("HH") 'Hour 24 with leading zeros - 00-23
                Case 16 : InsertPattern("m") 'Minute - 0-59
                Case 17 : InsertPattern("mm") 'Minute with leading zeros - 00-59
                Case 18 : InsertPattern("s") 'Second - 0-59
                Case 19 : InsertPattern("ss") 'Second with leading zeros - 00-59
                Case 20 : InsertPattern("f") 'Fractional Second
                Case 21 : InsertPattern("ff") '' "
                Case 22 : InsertPattern("fff") '' "
                Case 23 : InsertPattern("ffff") '' "
                Case 24 : InsertPattern("fffff") '' "
                Case 25 : InsertPattern("ffffff") '' "
                Case 26 : InsertPattern("fffffff") '' "
                Case 27 : InsertPattern("t") 'AM/PM
                Case 28 : InsertPattern("tt") ' "
                Case 29 : InsertPattern("z") 'Time Zone
                Case 30 : InsertPattern("zz") ' "
                Case 31 : InsertPattern("zzz") ' "
                Case 32 : InsertPattern(":") 'Time Separator
                Case 33 : InsertPattern("/") 'Date Separator
                Case 34 : InsertPattern("%") 'Pattern Text Escape Character
                Case 35 : InsertPattern("\") 'Literal Character
            End Select
        End If

        If Not txtPattern.Enabled Then txtPattern.Enabled = True


    End Sub

    Private Sub lstStandard_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstStandard.DoubleClick
        'For Standard patterns, just replace the whole pattern box with the
        'determiner.  In the custom patterns, the determiner is hard coded,
        'but the standard are "variable".  IE Some ShortDate pattern to the determiner is 
        'at -my computer- is d, but on the big worldwide internet computers it could be anything.
        'This routine uses back ground knowledge of what the "stock" .Net date/time
        'pattern determiners should be.

        If lstStandard.SelectedIndices.Count > 0 Then
            ' These case numbers must follow the order of the lstStandard items in the designer.
            Select Case lstStandard.SelectedIndices(0)
                Case 0 : txtPattern.Text = "d" 'Short Date
                Case 1 : txtPattern.Text = "D" 'Long Date
                Case 2 : txtPattern.Text = "t" 'Short Time
                Case 3 : txtPattern.Text = "T" 'Long Time
                Case 4 : txtPattern.Text = "f" 'Long Date / Short Time
                Case 5 : txtPattern.Text = "F" 'Long Date / Long Time
                Case 6 : txtPattern.Text = "g" 'Short Date and Short Time
                Case 7 : txtPattern.Text = "G" 'Short Date / Long Time
                Case 8 : txtPattern.Text = "M" 'Full Month and Day
                Case 9 : txtPattern.Text = "Y" 'Full month and year
                Case 10 : txtPattern.Text = "R" 'RFC1123 formnat
                Case 11 : txtPattern.Text = "s" 'Sortable UTC date and time
                Case 12 : txtPattern.Text = "u" 'Sortable ISO-8601 date time
                Case 13 : txtPattern.Text = "U" 'UTC long date / long time
            End Select
        End If

        ' A standard pattern is one specifier letter, so editing is locked to stop it turning into
        ' a custom pattern by accident.
        If txtPattern.Enabled Then txtPattern.Enabled = False

    End Sub

    Private Sub InsertPattern(ByVal Pattern As String)
        'The pattern will be inserted at the starting point, and not consume the
        'rest of the pattern.  You can just type back over the \.
        If PatternLenSel > 0 Then 'if there is a selected length, remove it
            ' Remove must happen before Insert, because both work from PatternStartSel and the
            ' insert replaces the selected text. Each Text assignment raises TextChanged and
            ' refreshes the preview.
            txtPattern.Text = txtPattern.Text.Remove(PatternStartSel, PatternLenSel)
        End If

        txtPattern.Text = txtPattern.Text.Insert(PatternStartSel, Pattern)

        'Note length has to be called on the inserted pattern or we
        'get a deadlock condition.  ie Type \ once, then any type again
        'you cannot get pass the \ because it always consumes the rest of
        'the inserted pattern.
        PatternStartSel += Pattern.Length
        ' After inserting "/" into "dd" at 2, the text is "dd/" and the caret is 3. The zero
        ' length keeps the next insert from deleting text.
        PatternLenSel = 0

    End Sub

    Private Sub tabPattern_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabPattern.SelectedIndexChanged
        ' A leftover standard specifier would change meaning once custom pieces are added, so it
        ' is cleared and the tracked caret is reset to the start.
        If (tabPattern.SelectedIndex = 1) AndAlso (Not txtPattern.Enabled) Then
            txtPattern.Enabled = True
            If txtPattern.Text.Length > 0 Then txtPattern.Clear()
            PatternStartSel = 0
            PatternLenSel = 0
        End If
    End Sub

    Private Sub txtPattern_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPattern.GotFocus
        ' Focus comes back at the tracked position, not wherever the Text assignment left the
        ' caret.
        txtPattern.SelectionStart = PatternStartSel
        txtPattern.SelectionLength = PatternLenSel
    End Sub

    Private Sub txtPattern_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPattern.KeyUp
        'Probably don't need to continually track the selection
        'like this, but whatever
        PatternStartSel = txtPattern.SelectionStart
        PatternLenSel = txtPattern.SelectionLength
    End Sub

    Private Sub txtPattern_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPattern.MouseUp
        PatternStartSel = txtPattern.SelectionStart
        PatternLenSel = txtPattern.SelectionLength
    End Sub

    Private Sub txtPattern_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPattern.TextChanged
        RefreshExample()
    End Sub

End Class
