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

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class
