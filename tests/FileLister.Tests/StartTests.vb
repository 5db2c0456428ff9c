''' <summary>
''' The start: the main form reads its options and history from the INI file when it loads and
''' writes the options back when it closes.
''' </summary>
Public Class StartTests
    Inherits TempIniTest

    <Fact>
    Public Sub MainFormLoadsTheSavedOptions()
        WriteKey("Advanced", "TextEditor", "mousepad")
        WriteKey("Advanced", "SearchPatternDelim", ";")
        WriteKey("Defaults", "Hash", "MD5")
        WriteKey("Paths", "Count", "1")
        WriteKey("Paths", "Path0", "/tmp/listed")
        Using form As New frmFileLister
            form.Show()
            Assert.Equal("mousepad", ProgramOptions.TextEditor)
            Assert.Equal(";"c, ProgramOptions.SearchPatternDelim)
            Assert.Equal("MD5", ProgramOptions.DefaultHash)
            Assert.Equal("G", ProgramOptions.DefaultDateTimeFormat)
            Assert.Equal("/tmp/listed", form.cmbPath.Items(0))
            ProgramOptions.TextEditor = "vi"
            form.Close()
        End Using
        Assert.Equal("vi", ReadStringKey("Advanced", "TextEditor"))
    End Sub
End Class
