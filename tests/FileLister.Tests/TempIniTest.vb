Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points Config at a FileLister.ini of its own in a new temporary folder, and holds what the tests
''' share: a small tree to list, the main form set up for a run, and the driving of its dialogs.
''' </summary>
Public MustInherit Class TempIniTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "FileListerTest" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Forms As New List(Of frmFileLister)

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        ConfigFile = Path.Combine(Folder, "FileLister.ini")
    End Sub

    ''' <summary>
    ''' Makes root/a.txt ("a"), root/sub/b.log ("bb") and root/sub/deep/c.txt ("ccc").
    ''' </summary>
    Protected Function MakeTree() As String
        Dim root As String = Path.Combine(Folder, "lt")
        Directory.CreateDirectory(Path.Combine(root, "sub", "deep"))
        File.WriteAllText(Path.Combine(root, "a.txt"), "a")
        File.WriteAllText(Path.Combine(root, "sub", "b.log"), "bb")
        File.WriteAllText(Path.Combine(root, "sub", "deep", "c.txt"), "ccc")
        Return root
    End Function

    ''' <summary>
    ''' Shows a main form set to list ListPath with the format into Output (the clipboard when
    ''' Nothing).
    ''' </summary>
    Protected Function ShowForm(Optional ByVal ListPath As String = "", Optional ByVal Format As String = "%f%n", Optional ByVal Output As String = Nothing) As frmFileLister
        Dim form As New frmFileLister
        Forms.Add(form)
        form.Show()
        form.cmbPath.Text = ListPath
        form.cmbFormat.Text = Format
        If Output Is Nothing Then form.optOutputClipboard.Checked = True Else form.cmbOutputFile.Text = Output
        Return form
    End Function

    ''' <summary>
    ''' Runs the listing as menu Run does and waits until the run has ended.
    ''' </summary>
    Protected Shared Sub RunToEnd(ByVal form As frmFileLister)
        form.mnuRun.PerformClick()
        Dim until As Date = Date.Now.AddSeconds(30)
        Do While form.mnuRun.Text <> "Run" AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Assert.Equal("Run", form.mnuRun.Text)
    End Sub

    ''' <summary>
    ''' Runs the listing to its end and returns the output lines.
    ''' </summary>
    Protected Shared Function RunAndWait(ByVal form As frmFileLister) As String()
        RunToEnd(form)
        If form.optOutputClipboard.Checked Then Return Clipboard.GetText().Split(New String() {vbCrLf}, StringSplitOptions.None)
        Return File.ReadAllLines(form.cmbOutputFile.Text)
    End Function

    ''' <summary>
    ''' Calls a private member of the program, throwing what it throws.
    ''' </summary>
    Protected Shared Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Try
            Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>
    ''' Does what opens modal dialogs, answering each dialog in turn with the next step, as a person
    ''' would; a dialog no step answers is closed after ten seconds. A step that throws closes its
    ''' dialog, and what it threw is thrown here.
    ''' </summary>
    Protected Shared Sub WithDialogs(ByVal open As Action, ByVal ParamArray steps() As Action(Of Form))
        Dim answered As New List(Of Form)
        Dim failure As Exception = Nothing
        Dim seen As Date = Date.Now
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If Not dialog.Modal OrElse answered.Contains(dialog) Then Continue For
                    If answered.Count < steps.Length Then
                        answered.Add(dialog)
                        ' Answered after this tick returns, so that a dialog it opens is answered too.
                        Dim answer As Action(Of Form) = steps(answered.Count - 1)
                        dialog.BeginInvoke(Sub()
                                               Try
                                                   answer(dialog)
                                               Catch ex As Exception
                                                   failure = ex
                                                   dialog.Close()
                                               End Try
                                           End Sub)
                    ElseIf Date.Now > seen.AddSeconds(10) Then
                        dialog.Close()
                    End If
                    Exit For
                Next
            End Sub
        timer.Start()
        Try
            open()
        Finally
            timer.Stop()
        End Try
        If failure IsNot Nothing Then Throw failure
        Assert.Equal(steps.Length, answered.Count)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As frmFileLister In Forms
            form.Close()
            form.Dispose()
        Next
        Directory.Delete(Folder, True)
    End Sub
End Class
