<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points Config at a FileLister.ini of its own in a new temporary folder.
''' </summary>
Public MustInherit Class TempIniTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "FileListerTest" & Guid.NewGuid().ToString("N"))

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        ConfigFile = Path.Combine(Folder, "FileLister.ini")
    End Sub

    ''' <summary>
    ''' Runs the listing as menu Run does and pumps the form's messages until the run has ended.
    ''' </summary>
    Protected Shared Sub RunAndWait(ByVal form As frmFileLister)
        form.mnuRun.PerformClick()
        Dim until As Date = Date.Now.AddSeconds(30)
        Do While form.mnuRun.Text <> "Run" AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Assert.Equal("Run", form.mnuRun.Text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class
