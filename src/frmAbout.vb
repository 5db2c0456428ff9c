''' <summary>
''' About dialog that shows the product version when loaded, opens a fixed web address from its
''' link, and closes on Enter, Escape or Space.
''' </summary>
Public Class frmAbout

    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim versionParts() As String = Application.ProductVersion.Split(CChar("."))
        Me.lblVersion.Text = "Version: " & versionParts(0) & "." & versionParts(1)

    End Sub

    Private Sub lblLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLink.LinkClicked
        Dim p As New Process
        ' Shell execution lets the system open the address with its default handler instead of
        ' treating it as a program to run.
        p.StartInfo.UseShellExecute = True
        p.StartInfo.FileName = "http://www.widgetworks.example"

        'Attempt to view our webpage
        Try
            ' A failure to open the browser is ignored.
            p.Start()
        Catch
        End Try
    End Sub

    Private Sub frmAbout_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Or e.KeyCode = Keys.Space Then
            ' Marking the key handled stops any further processing of the key before the form
            ' closes.
            e.Handled = True
            Me.Close()
        End If
    End Sub
End Class
