''' <summary>
''' Settings dialog that loads each ProgramOptions value into a text box when shown and writes the
''' boxes back only when OK is clicked, so closing any other way discards edits. Helper buttons open
''' a format or hash sub-dialog through MyShowDialog and copy a non-empty result into the matching
''' box. The editor button opens a file picker that starts in the current editor's folder when that
''' folder exists.
''' </summary>
Public Class frmOptionsDiag

    Private Sub frmOptionsDiag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtEditor.Text = ProgramOptions.TextEditor
        txtDelimiter.Text = CStr(ProgramOptions.SearchPatternDelim)
        txtDefFilesize.Text = ProgramOptions.DefaultFilesizeFormat
        txtDefDate.Text = ProgramOptions.DefaultDateTimeFormat
        txtDefAttrib.Text = ProgramOptions.DefaultAttribFormat
        txtDefHash.Text = ProgramOptions.DefaultHash
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ProgramOptions.TextEditor = txtEditor.Text
        ' CChar keeps only the first character, so typing ";," stores ';' as the delimiter.
        ProgramOptions.SearchPatternDelim = CChar(txtDelimiter.Text)
        ProgramOptions.DefaultFilesizeFormat = txtDefFilesize.Text
        ProgramOptions.DefaultDateTimeFormat = txtDefDate.Text
        ProgramOptions.DefaultAttribFormat = txtDefAttrib.Text
        ProgramOptions.DefaultHash = txtDefHash.Text
    End Sub

    Private Sub frmOptionsDiag_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Closing here skips cmdOK_Click, so nothing typed is saved to ProgramOptions.
        If e.KeyCode = Windows.Forms.Keys.Escape Then Me.Close()

    End Sub

    Private Sub cmdDefFilesize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefFilesize.Click
        Dim TempSize As New frmSizeDiag
        Dim Result As String = TempSize.MyShowDialog(Me)
        ' An empty result is taken as a cancel and leaves the current format untouched.
        If Result.Length > 0 Then txtDefFilesize.Text = Result
    End Sub

    Private Sub cmdDefDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefDate.Click
        Dim TempDate As New frmDateDiag
        Dim Result As String = TempDate.MyShowDialog(Me)
        If Result IsNot Nothing AndAlso Result.Length > 0 Then txtDefDate.Text = Result
    End Sub

    Private Sub cmdDefAttrib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefAttrib.Click
        Dim TempAttrib As New frmAttribDiag
        Dim Result As String = TempAttrib.MyShowDialog(Me)
        If Result IsNot Nothing AndAlso Result.Length > 0 Then txtDefAttrib.Text = Result
    End Sub

    Private Sub cmdDefHash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefHash.Click
        Dim TempHash As New frmHashDiag
        Dim Result As String = TempHash.MyShowDialog(Me)
        If Result.Length > 0 Then txtDefHash.Text = Result
    End Sub

    Private Sub cmdEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditor.Click
        ' UPDATE: Make sure that the path exists before the File Open Dialog
        ' shows the dir name in error
        ' UPDATE: Revert to previous behavior if preset name is no good.
        Dim TempPath As String

        Try
            ' GetDirectoryName throws on malformed paths, and the empty catch leaves TempPath as
            ' Nothing in that case.
            TempPath = IO.Path.GetDirectoryName(txtEditor.Text)
        Catch
        End Try

        ' Directory.Exists returns False for Nothing, an empty string or a missing folder, so each
        ' of those falls back to Program Files.
        If IO.Directory.Exists(TempPath) Then
            OpenFileDialog.InitialDirectory = TempPath
        Else
            OpenFileDialog.InitialDirectory = _
               Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        End If


        If OpenFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The box gets the full path of the chosen file, not just its folder.
            txtEditor.Text = OpenFileDialog.FileName
        End If
    End Sub
End Class
