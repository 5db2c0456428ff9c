''' <summary>
''' The settings store: Config's public calls, through the Windows-API stand-in, on a fresh INI file.
''' </summary>
Public Class ConfigTests
    Inherits TempIniTest

    ''' <summary>
    ''' Reading "advanced"/"texteditor" after writing "Advanced"/"TextEditor" checks that section
    ''' and key names match regardless of case.
    ''' </summary>
    <Fact>
    Public Sub KeyIsWrittenAndReadBackWithDefaultForMissingOnes()
        Assert.True(WriteKey("Advanced", "TextEditor", "mousepad"))
        Assert.True(WriteKey("Advanced", "Flag", "True"))
        Assert.Equal("mousepad", ReadStringKey("advanced", "texteditor", "notepad"))
        ' The value written as "True" is expected to read back as "1", so a boolean-looking value
        ' is not stored as typed.
        Assert.Equal("1", ReadStringKey("Advanced", "Flag"))
        Assert.Equal("notepad", ReadStringKey("Advanced", "Missing", "notepad"))
        Assert.Equal("x", ReadStringKey("NoSection", "TextEditor", "x"))
        Assert.Contains("[Advanced]", File.ReadAllText(ConfigFile))
        ' A value longer than the first buffer of 255 characters comes back whole.
        Dim longValue As String = New String("x"c, 300)
        ' 300 characters overflow the first 255-character buffer, so this read only passes if
        ' ReadStringKey retries with a larger buffer.
        WriteKey("Paths", "Path0", longValue)
        Assert.Equal(longValue, ReadStringKey("Paths", "Path0"))
    End Sub

    <Fact>
    Public Sub ReadIntKeyFallsBackToDefaultOutsideMinMax()
        WriteKey("Paths", "Count", "15")
        Assert.Equal(15, ReadIntKey("Paths", "Count", 5))
        ' 15 lies above the range 1 to 10, so the default 5 comes back; with a minimum of 20 and
        ' Nothing as the maximum, 15 falls below the minimum and the default wins again.
        Assert.Equal(5, ReadIntKey("Paths", "Count", 5, 1, 10))
        Assert.Equal(5, ReadIntKey("Paths", "Count", 5, 20, Nothing))
        ' A missing key gives the default even when a range is passed.
        Assert.Equal(7, ReadIntKey("Paths", "Missing", 7, 1, 10))
    End Sub

    <Fact>
    Public Sub SectionNamesAndSectionEntriesAreListed()
        WriteKey("One", "a", "1")
        WriteKey("Two", "b", "x=y")
        WriteKey("Two", "c", "3")
        ' Section names are expected in the order the sections were first written.
        Assert.Equal(New String() {"One", "Two"}, ReadSectionNames())
        Dim pairs() As KeyPair = ReadSection("Two")
        Assert.Equal(2, pairs.Length)
        Assert.Equal("b", pairs(0).Key)
        ' Key "b" with value "x=y" shows that an entry is split at its first equals sign only.
        Assert.Equal("x=y", pairs(0).Value)
        Assert.Equal("c", pairs(1).Key)
        Assert.Equal("3", pairs(1).Value)
    End Sub

    <Fact>
    Public Sub ClearKeyAndDeleteSectionRemoveOnlyWhatTheyName()
        WriteKey("One", "a", "1")
        WriteKey("One", "b", "2")
        WriteKey("Two", "c", "3")
        ' "one" and "A" still find section One and key a, because the names match regardless of
        ' case.
        Assert.True(ClearKey("one", "A"))
        Assert.Equal("gone", ReadStringKey("One", "a", "gone"))
        Assert.Equal("2", ReadStringKey("One", "b"))
        ' Deleting "two" must leave section One and its remaining key untouched.
        Assert.True(DeleteSection("two"))
        Assert.Equal(New String() {"One"}, ReadSectionNames())
        Assert.Equal("2", ReadStringKey("One", "b"))
    End Sub

    <Fact>
    Public Sub BackupIsRestoredOverLaterChanges()
        WriteKey("One", "a", "before")
        Assert.True(Backup())
        WriteKey("One", "a", "after")
        Assert.True(RestoreBackup())
        Assert.Equal("before", ReadStringKey("One", "a"))
        ' Once the ".bak" copy next to the file is gone, RestoreBackup reports False.
        File.Delete(ConfigFile & ".bak")
        Assert.False(RestoreBackup())
    End Sub

    <Fact>
    Public Sub SectionIsReplacedClearedAndTheFileEmptied()
        WriteKey("One", "a", "1")
        WriteKey("One", "b", "2")
        ' WriteSection replaces the whole section: the new key reads back as "1" and the old key a
        ' is gone.
        Assert.True(WriteSection("One", New KeyPair() {New KeyPair("c", "True")}))
        Assert.Equal("1", ReadStringKey("One", "c"))
        Assert.Equal("none", ReadStringKey("One", "a", "none"))
        ' ClearSection empties the entries but keeps the section name listed, so ReadSection with
        ' True returns an empty string.
        Assert.True(ClearSection("One"))
        Assert.Equal(New String() {"One"}, ReadSectionNames())
        Assert.Equal("", ReadSection("One", True))
        ' Clear truncates the file to zero bytes rather than deleting it.
        Assert.True(Clear())
        Assert.Equal(0, New FileInfo(ConfigFile).Length)
    End Sub

    <Fact>
    Public Sub LongSectionListGrowsTheBufferUntilItFits()
        ' One hundred section names are more than the first buffer holds, so the list must be
        ' re-read with a larger buffer; the last name shows nothing was cut off.
        For i As Integer = 0 To 99
            WriteKey("Section number " & i, "k", "v")
        Next
        Dim names() As String = ReadSectionNames()
        Assert.Equal(100, names.Length)
        Assert.Equal("Section number 99", names(99))
    End Sub
End Class
