' Collects counter settings (start, step, pad length, pad character) and shows a live seven-value
' preview as the fields change. On OK it encodes the settings as a comma-separated pattern string,
' which MyShowDialog returns if the dialog ends with OK. GetDialogVars is the single parser used
' by both the preview and the OK handler. CounterPattern is the shared state: cmdOK_Click builds
' it, cmdDefault_Click clears it, and it is read after the dialog closes.
Option Explicit On 
Option Strict On

Public Class frmCounterDiag
    Inherits System.Windows.Forms.Form

#Region " Dialog Vars "
    Dim CounterPattern As String = ""
#End Region
#Region " Utility Routines "
    Private Sub CounterDiag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtStart.Text = "0"
        txtStep.Text = "1"
        txtPadLen.Text = "0"
        txtPadChar.Text = "0"

        TestExample()
    End Sub
    Private Sub TestExample()
        Try
            Dim opts As SharedMod.CounterOpOptions = GetDialogVars()
            Dim i As Long = opts.CounterStart
            Dim c As String = ""

            ' Previews seven values; for example, start 5, step 3, pad length 3 and pad char 0
            ' gives 005, 008 and so on up to 023. Any exception, such as a negative pad length
            ' rejected by PadLeft, blanks the preview.
            For l As Integer = 0 To 6
                c &= CStr(i).PadLeft(opts.CounterPadLen, opts.CounterPadChar) & vbCrLf
                i += opts.CounterStep
            Next
            lblExample.Text = c
        Catch
            lblExample.Text = ""
        End Try
    End Sub
    Public Function MyShowDialog(ByVal owner As IWin32Window) As String
        If ShowDialog(owner) = DialogResult.OK Then
            Return CounterPattern
        End If
        ' Nothing marks a cancelled dialog, which is distinct from the empty pattern left by the
        ' Default button.
        Return Nothing
    End Function
    ''' <summary>
    ''' Each numeric field falls back to its default when conversion fails. CChar keeps only the
    ''' first character of longer text.
    ''' </summary>
    Private Function GetDialogVars() As SharedMod.CounterOpOptions
        Dim opts As New SharedMod.CounterOpOptions(0, 1, 0, "0"c)
        Try
            opts.CounterStart = CLng(txtStart.Text)
        Catch
            opts.CounterStart = 0
        End Try
        Try
            opts.CounterStep = CInt(txtStep.Text)
        Catch
            opts.CounterStep = 1
        End Try
        Try
            opts.CounterPadLen = CShort(txtPadLen.Text)
        Catch
            opts.CounterPadLen = 0
        End Try
        Dim t As String = txtPadChar.Text
        If t.Length = 0 Then
            opts.CounterPadChar = "0"c
        Else
            opts.CounterPadChar = CChar(t)
        End If
        Return opts
    End Function
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim opts As SharedMod.CounterOpOptions = GetDialogVars()
            Dim a As New ArrayList

            ' Arguments are inserted at the front in reverse order, so the final order is start,
            ' step, pad length, pad char. Trailing defaults are omitted, but a default before a
            ' non-default value becomes an empty placeholder. For example, start 0 and step 2 give
            ' [empty, 2], so the pattern is ", 2".
            If AscW(opts.CounterPadChar) <> AscW("0"c) Then
                ' A whitespace pad char is wrapped in quotes so it stays visible in the pattern.
                If CStr(opts.CounterPadChar).Trim.Length = 0 Then
                    a.Insert(0, ControlChars.Quote & opts.CounterPadChar & ControlChars.Quote)
                Else
                    a.Insert(0, opts.CounterPadChar)
                End If
            End If
            If opts.CounterPadLen <> 0 Then
                a.Insert(0, opts.CounterPadLen)
            ElseIf a.Count > 0 Then
                a.Insert(0, "")
            End If
            If opts.CounterStep <> 1 Then
                a.Insert(0, opts.CounterStep)
            ElseIf a.Count > 0 Then
                a.Insert(0, "")
            End If
            If opts.CounterStart <> 0 Then
                a.Insert(0, opts.CounterStart)
            ElseIf a.Count > 0 Then
                a.Insert(0, "")
            End If
            If a.Count > 0 Then
                ' Joins every element except the last with ", ", then appends the last one.
                For l As Short = 0 To CShort(a.Count - 2)
                    CounterPattern &= CStr(a(l)) & ", "
                Next
                CounterPattern &= CStr(a(a.Count - 1))
            End If
        Catch
            CounterPattern = ""
        End Try
    End Sub
    Private Sub cmdDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDefault.Click
        CounterPattern = ""
    End Sub
#End Region
#Region " Key-handling Routines "
    Private Sub frmCounterDiag_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form without going through cmdOK_Click.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub
#End Region

    ''' <summary>
    ''' Each field edit re-runs the preview.
    ''' </summary>
    Private Sub txtStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStart.TextChanged
        TestExample()
    End Sub

    Private Sub txtStep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStep.TextChanged
        TestExample()
    End Sub

    Private Sub txtPadLen_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPadLen.TextChanged
        TestExample()
    End Sub

    Private Sub txtPadChar_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPadChar.TextChanged
        TestExample()
    End Sub
End Class
