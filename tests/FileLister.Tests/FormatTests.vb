''' <summary>
''' The line format: its directives in a run, and the compiler and formatters behind them.
''' </summary>
Public Class FormatTests
    Inherits TempIniTest

    ''' <summary>
    ''' Compiles the format as a run does and formats one item with it.
    ''' </summary>
    Private Function FormatItem(ByVal form As frmFileLister, ByVal format As String, ByVal item As String, Optional ByVal isDir As Boolean = False, Optional ByVal dirSize As Long = 0) As String
        ' A new OutputFormat list is set before compiling, so the item is formatted by this format
        ' alone.
        RunVars.OutputFormat = New ArrayList
        CallPrivate(form, "CompileOutputFormat", format)
        ' FormatLine takes the item, whether it is a folder, Nothing as its third argument, and
        ' the size to show for a folder.
        Return CallPrivate(form, "FormatLine", item, isDir, Nothing, dirSize)
    End Function

    <Fact>
    Public Sub LineFormatDirectivesComposeEachLine()
        Dim root As String = MakeTree()
        Dim c As String = Path.Combine(root, "sub", "deep", "c.txt")
        ' A fixed write time makes the %m part of the first line predictable.
        File.SetLastWriteTime(c, New Date(2001, 2, 3, 4, 5, 6))
        Dim form As frmFileLister = ShowForm(root, "%f|%g|%h|%p|%e|%d|%s{B}|%m{yyyy-MM-dd HH:mm}|%i{7,3,3}|%t|%r|%l|%%%n", Path.Combine(Folder, "out.txt"))
        form.cmbSearchPattern.Text = "c.*"
        ' With files and folders both listed, each folder holding the match gets a line of its own
        ' after it.
        form.cmbFileDirList.SelectedIndex = FileOrDirListEnum.FilesAndDirs
        ' %p writes the path without the root's leading "/", so the expected text drops that
        ' character.
        Dim noRoot As String = root.Substring(1)
        RunAndWait(form)
        ' %i{7,3,3} starts at 7, steps by 3 and pads to 3 digits: 007, 010, 013. Folder lines have
        ' a trailing backslash in %f and %g and an empty %h, and sub shows 0B because no matched
        ' file lies directly inside it. The byte order mark at the start of the file is trimmed
        ' before comparing.
        Assert.Equal("c.txt|c|.txt|" & noRoot & "/sub/deep/|sub/deep/|/|3B|2001-02-03 04:05|007|" & vbTab & "|" & vbCr & "|" & vbLf & "|%" & vbCrLf &
                     "deep\|deep\||" & noRoot & "/sub/|sub/|/|3B|" & Directory.GetLastWriteTime(Path.GetDirectoryName(c)).ToString("yyyy-MM-dd HH:mm") & "|010|" & vbTab & "|" & vbCr & "|" & vbLf & "|%" & vbCrLf &
                     "sub\|sub\||" & noRoot & "/||/|0B|" & Directory.GetLastWriteTime(Path.Combine(root, "sub")).ToString("yyyy-MM-dd HH:mm") & "|013|" & vbTab & "|" & vbCr & "|" & vbLf & "|%" & vbCrLf,
                     File.ReadAllText(Path.Combine(Folder, "out.txt")).TrimStart(ChrW(&HFEFF)))
    End Sub

    <Fact>
    Public Sub FileHashIsTheHexDigestOfTheFile()
        File.WriteAllText(Path.Combine(Folder, "check.txt"), "123456789")
        ' "123456789" is the usual CRC check input; its CRC-32 is cbf43926, written as lower-case
        ' hex.
        Dim form As frmFileLister = ShowForm(Folder, "%f %z{crc}%n", Path.Combine(Folder, "out.txt"))
        form.cmbSearchPattern.Text = "check.txt"
        Assert.Equal(New String() {"check.txt cbf43926"}, RunAndWait(form))
    End Sub

    <Fact>
    Public Sub EveryHashNameGivesItsDigest()
        Dim check As String = Path.Combine(Folder, "check.txt")
        File.WriteAllText(check, "123456789")
        Dim form As frmFileLister = ShowForm()
        ' The names checked are short forms, full names, mixed case and an unknown name; an
        ' unknown name falls back to CRC-32, sha128 and "s" mean SHA-1, and sha2 means SHA-256.
        Dim digests As New Dictionary(Of String, String) From {
            {"c", "cbf43926"}, {"CRC32", "cbf43926"}, {"unknown", "cbf43926"},
            {"m", "25f9e794323b453885f5181f1b624d0b"},
            {"sha128", "f7c3bc1d808e04732adf679965ccc34ca7ae3441"}, {"s", "f7c3bc1d808e04732adf679965ccc34ca7ae3441"},
            {"sha2", "15e2b0d3c33891ebb0f1ef609ec419420c20e320ce94c65fbc8c3312448eb225"},
            {"SHA384", "eb455d56d2c1a69de64e832011f3393d45f3fa31d6842f21af92d2fe469c499da5e3179847334a18479c8d1dedea1be3"},
            {"sha512", "d9e6762dd1c8eaf6d61b3c6192fc408d4d6d5f1176d0c29169bc24e71c3f274ad27fcd5811b313d681f7e55ec02d73d499c95455b6b5bb503acf574fba8ffe85"}}
        For Each pair As KeyValuePair(Of String, String) In digests
            Assert.Equal(pair.Value, FormatItem(form, "%z{" & pair.Key & "}", check))
        Next
        ' Without braces the default hash of the options is used; folders are not hashed.
        ProgramOptions.DefaultHash = "md5"
        Assert.Equal(digests("m"), FormatItem(form, "%z", check))
        ' A folder item has no digest, so the result is Nothing.
        Assert.Null(FormatItem(form, "%z", Folder, True))
    End Sub

    <Fact>
    Public Sub BadDirectiveSyntaxThrowsItsOwnError()
        Dim form As frmFileLister = ShowForm()
        For Each format As String In New String() {"%s{KB,}", "%s{A", "%m{yyyy", "%c{", "%a{d", "%x{R", "%y{", "%z{md5", "%v{1", "%i{1,2"}
            ' Each malformed directive must raise a MyError whose message begins with the
            ' syntax-error text.
            Dim ex As MyError = Assert.Throws(Of MyError)(Sub() FormatItem(form, format, Folder))
            Assert.StartsWith("A syntax error was detected in your ", ex.Message)
        Next
        ' A non-numeric group number fails on conversion, which the run reports as unexpected.
        Assert.Throws(Of InvalidCastException)(Sub() FormatItem(form, "%v{x}", Folder))
    End Sub

    <Fact>
    Public Sub CompilerKeepsTextAndHandlesPercentSigns()
        Dim file As String = Path.Combine(Folder, "name.ext")
        IO.File.WriteAllText(file, "12345")
        Dim form As frmFileLister = ShowForm()
        ' A doubled percent sign writes one literal percent sign.
        Assert.Equal("a%b", FormatItem(form, "a%%b", file))
        ' An unknown letter drops its "%", and a "%" at the end is dropped.
        Assert.Equal("[q]x", FormatItem(form, "[%q]x%", file))
        Assert.Equal("name.ext|name|.ext", FormatItem(form, "%f|%g|%h", file))
        ' For the five-byte file, "%s{B,}" gives "5B" and "%s{-}" gives the bare number.
        Assert.Equal("5B 5", FormatItem(form, "%s{B,} %s{-}", file))
        ProgramOptions.DefaultFilesizeFormat = "KB"
        ProgramOptions.DefaultDateTimeFormat = "yyyy"
        ' With KB as the default unit, bare "%s" turns 5 bytes into "0KB", and bare "%c" writes
        ' the creation year in the default "yyyy".
        Assert.Equal("0KB|" & IO.File.GetCreationTime(file).ToString("yyyy"), FormatItem(form, "%s|%c", file))
        ' A folder has no extension, and its size is the one handed in.
        Assert.Equal("dir\|dir\||2KB", FormatItem(form, "%f|%g|%h|%s{A}", Path.Combine(Folder, "dir"), True, 2048))
    End Sub

    <Fact>
    Public Sub ResizeBytesPicksTheUnitAndGrouping()
        ' 1024 itself stays in bytes with grouping, while 2048 becomes 2KB.
        Assert.Equal("1,024B", ResizeBytes(1024))
        Assert.Equal("2KB", ResizeBytes(2048))
        ' 1234567890 / 1024^3 ≈ 1.15 gives "1.1GB", and / 1024^2 ≈ 1177.38 gives "1,177.4MB";
        ' yottabytes round to 0.
        Assert.Equal("1.1GB", ResizeBytes(1234567890))
        Assert.Equal("1,177.4MB", ResizeBytes(1234567890, SizeOrder.MegaBytes))
        Assert.Equal("1177.4MB", ResizeBytes(1234567890, SizeOrder.MegaBytes, False))
        Assert.Equal("1,234,567,890B", ResizeBytes(1234567890, SizeOrder.Bytes))
        Assert.Equal("1,234,567,890", ResizeBytes(1234567890, SizeOrder.None))
        Assert.Equal("0YB", ResizeBytes(1234567890, SizeOrder.YottaBytes))
    End Sub

    <Fact>
    Public Sub AttributesAreWrittenAbbreviatedOrInFull()
        Dim form As frmFileLister = ShowForm()
        Dim attribs As FileAttributes = FileAttributes.ReadOnly Or FileAttributes.Archive Or FileAttributes.SparseFile
        ' Letters of set attributes are kept in the pattern's order with "-" copied as is; a
        ' lower-case pattern works too, and a letter whose attribute is unset is left out.
        Assert.Equal("R-A", CallPrivate(form, "FormatAttributes", attribs, "R-A", True))
        Assert.Equal("-A", CallPrivate(form, "FormatAttributes", FileAttributes.Archive, "r-a", True))
        ' A pattern with no attribute letters lists every set attribute, abbreviated or in full;
        ' "S" in full lists only System, though Sparse is also set.
        Assert.Equal("RASp", CallPrivate(form, "FormatAttributes", attribs, "X", True))
        Assert.Equal("Read-only, Archived, Sparse", CallPrivate(form, "FormatAttributes", attribs, "x", False))
        Assert.Equal("System", CallPrivate(form, "FormatAttributes", FileAttributes.System Or FileAttributes.SparseFile, "S", False))
        ProgramOptions.DefaultAttribFormat = "AR"
        ' An empty pattern falls back to DefaultAttribFormat.
        Assert.Equal("AR", CallPrivate(form, "FormatAttributes", attribs, "", True))
    End Sub

    <Fact>
    Public Sub CountersStartStepAndPad()
        Dim form As frmFileLister = ShowForm()
        ' "5,2,3" means start 5, step 2, pad to 3 digits, so the counter gives 005 and then 007;
        ' each call advances it.
        Dim counter As CounterOpOptions = CallPrivate(form, "CompileCounter", "5,2,3")
        Assert.Equal("005", CallPrivate(form, "FormatCounter", counter))
        Assert.Equal("007", CallPrivate(form, "FormatCounter", counter))
        ' A blank start and step give 0 and 1; pad 4 with a quoted space gives "   0".
        counter = CallPrivate(form, "CompileCounter", " , , 4, ' '")
        Assert.Equal("   0", CallPrivate(form, "FormatCounter", counter))
        Assert.Equal("   1", CallPrivate(form, "FormatCounter", counter))
        ' A step of -1 counts down from -1, and a pad of 0 adds no padding.
        counter = CallPrivate(form, "CompileCounter", "-1,-1,0,x")
        Assert.Equal("-1", CallPrivate(form, "FormatCounter", counter))
        Assert.Equal("-2", CallPrivate(form, "FormatCounter", counter))
        ' Each %i directive keeps its own count: the bare one starts at 0 while the other starts
        ' at 3.
        Assert.Equal("3|0", FormatItem(form, "%i{3}|%i", Folder))
    End Sub
End Class
