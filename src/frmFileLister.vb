' Builds a listing of files and folders from a folder path or a set of dropped items. Items are
' filtered by wildcards or a regex, and each one becomes a line shaped by a template of '%'
' directives, sent to a text file or to the clipboard. RunList checks the form's inputs, copies
' them into ListSettings and starts a background thread that runs StartList. StartList resolves
' paths, opens the output, compiles the template into RunVars.OutputFormat, then walks the folders
' with ListFiles, which passes items to FormatLine and OutputLine. The worker reaches the window
' through Invoke on lblCurDir, and a run is closed through InvokeCleanup and CleanupList, which
' restore the controls.
Imports System.IO
Imports System.IO.StreamReader
Imports System.Threading
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Text
Imports System.Runtime.InteropServices

Public Class frmFileLister
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        ' The shared reference is what the listing code uses for its Invoke calls on lblCurDir. It
        ' is replaced whenever a form is built, so after the retry in Main the second form becomes
        ' the target.
        MainInstance = Me

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' ANSI entry point. The path goes in as a by-reference VB string buffer, so the API shortens
    ''' it in place to fit the given pixel width. CompactPath then cuts the result at its first null
    ''' character.
    ''' </summary>
    <DllImport("shlwapi.dll", EntryPoint:="PathCompactPathA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function PathCompactPath(ByVal hDC As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszPath As String, ByVal dx As Integer) As Integer
    End Function

    ''' <summary>
    ''' The device context taken here is handed back with ReleaseDC inside CompactPath once the path
    ''' has been shortened.
    ''' </summary>
    <DllImport("user32", EntryPoint:="GetDC", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function GetDC(ByVal hwnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32", EntryPoint:="ReleaseDC", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function ReleaseDC(ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Integer
    End Function

#End Region


    ''' <summary>
    ''' Visual styles are turned on in code only when no ".manifest" file sits beside the
    ''' executable. If the form's message loop fails with an SEHException, a ".manifest.bak" beside
    ''' the executable is renamed to ".manifest", and a new form is run once more.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        If Not IO.File.Exists(Application.ExecutablePath & ".manifest") Then
            Application.EnableVisualStyles()
            Application.DoEvents()
        End If
        Try
            Application.Run(New frmFileLister())
        Catch mySEHException As System.Runtime.InteropServices.SEHException
            If File.Exists(Application.ExecutablePath & ".manifest.bak") Then
                File.Move(Application.ExecutablePath & ".manifest.bak", Application.ExecutablePath & ".manifest")
            End If
            ' The second Application.Run is outside the Try, so a further SEHException leaves
            ' Main.
            Application.Run(New frmFileLister())
        End Try
    End Sub

    ''' <summary>
    ''' Settings of the current list
    ''' </summary>
    Private ListSettings As ListSettingsType

    ''' <summary>
    ''' The listing thread
    ''' </summary>
    Private ListFilesThread As Thread

    ''' <summary>
    ''' Dialog after first regex error
    ''' </summary>
    Private RegexErr As Boolean = False

    ''' <summary>
    ''' The index (starting 0) of the capturing group menu item so it can be configured on activation
    ''' </summary>
    Private CapturingGroupMenuItem As Integer = 0

    ''' <summary>
    ''' The number of lines from the last search and listing. This is to display info under results.
    ''' </summary>
    Private LastSearchMatches As Long, LastSearchLines As Long

    ''' <summary>
    ''' List of dropped items
    ''' </summary>
    Private DroppedFiles() As String

    ''' <summary>
    ''' The position of the cursor/cursor selection of the main window's format line. See GotFocus and Changed events for more info.
    ''' </summary>
    Private LineFormatComboStartSel As Integer = 0, LineFormatComboLenSel As Integer = 0

    ''' <summary>
    ''' A static reference to call this instance from a thread.
    ''' </summary>
    Private Shared MainInstance As frmFileLister


#Region " Form Events "

    Private Sub frmFileLister_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ProgramOptions is filled before anything reads its delimiter, editor or default formats.
        ' The insert menu is built next, which records CapturingGroupMenuItem, and the combo
        ' histories are loaded last.
        LoadSettings()
        SetupInsFormatMenu()
        LoadCombos() ' (in that order)
        cmbFileDirList.SelectedIndex = 1 ' Situate this after LoadCombos so that it doesn't trigger a wipe of the search pattern

    End Sub

    ''' <summary>
    ''' Each option is read with a fallback value. Only the first character of the stored delimiter
    ''' is kept, so a stored "||" acts as "|".
    ''' </summary>
    Private Sub LoadSettings()
        ProgramOptions.TextEditor = ReadStringKey("Advanced", "TextEditor", "notepad")
        ProgramOptions.SearchPatternDelim = ReadStringKey("Advanced", "SearchPatternDelim", "|").Chars(0)
        ProgramOptions.DefaultFilesizeFormat = ReadStringKey("Defaults", "FilesizeFormat", "A,")
        ProgramOptions.DefaultDateTimeFormat = ReadStringKey("Defaults", "DateTimeFormat", "G")
        ProgramOptions.DefaultAttribFormat = ReadStringKey("Defaults", "AttributeFormat", "DRHSA")
        ProgramOptions.DefaultHash = ReadStringKey("Defaults", "Hash", "CRC")
    End Sub

    ''' <summary>
    ''' Writes the same six keys that LoadSettings reads, so whatever ProgramOptions holds when the
    ''' form closes is what the next start loads.
    ''' </summary>
    Private Sub SaveSettings()
        WriteKey("Advanced", "TextEditor", ProgramOptions.TextEditor)
        WriteKey("Advanced", "SearchPatternDelim", ProgramOptions.SearchPatternDelim)
        WriteKey("Defaults", "FilesizeFormat", ProgramOptions.DefaultFilesizeFormat)
        WriteKey("Defaults", "DateTimeFormat", ProgramOptions.DefaultDateTimeFormat)
        WriteKey("Defaults", "AttributeFormat", ProgramOptions.DefaultAttribFormat)
        WriteKey("Defaults", "Hash", ProgramOptions.DefaultHash)
    End Sub

#Region " File Line Composition "
    ' - - - - - - - - - - - - - -
    Private Sub SetupInsFormatMenu()
        ' Each caption begins with its directive, and the '&' makes the letter after '%' the
        ' item's mnemonic. The click handlers rebuild the directive from that mnemonic, so
        ' changing the caption letter changes the text inserted. Items ending in "..." open a
        ' dialog that supplies the braces parameter.
        mnuInsFormat.MenuItems.Add("%&f" & vbTab & "File Name", AddressOf mnuInsFormat_Click)
        mnuInsFormat.MenuItems.Add("%&g" & vbTab & "File Name Part", AddressOf mnuInsFormat_Click)
        mnuInsFormat.MenuItems.Add("%&h" & vbTab & "File Name Extension", AddressOf mnuInsFormat_Click)
        mnuInsFormat.MenuItems.Add("%&s" & vbTab & "File Size...", AddressOf FileSizeInsert)
        mnuInsFormat.MenuItems.Add("%&m" & vbTab & "File Modified Date...", AddressOf FileDateInsert)
        mnuInsFormat.MenuItems.Add("%&c" & vbTab & "File Created Date...", AddressOf FileDateInsert)
        mnuInsFormat.MenuItems.Add("%&a" & vbTab & "File Accessed Date...", AddressOf FileDateInsert)
        mnuInsFormat.MenuItems.Add("%&x" & vbTab & "File Attribs Abbrev...", AddressOf FileAttribInsert)
        mnuInsFormat.MenuItems.Add("%&y" & vbTab & "File Attribs Full...", AddressOf FileAttribInsert)
        mnuInsFormat.MenuItems.Add("%&z" & vbTab & "File Hash...", AddressOf FileHashInsert)
        mnuInsFormat.MenuItems.Add("-")
        mnuInsFormat.MenuItems.Add("%&i" & vbTab & "Counter...", AddressOf CounterInsert)
        mnuInsFormat.MenuItems.Add("%&v" & vbTab & "Capturing Groups...", AddressOf GroupInsert)
        ' Count - 1 is the index of the item just added, and separators count as items. Ten
        ' directive items take indexes 0 to 9, the separator 10, the counter 11, so this stores
        ' 12.
        CapturingGroupMenuItem = mnuInsFormat.MenuItems.Count - 1 ' Get the list position
        mnuInsFormat.MenuItems.Add("-")
        mnuInsFormat.MenuItems.Add("%&p" & vbTab & "Path", AddressOf mnuInsFormat_Click)
        mnuInsFormat.MenuItems.Add("%&e" & vbTab & "Relative Path", AddressOf mnuInsFormat_Click)
        mnuInsFormat.MenuItems.Add("%&d" & vbTab & "Drive Letter", AddressOf mnuInsFormat_Click)
        mnuInsFormat.MenuItems.Add("-")
        mnuInsFormat.MenuItems.Add("%&t" & vbTab & "Tab", AddressOf mnuInsFormat_Click)
        mnuInsFormat.MenuItems.Add("%&r" & vbTab & "Carriage-Return", AddressOf mnuInsFormat_Click)
        mnuInsFormat.MenuItems.Add("%&l" & vbTab & "Linefeed", AddressOf mnuInsFormat_Click)
        mnuInsFormat.MenuItems.Add("%&n" & vbTab & "CRLF", AddressOf mnuInsFormat_Click)
    End Sub

    Private Sub cmdInsFormat_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsFormat.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Or e.Button = Windows.Forms.MouseButtons.Right Then
            ' Capture groups exist only in regex mode, so the group item is enabled or disabled
            ' from chkRegex just before the menu opens, because the checkbox may have changed
            ' since the last opening.
            If Not chkRegex.Checked Then mnuInsFormat.MenuItems(CapturingGroupMenuItem).Enabled = False Else mnuInsFormat.MenuItems(CapturingGroupMenuItem).Enabled = True
            mnuInsFormat.Show(cmdInsFormat, New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub mnuInsFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MenuItem As MenuItem = CType(sender, MenuItem)
        ' Separators have no mnemonic, so the null-character test skips them. The letter is
        ' lowercased because CompileOutputFormat compares directive letters case-sensitively
        ' against lowercase ones.
        If MenuItem.Mnemonic <> ControlChars.NullChar Then InsertPattern("%" & MenuItem.Mnemonic.ToString.ToLower)
    End Sub

    Private Sub FileSizeInsert(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sizeDiag As frmSizeDiag = New frmSizeDiag
        Dim returnstr As String = sizeDiag.MyShowDialog(Me)
        If returnstr IsNot Nothing Then 'if not cancelled
            ' A Nothing result inserts nothing. An empty result inserts a bare "%s", which later
            ' takes DefaultFilesizeFormat. A result such as "A," inserts "%s{A,}".
            If returnstr.Length > 0 Then InsertPattern("%s{" & returnstr & "}") Else InsertPattern("%s")
        End If
    End Sub

    ''' <summary>
    ''' One handler serves the Modified, Created and Accessed items; the menu item's mnemonic picks
    ''' 'm', 'c' or 'a'. A result "yyyy-MM-dd" from the Modified item inserts "%m{yyyy-MM-dd}", and
    ''' an empty result inserts a bare "%m", which uses DefaultDateTimeFormat.
    ''' </summary>
    Private Sub FileDateInsert(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MenuItem As MenuItem = CType(sender, MenuItem)
        If MenuItem.Mnemonic <> ControlChars.NullChar Then
            Dim dateDiag As frmDateDiag = New frmDateDiag
            Dim returnstr As String = dateDiag.MyShowDialog(Me)
            If returnstr IsNot Nothing Then
                If returnstr.Length > 0 Then
                    InsertPattern("%" & MenuItem.Mnemonic.ToString.ToLower & "{" & returnstr & "}")
                Else
                    InsertPattern("%" & MenuItem.Mnemonic.ToString.ToLower)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the abbreviated ('x') and full ('y') attribute items. A result "RHS" from the full
    ''' item inserts "%y{RHS}", and an empty result inserts a bare directive that uses
    ''' DefaultAttribFormat.
    ''' </summary>
    Private Sub FileAttribInsert(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MenuItem As MenuItem = CType(sender, MenuItem)
        If MenuItem.Mnemonic <> ControlChars.NullChar Then
            Dim AttribDiag As frmAttribDiag = New frmAttribDiag
            Dim returnstr As String = AttribDiag.MyShowDialog(Me)
            If returnstr IsNot Nothing Then
                If returnstr.Length > 0 Then
                    InsertPattern("%" & MenuItem.Mnemonic.ToString.ToLower & "{" & returnstr & "}")
                Else
                    InsertPattern("%" & MenuItem.Mnemonic.ToString.ToLower)
                End If
            End If
        End If
    End Sub

    Private Sub FileHashInsert(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim HashDiag As frmHashDiag = New frmHashDiag
        Dim returnstr As String = HashDiag.MyShowDialog(Me)
        ' An empty result inserts nothing here, unlike the other dialogs. A bare "%z" typed by
        ' hand still compiles, using DefaultHash.
        If returnstr.Length > 0 Then
            InsertPattern("%z{" & returnstr & "}")
        End If
    End Sub

    Private Sub CounterInsert(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim counterDiag As frmCounterDiag = New frmCounterDiag
        Dim returnstr As String = counterDiag.MyShowDialog(Me)
        If returnstr IsNot Nothing Then 'if not cancelled
            If returnstr.Length > 0 Then InsertPattern("%i{" & returnstr & "}") Else InsertPattern("%i")
        End If
    End Sub

    Private Sub GroupInsert(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim groupDiag As frmGroupDiag = New frmGroupDiag
        Dim returnint As Integer = groupDiag.MyShowDialog(Me, cmbSearchPattern.Text)
        ' The dialog gets the current search pattern and returns a group number, or -1 when
        ' nothing is to be inserted. A result of 2 inserts "%v{2}".
        If returnint > -1 Then 'if cancelled, return -1
            InsertPattern("%v{" & returnint & "}")
        End If
    End Sub

    ''' <summary>
    ''' Works from the remembered caret and selection rather than the combo's live ones, because
    ''' focus has moved to the button or menu. With text "%d%p%f%n", start 2 and length 2, inserting
    ''' "%e" gives "%d%e%f%n" and the caret moves to 4. The Focus call then fires
    ''' cmbFormat_GotFocus, which puts the caret back at that spot.
    ''' </summary>
    Private Sub InsertPattern(ByVal Pattern As String)
        'Insert text
        If LineFormatComboLenSel > 0 Then cmbFormat.Text = cmbFormat.Text.Remove(LineFormatComboStartSel, LineFormatComboLenSel)
        cmbFormat.Text = cmbFormat.Text.Insert(LineFormatComboStartSel, Pattern)

        'Move cursor past inserted text
        LineFormatComboStartSel = LineFormatComboStartSel + Pattern.Length
        LineFormatComboLenSel = 0
        cmbFormat.Focus()
    End Sub

    Private Sub cmdDefFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefFormat.Click
        ' Drive root, path below the root, then name and CRLF. For a file "C:\data\a.txt" the line
        ' is "C:\" + "data\" + "a.txt" + CRLF, which rebuilds the full path.
        cmbFormat.Text = "%d%p%f%n"
    End Sub

#End Region

#Region " Output Options "
    ' - - - - - - - - - - - - -
    Private Sub optOutputFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optOutputFile.CheckedChanged
        ' These options matter only when writing to a file, so they follow the output-file option.
        cmbOutputFile.Enabled = optOutputFile.Checked
        cmdOutputFileBrowse.Enabled = optOutputFile.Checked
        chkOpenComplete.Enabled = optOutputFile.Checked
        chkAppendOutput.Enabled = optOutputFile.Checked
        chkBufferOutput.Enabled = optOutputFile.Checked
        chkExecComplete.Enabled = optOutputFile.Checked
    End Sub
#End Region '' ENDREGION

#Region " Run Buttons "
    ' - - - - - - - - - - - -

    Private Sub SetCurDirText(ByVal Text As String)
        ' Called on the UI thread through SetCurDirTextDelegate when the worker reports progress.
        lblCurDir.Text = Text
    End Sub

    ''' <summary>
    ''' The same menu item starts and stops a run, as RunList decides from its caption.
    ''' </summary>
    Private Sub mnuRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRun.Click
        RunList()
    End Sub

    ''' <summary>
    ''' The caption "Run" marks the idle state. The checks run in order, and a failing check returns
    ''' before ListSettings is changed. The regex prompt and the hash warning only ask; the
    ''' terminator and hash prompts end the run when answered No.
    ''' </summary>
    Private Sub RunList()

        If mnuRun.Text = "Run" Then
            ' When items have been dropped the path box is disabled and ignored, so an empty path
            ' is allowed then.
            If Not IsDropBoxFull() AndAlso cmbPath.Text.Length = 0 Then
                MsgBox("No path specified.", MsgBoxStyle.Exclamation, "Cannot Run.")
                Exit Sub
            End If

            If cmbSearchPattern.Text.Length = 0 Then
                MsgBox("No search pattern specified. You need at least a * wildcard or one character to match.", MsgBoxStyle.Exclamation, "Cannot Run.")
                Exit Sub
            End If

            If cmbFormat.Text.Length = 0 Then
                MsgBox("No line format pattern specified.", MsgBoxStyle.Exclamation, "Cannot Run.")
                Exit Sub
            End If

            If optOutputFile.Checked And cmbOutputFile.Text.Length = 0 Then
                MsgBox("No output file specified.", MsgBoxStyle.Exclamation, "Cannot Run.")
                Exit Sub
            End If

            If Not chkRegex.Checked Then
                ' Characters that suggest the user typed a regex while in wildcard mode.
                Dim RegexSchars() As Char = New Char() {"(", "[", "|", "^", "\", "/", """", ":"}
                ' The configured delimiter is taken out of the set, so with '|' as delimiter a
                ' pattern like "*.txt|*.log" does not trigger the prompt. Setting Nothing in a
                ' Char array leaves the null character in that slot.
                If Array.IndexOf(RegexSchars, ProgramOptions.SearchPatternDelim) > -1 Then RegexSchars.SetValue(Nothing, Array.IndexOf(RegexSchars, ProgramOptions.SearchPatternDelim))
                If cmbSearchPattern.Text.IndexOfAny(RegexSchars) > -1 Then
                    ' Answering No keeps wildcard mode; the run goes on in both cases.
                    If MsgBox("It looks like you might be using a regular expression search pattern. Would you like to search with regex?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Regex?") = MsgBoxResult.Yes Then chkRegex.Checked = True
                End If
            End If

            ' Only the last two characters are checked, and only "%n", "%r" and "%l" count as
            ' terminators. OutputLine adds none of its own, so without one the lines run together.
            If Not cmbFormat.Text.EndsWith("%n") AndAlso Not cmbFormat.Text.EndsWith("%r") AndAlso Not cmbFormat.Text.EndsWith("%l") Then
                If MsgBox("The output format pattern does not end with a line terminator (i.e. linefeed). Do you want to continue regardless? (If this is an intentional omission, then answer Yes.)", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "No Line Terminator?") = MsgBoxResult.No Then Exit Sub
            End If

            ' IndexOf and LastIndexOf differ only when "%z" occurs at least twice. FormatLine
            ' reads the file once per "%z", which is why the warning is given.
            If cmbFormat.Text.IndexOf("%z") <> cmbFormat.Text.LastIndexOf("%z") Then
                If MsgBox("There is more than one file hash in your output format pattern. Note that hashing is not currently optimized for multiple hashes and will take n times longer to complete. Do you want to continue regardless?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Multiple Hashes?") = MsgBoxResult.No Then Exit Sub
            End If

            ' We've handled all of our errors. Now to list some damn files...

            ' Compose the ListSettings structure
            With ListSettings
                ' The path is trimmed, while the pattern and template are copied as typed. The
                ' worker reads this snapshot and does not read the controls.
                .Path = Trim(cmbPath.Text)
                .SearchPattern = cmbSearchPattern.Text
                .Regex = chkRegex.Checked
                .RegexReverseMatching = chkReverseMatching.Checked
                .RegexFullPath = chkFullPath.Checked
                .LineFormat = cmbFormat.Text
                .TraverseSubDirs = chkRecursive.Checked
                .Sort = chkSort.Checked
                ' The combo index is stored directly and later compared with FileOrDirListEnum
                ' values, so the combo's item order has to line up with that enum.
                .FileDirList = cmbFileDirList.SelectedIndex

                If optOutputFile.Checked Then .ListOutputFormat = ListOutputEnum.File Else .ListOutputFormat = ListOutputEnum.Clipboard
                .OutputFile = Trim(cmbOutputFile.Text)
                .BufferOutput = chkBufferOutput.Checked
                .AppendOutput = chkAppendOutput.Checked
                .OpenComplete = chkOpenComplete.Checked
                .ExecComplete = chkExecComplete.Checked
            End With

            ' The worker reaches the window only through Invoke, which waits for the UI thread.
            ' The UI thread is busy in this method until it returns, so these updates take effect
            ' before any cleanup the worker requests.
            RunListThread()
            mnuRun.Text = "Stop"
            mnuReset.Enabled = False
            fraOptions.Enabled = False
        Else
            Try
                ' Abort raises ThreadAbortException in the worker, where StartList catches it
                ' without action. Errors from Abort itself are ignored.
                ListFilesThread.Abort()
            Catch
            End Try
            ' Called on the UI thread, so InvokeCleanup's Invoke runs CleanupList straight away
            ' and the caption returns to "Run".
            InvokeCleanup(False)
        End If

    End Sub

    ''' <summary>
    ''' ThreadStart needs a parameterless method, so the container's ListFilesThread forwards to
    ''' StartDelegate, which points at StartList on this form.
    ''' </summary>
    Private Sub RunListThread()
        Try
            Dim ThreadContainer As ListFilesThreadClass = New ListFilesThreadClass
            ThreadContainer.StartDelegate = New ListFilesThreadDelegate(AddressOf StartList)
            ListFilesThread = New Thread(New ThreadStart(AddressOf ThreadContainer.ListFilesThread))
            ' As a background thread, a running listing does not keep the process alive once the
            ' form has closed.
            ListFilesThread.IsBackground = True
            ListFilesThread.Name = "FileProc"
            ListFilesThread.Start()
        Catch
            MsgBox("Thread could not be created!", MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, "Error!")
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, in this order: resolve the list path, open the output, reset the
    ''' counters and RunVars.OutputFormat, build the regex, compile the template, walk the folders,
    ''' report, then finish the output.
    ''' </summary>
    Private Sub StartList()

        ' Define and expand paths to usable variables so we don't lose them whenever we do a cmbPath.Text lookup
        If Not IsDropBoxFull() Then
            ' A relative path is taken from the program folder, not the current directory: "logs"
            ' becomes StartupPath & "\logs" ("\" being the platform's separator here and below).
            RunVars.ListPath = ListSettings.Path
            If Not System.IO.Path.IsPathRooted(RunVars.ListPath) Then
                If Not RunVars.ListPath.StartsWith(IO.Path.DirectorySeparatorChar) Then RunVars.ListPath = IO.Path.DirectorySeparatorChar & RunVars.ListPath
                RunVars.ListPath = Application.StartupPath & RunVars.ListPath
            End If
            ' A missing folder ends the run before the output is opened, so no empty output file
            ' is created or truncated.
            If Not IO.Directory.Exists(RunVars.ListPath) Then
                MsgBox("Path doesn't exist.", MsgBoxStyle.Exclamation, "Error")
                InvokeCleanup(False)
                Exit Sub
            End If
            ' The trailing separator lets ListFiles and "%e" strip ListPath from full paths. With
            ' "C:\data\", a file in "C:\data\a" gets "%e" = "a\".
            If Not RunVars.ListPath.EndsWith(IO.Path.DirectorySeparatorChar) Then RunVars.ListPath = RunVars.ListPath & IO.Path.DirectorySeparatorChar
        Else
            ' A marker that ListFiles and GetFiles test for, so that dropped items are listed
            ' instead of a folder's contents. In this mode "%e" strips nothing from paths.
            RunVars.ListPath = "<<DropBox>>"
        End If


        Dim OutPathTemp As String

        If ListSettings.ListOutputFormat = ListOutputEnum.File Then
            ' The folder part of the output path is resolved like the list path. "out\list.txt"
            ' gives StartupPath & "\out", and a bare "list.txt" gives StartupPath & "\".
            OutPathTemp = System.IO.Path.GetDirectoryName(ListSettings.OutputFile)
            RunVars.OutputFilePath = ListSettings.OutputFile
            If Not System.IO.Path.IsPathRooted(OutPathTemp) Then
                If Not OutPathTemp.StartsWith("\") Then OutPathTemp = "\" & OutPathTemp
                OutPathTemp = Application.StartupPath & OutPathTemp
            End If

            Try 'Open the file
                ' A folder that cannot be made is reported by the Catch below, as a file that cannot be opened is.
                If Not IO.Directory.Exists(OutPathTemp) Then IO.Directory.CreateDirectory(OutPathTemp)
                ' Append keeps the file's existing text, while the other branch truncates it.
                ' Encoding.Default is the system ANSI code page on .NET Framework.
                If ListSettings.AppendOutput Then
                    'path, append, encoder, buffersize
                    RunVars.OutputFileStream = New IO.StreamWriter(RunVars.OutputFilePath, True, System.Text.Encoding.Default, 1048576)
                Else
                    RunVars.OutputFileStream = New IO.StreamWriter(RunVars.OutputFilePath, False, System.Text.Encoding.Default, 1048576)
                End If

                ' With buffering off, AutoFlush writes each line to disk as OutputLine writes it,
                ' so the file grows during the run. With buffering on, text reaches disk when the
                ' buffer fills, at the Flush after listing, or at Close in CleanupList.
                If ListSettings.BufferOutput Then RunVars.OutputFileStream.AutoFlush = False Else RunVars.OutputFileStream.AutoFlush = True
            Catch
                ' Whichever button is chosen, the run ends here: cleanup is requested and the
                ' worker aborts itself.
                MsgBox("File Error: Could not open output file. Ensure no other program is currently using the file.", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical, "File Error")
                InvokeCleanup(False)
                Try
                    ' Aborting the current thread raises ThreadAbortException. The empty Catch
                    ' takes it, but the runtime raises it again at the end of the Catch, so the
                    ' worker still ends and nothing below runs.
                    Thread.CurrentThread.Abort()
                Catch
                End Try
            End Try
        End If

        If ListSettings.ListOutputFormat = ListOutputEnum.Clipboard Then
            ' Clipboard output is collected in an invisible multiline TextBox. MaxLength 0 removes
            ' the length limit, and at the end Cut moves the whole text onto the clipboard.
            RunVars.ClipboardText = New TextBox
            RunVars.ClipboardText.Visible = False
            RunVars.ClipboardText.MaxLength = 0
            RunVars.ClipboardText.Multiline = True
            RunVars.ClipboardText.TabStop = False
            RunVars.ClipboardText.Text = ""
        End If

        RegexErr = False ' Make sure we don't have extraneous forgotten values screwing up output
        LastSearchMatches = 0
        LastSearchLines = 0

        ' (Re-)initialize RunVars. Shouldn't take up too many cycles. Done to preserve prior stuff for debugging, but also make sure we aren't loading previous loops.
        RunVars.OutputFormat = New ArrayList

        Try
            ' The regex is built once per run. Compiled suits matching every file, CultureInvariant
            ' keeps case rules independent of locale, and Singleline lets "." match a newline. A
            ' syntax error ends the run through the general handler below.
            If ListSettings.Regex Then RunVars.RegexPattern = New System.Text.RegularExpressions.Regex(ListSettings.SearchPattern, System.Text.RegularExpressions.RegexOptions.Compiled Or System.Text.RegularExpressions.RegexOptions.CultureInvariant Or System.Text.RegularExpressions.RegexOptions.Singleline)
            ' The template is compiled before any item is read, so a directive syntax error ends
            ' the run through MyError before a single line is written.
            CompileOutputFormat(ListSettings.LineFormat)
            ' The byte total ListFiles returns for the top folder is not used here.
            ListFiles(RunVars.ListPath)
        Catch ex As MyError
            ' MyError carries a message written for the user, so it is shown as is and not logged.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            InvokeCleanup(False)
            Try
                Thread.CurrentThread.Abort()
            Catch
            End Try
        Catch ex As Threading.ThreadAbortException
            ' Do nothing
        Catch ex As Exception
            ' Unexpected error, show an error message and write a log file
            Try
                ' Unexpected errors append a timestamp, message, type name and stack trace to
                ' "error.log" in the program folder. If that write fails, only the message is
                ' shown.
                Dim errFile As StreamWriter = File.AppendText(Application.StartupPath & "\error.log")
                errFile.WriteLine("[{0}] {1} :: {2}", Date.Now.ToString("dd/MM/yyyy - HH:mm:ss.fff"), ex.Message, ex.GetType.ToString)
                errFile.Write(ex.StackTrace)
                errFile.Write(ControlChars.Lf & ControlChars.Lf)
                errFile.Flush()
                errFile.Close()
                MsgBox("Unexpected error: " & ex.Message & ControlChars.Lf & ControlChars.Lf & "Send error.log to the author.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Unexpected Error")
            Catch
                MsgBox("Unexpected error: " & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Unexpected Error")
            End Try
            InvokeCleanup(False)
            Try
                Thread.CurrentThread.Abort()
            Catch
            End Try
        End Try

        ' Also reached when ListFiles returns early after a regex error. Matches count files that
        ' passed the filter; items output counts lines written. Listing folders only with 3
        ' folders and 5 matching files shows "Pattern Matches: 5, Items Output: 3".
        MainInstance.lblCurDir.Invoke(New SetCurDirTextDelegate(AddressOf SetCurDirText), "Pattern Matches: " & LastSearchMatches & ", Items Output: " & LastSearchLines)

        ' Close output file if that's where it went
        Try
            If ListSettings.ListOutputFormat = ListOutputEnum.File Then
                ' Buffered text is pushed out before a program opens the file; closing is left to
                ' CleanupList.
                RunVars.OutputFileStream.Flush()
                If ListSettings.ExecComplete Or ListSettings.OpenComplete Then
                    Dim ErrorOccured As Boolean = False
                    ' ExecComplete opens the output through the shell's file association. If that
                    ' fails, ErrorOccured sends the file to the text editor below even when
                    ' OpenComplete is off.
                    If ListSettings.ExecComplete Then
                        Dim FileOpen As Process = New Process
                        FileOpen.StartInfo.FileName = RunVars.OutputFilePath
                        FileOpen.StartInfo.UseShellExecute = True
                        Try
                            FileOpen.Start()
                        Catch ex As Exception
                            ' Do a bogus catch because if this is run, so is the below, so it's safe to ignore
                            ErrorOccured = True
                        End Try
                    End If
                    If ListSettings.OpenComplete Or ErrorOccured Then
                        ' The editor is started without the shell, with the path as its argument,
                        ' so a relative output path is first made absolute against StartupPath.
                        If Not System.IO.Path.IsPathRooted(RunVars.OutputFilePath) Then RunVars.OutputFilePath = Application.StartupPath & "\" & RunVars.OutputFilePath
                        Dim FileOpen As Process = New Process
                        FileOpen.StartInfo.FileName = ProgramOptions.TextEditor
                        FileOpen.StartInfo.Arguments = RunVars.OutputFilePath
                        FileOpen.StartInfo.UseShellExecute = False
                        Try
                            FileOpen.Start()
                        Catch ex As Exception
                            If ErrorOccured Then MsgBox("Could not open the file with the associated application or the default text editor.", MsgBoxStyle.Exclamation, "Open Error") Else MsgBox("Could not open the file with the default text editor.", MsgBoxStyle.Exclamation, "Open Error")
                        End Try
                    End If
                End If
                ' RunVars.OutputFileStream dereferenced by CleanupList() as needed
            Else
                ' Trailing whitespace, including the final line terminator, is trimmed before Cut,
                ' so "a" CRLF "b" CRLF reaches the clipboard as "a" CRLF "b".
                RunVars.ClipboardText.Text = RunVars.ClipboardText.Text.TrimEnd
                RunVars.ClipboardText.SelectAll()
                RunVars.ClipboardText.Cut()
                RunVars.ClipboardText.Dispose()
                ' RunVars.ClipboardText dereferenced by CleanupList() as needed
            End If
        Catch
            ' The output was not written out, so the run ends as failed and no history is saved.
            MsgBox("Output Error: The listing could not be written to its output.", MsgBoxStyle.Exclamation, "Output Error")
            InvokeCleanup(False)
            Exit Sub
        End Try

        ' Reached only when no abort or output error ended the run above.
        InvokeCleanup(True)
    End Sub

    ''' <summary>
    ''' Called from the worker and from the UI thread (Stop). Invoke runs CleanupList on the UI
    ''' thread and waits for it to finish; on the UI thread it runs it at once. If Invoke itself
    ''' throws, CleanupList runs directly on the calling thread.
    ''' </summary>
    Public Sub InvokeCleanup(ByVal Successful As Boolean)
        Try
            MainInstance.lblCurDir.Invoke(New CleanupListDelegate(AddressOf CleanupList), Successful)
        Catch ex As Exception
            ' Weird non-Invoke error. Bypassing invoke and directly calling now.
            CleanupList(Successful)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the hash stream left open when a run stops partway through a hash, then the output
    ''' file or the clipboard TextBox. It drops RunVars and forces a collection. A successful run
    ''' saves the combo histories and keeps the summary in lblCurDir; a failed one clears the label.
    ''' </summary>
    Private Sub CleanupList(ByVal Successful As Boolean)
        If Not RunVars.HashFileReader Is Nothing Then RunVars.HashFileReader.Close()
        ' ListSettings still holds the finished run's output mode, which picks which resource to
        ' close.
        If ListSettings.ListOutputFormat = ListOutputEnum.File And Not RunVars.OutputFileStream Is Nothing Then RunVars.OutputFileStream.Close()
        If ListSettings.ListOutputFormat = ListOutputEnum.Clipboard And Not RunVars.ClipboardText Is Nothing Then RunVars.ClipboardText.Dispose()
        RunVars.RegexPattern = Nothing
        RunVars = Nothing
        GC.Collect()
        ' SaveCombos edits combo items, which is why cleanup is marshalled to the UI thread.
        If Successful Then SaveCombos()
        If Not Successful Then lblCurDir.Text = ""
        fraOptions.Enabled = True
        mnuRun.Text = "Run"
        mnuReset.Enabled = True
    End Sub
#End Region
#End Region 'ENDREGION

#Region " Run Code "
    ' - - - - - - - - - - - - - - - 
    Private Function ListFiles(ByRef SearchPath As String, Optional ByRef Dir As String = "") As Long
        ' Lists one folder: its subfolders first, recursing when TraverseSubDirs is set, then its
        ' files. SearchPath stays the root with its trailing separator, and Dir is the part below
        ' it. The result is the summed length of the files directly in this folder that passed the
        ' filter, which the caller uses as the size on this folder's line.
        Dim DirTotal As Long, DirSub As Long

        ' Root "C:\data\" with Dir "a\b" gives "C:\data\a\b". The top call has an empty Dir, so it
        ' lists the root itself.
        Dim SearchDir As String = SearchPath & Dir

        ' Shows the folder relative to the root, shortened to fit 470 pixels. The top call's empty
        ' Dir comes back unchanged from CompactPath.
        MainInstance.lblCurDir.Invoke(New SetCurDirTextDelegate(AddressOf SetCurDirText), CompactPath(Dir, 470))

        Try
            Dim allDirs() As String

            ' In drop-box mode the dropped folders take the place of the subfolder list. Without
            ' TraverseSubDirs they are not entered and appear only as folder lines.
            If SearchPath <> "<<DropBox>>" Then
                allDirs = IO.Directory.GetDirectories(SearchDir)
            Else
                Dim dirList As ArrayList = New ArrayList
                ' Dropped entries that are not folders are left for GetDropBoxFiles.
                For LongDummy As Long = 0 To DroppedFiles.Length - 1
                    If IO.Directory.Exists(DroppedFiles(LongDummy)) Then dirList.Add(DroppedFiles(LongDummy))
                Next LongDummy
                If dirList.Count > 0 Then
                    allDirs = dirList.ToArray(GetType(String))
                End If
            End If

            ' allDirs stays Nothing in drop-box mode when no dropped item is a folder, which skips
            ' the loop.
            If Not allDirs Is Nothing AndAlso allDirs.Length > 0 Then
                If ListSettings.Sort And allDirs.Length > 1 Then Array.Sort(allDirs)
                Dim subdir As String
                For Each subdir In allDirs

                    If ListSettings.TraverseSubDirs Then '' Recursion code here
                        If Not IsDropBoxFull() Then
                            ' The root is stripped from the full subfolder path to get the next
                            ' Dir: "C:\data\a\b" minus "C:\data\" gives "a\b".
                            DirSub = ListFiles(SearchPath, subdir.Replace(SearchPath, ""))
                        Else
                            ' Below a dropped folder the root is empty and Dir holds the full
                            ' path, so the recursion lists real folders and no longer takes the
                            ' drop-box branch.
                            DirSub = ListFiles("", subdir)
                        End If
                    End If

                    ' A folder's line is written after its subtree has been listed, so folder
                    ' lines follow their contents. With recursion the folder's size is what its
                    ' own call returned.
                    If CanOutputDirs() Then OutputLine(FormatLine(subdir, True, , DirSub))
                Next subdir
            End If

        Catch ex As UnauthorizedAccessException
            ' Thrown by .Net if current user can't read a dir due to insufficient permissions.
        End Try

        Dim AllFiles() As String

        ' In regex mode all files are fetched and the regex below filters them. In wildcard mode
        ' Directory.GetFiles does the filtering.
        If ListSettings.Regex Then
            AllFiles = GetFiles(SearchDir, "*")
        Else
            ' A pattern such as "*.txt|*.log" is fetched one piece at a time and merged. Empty
            ' pieces from "||" or a trailing delimiter are skipped, and a file that matches two
            ' pieces is listed twice.
            If ListSettings.SearchPattern.IndexOf(ProgramOptions.SearchPatternDelim) > -1 Then
                Dim TmpFiles As ArrayList = New ArrayList
                Dim SearchPatterns() As String = ListSettings.SearchPattern.Split(ProgramOptions.SearchPatternDelim)
                Dim n As Short
                For n = 0 To SearchPatterns.Length - 1
                    If SearchPatterns(n).Length > 0 Then
                        TmpFiles.AddRange(GetFiles(SearchDir, SearchPatterns(n)))
                    End If
                Next n
                AllFiles = TmpFiles.ToArray(GetType(String))
                ' The merged list is sorted whatever the Sort option says, so results from
                ' different pieces interleave by path.
                If AllFiles.Length > 1 Then Array.Sort(AllFiles)
            Else
                AllFiles = GetFiles(SearchDir, ListSettings.SearchPattern)
            End If
        End If

        If AllFiles IsNot Nothing AndAlso AllFiles.Length > 0 Then
            ' Array.Sort compares full path strings, so files sort by name within the folder.
            If ListSettings.Sort And AllFiles.Length > 1 Then Array.Sort(AllFiles)

            ' Holds the last successful match's groups for FormatLine. It stays Nothing in
            ' wildcard mode, so "%v" writes nothing there.
            Dim RegexGroups As GroupCollection = Nothing

            ' Process each file
            For Each file As String In AllFiles

                If ListSettings.Regex Then
                    Try
                        Dim RegexCheck As Match, CheckStr As String
                        ' Matches the file name, or the full path when RegexFullPath is set. "^a"
                        ' matches "C:\x\abc.txt" only in name mode.
                        If ListSettings.RegexFullPath Then CheckStr = file Else CheckStr = IO.Path.GetFileName(file)
                        RegexCheck = RunVars.RegexPattern.Match(CheckStr)
                        ' Xor keeps a file that matches in normal mode or fails to match in
                        ' reverse mode. A match with reverse off, or no match with reverse on,
                        ' keeps it; the other two cases skip it. Reverse mode stores no groups, so
                        ' "%v" writes nothing there.
                        If RegexCheck.Success Xor ListSettings.RegexReverseMatching Then
                            If Not ListSettings.RegexReverseMatching Then RegexGroups = RegexCheck.Groups ' Save results of the match for try-block reasons
                        Else
                            RegexGroups = Nothing
                            Continue For
                        End If
                    Catch ex As ArgumentException
                        ' The first error asks the user. Yes goes on with this file. No sets
                        ' RegexErr and returns, and a later error in the same run then returns
                        ' without asking.
                        If Not RegexErr Then
                            ' Display syntax error message => only error we have
                            If MsgBox("A syntax error was detected in your regular expression. Do you want to continue anyways?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Regex Error") = MsgBoxResult.No Then
                                ' Exit Function returns the function's default value, 0, not
                                ' DirTotal.
                                RegexErr = True
                                Exit Function
                            End If
                        Else
                            Exit Function
                        End If
                    End Try
                End If

                ' Sizes are summed for every file that passed the filter, including when file
                ' lines are not output, so folder sizes still count their files in folders-only
                ' mode.
                Dim fileModel As New FileInfo(file)
                DirTotal += fileModel.Length

                ' Write out the file's details
                If CanOutputFiles() Then OutputLine(FormatLine(file, False, RegexGroups))

                ' Counted even when file lines are not written, which is why the summary can show
                ' more matches than lines.
                LastSearchMatches += 1
            Next file

        End If

        Return DirTotal

    End Function
#End Region 'ENDREGION

#Region " Output Parse "
    ' - - - - - - - - - - - -
    Private Sub CompileOutputFormat(ByVal OutputFormat As String)
        ' Compile the formatting string for faster looped processing into RunVars.OutputFormat

        Dim CloseBrace As Integer, Opcode As OFOpcodeEnum, PatternPos As Integer

        ' Walks the template once and appends opcodes to RunVars.OutputFormat, which FormatLine
        ' replays for each item. Literal runs become Text opcodes, and braces parameters are
        ' parsed now rather than per file. "%d%p%f%n" compiles to DriveLetter, Path, Filename and
        ' Text(CRLF).
        For PatternPos = 0 To OutputFormat.Length - 1
            ' After a one-letter directive, SkipAmt adds 1 and Next adds 1 more, moving past the
            ' '%' and its letter: at "%f" in position 0, the next pass starts at 2.
            Dim SkipAmt As Integer = 1 ' Should be redundant

            ' Seek for a pattern discriptor (%)
            If OutputFormat(PatternPos) = "%" Then

                ' The character after '%', or an empty string at the end, so a lone trailing '%'
                ' falls through to the final Else.
                Dim Readahead As String = SafeStringReadAhead(OutputFormat, PatternPos + 1)

                ' Search "%% for single directive characters (i.e. those that don't need a {*} after the % operator
                If Readahead = "f" Then
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.Filename))
                ElseIf Readahead = "g" Then
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.FilenameNameOnly))
                ElseIf Readahead = "h" Then
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.FilenameExtensionOnly))
                ElseIf Readahead = "p" Then
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.Path))
                ElseIf Readahead = "e" Then
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.RelativePath))
                ElseIf Readahead = "d" Then
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.DriveLetter))
                ElseIf Readahead = "s" Then
                    If SafeStringReadAhead(OutputFormat, PatternPos + 2) = "{" Then
                        ' The closing brace is looked for only among the four characters starting
                        ' at '{', so at most two characters fit between the braces. "%s{A,}"
                        ' parses, while "%s{KB,}" raises the size syntax error.
                        CloseBrace = OutputFormat.IndexOf("}", PatternPos + 2, Math.Min(4, OutputFormat.Length - (PatternPos + 2)))
                        If CloseBrace > -1 Then

                            ' The parameter is the text between the braces. PatternPos moves to
                            ' the '}' and SkipAmt is 0, so Next steps past it: in "%s{A,}x" the
                            ' brace is at 5 and parsing resumes at 6.
                            RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.FileSize, CompileFilesize(OutputFormat.Substring(PatternPos + 3, CloseBrace - (PatternPos + 3)))))
                            PatternPos = CloseBrace
                            SkipAmt = 0
                        Else
                            Throw New MyError("A syntax error was detected in your size parameters. Aborting process.")
                        End If
                    Else
                        ' A bare "%s" uses DefaultFilesizeFormat, "A," unless changed, which means
                        ' automatic units with digit grouping.
                        RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.FileSize, CompileFilesize(ProgramOptions.DefaultFilesizeFormat)))
                    End If
                ElseIf Readahead = "m" OrElse Readahead = "c" OrElse Readahead = "a" Then
                    ' The date kind comes from the same letter that Readahead tested.
                    If OutputFormat(PatternPos + 1) = "m" Then Opcode = OFOpcodeEnum.FileModDate
                    If OutputFormat(PatternPos + 1) = "c" Then Opcode = OFOpcodeEnum.FileCreateDate
                    If OutputFormat(PatternPos + 1) = "a" Then Opcode = OFOpcodeEnum.FileAccessDate

                    If SafeStringReadAhead(OutputFormat, PatternPos + 2) = "{" Then
                        ' Unlike "%s", there is no length limit here: the first '}' after '{'
                        ' closes the parameter, so a date format cannot contain '}'. The same rule
                        ' holds for "%x", "%y", "%z", "%v" and "%i".
                        CloseBrace = OutputFormat.IndexOf("}", PatternPos + 2, OutputFormat.Length - (PatternPos + 2))
                        If CloseBrace > -1 Then
                            ' "%m{yyyy-MM-dd}" stores "yyyy-MM-dd", which FormatLine passes to
                            ' Date.ToString.
                            RunVars.OutputFormat.Add(New OFOpcode(Opcode, New DateOpOptions(OutputFormat.Substring(PatternPos + 3, CloseBrace - (PatternPos + 3)))))
                            PatternPos = CloseBrace
                            SkipAmt = 0
                        Else
                            Throw New MyError("A syntax error was detected in your date parameters. Aborting process.")
                        End If
                    Else
                        ' The default "G" is the general date and long time pattern of the current
                        ' culture.
                        RunVars.OutputFormat.Add(New OFOpcode(Opcode, New DateOpOptions(ProgramOptions.DefaultDateTimeFormat)))
                    End If
                ElseIf Readahead = "x" OrElse Readahead = "y" Then
                    ' 'x' and 'y' share parsing and differ only in whether FormatAttributes
                    ' abbreviates.
                    If OutputFormat(PatternPos + 1) = "x" Then Opcode = OFOpcodeEnum.FileAttribAbbrev
                    If OutputFormat(PatternPos + 1) = "y" Then Opcode = OFOpcodeEnum.FileAttribFull
                    If SafeStringReadAhead(OutputFormat, PatternPos + 2) = "{" Then
                        CloseBrace = OutputFormat.IndexOf("}", PatternPos + 2, OutputFormat.Length - (PatternPos + 2))
                        If CloseBrace > -1 Then
                            ' The parameter is a string of attribute letters such as "RHS", read
                            ' by FormatAttributes.
                            RunVars.OutputFormat.Add(New OFOpcode(Opcode, New AttribOpOptions(OutputFormat.Substring(PatternPos + 3, CloseBrace - (PatternPos + 3)))))
                            PatternPos = CloseBrace
                            SkipAmt = 0
                        Else
                            Throw New MyError("A syntax error was detected in your attribute parameters. Aborting process.")
                        End If
                    Else
                        RunVars.OutputFormat.Add(New OFOpcode(Opcode, New AttribOpOptions(ProgramOptions.DefaultAttribFormat)))
                    End If
                ElseIf Readahead = "z" Then
                    If SafeStringReadAhead(OutputFormat, PatternPos + 2) = "{" Then
                        CloseBrace = OutputFormat.IndexOf("}", PatternPos + 2, OutputFormat.Length - (PatternPos + 2))
                        If CloseBrace > -1 Then
                            ' CompileHashCode maps names like "md5" or "sha256" to an algorithm,
                            ' falling back to CRC32.
                            RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.FileHash, CompileHashCode(OutputFormat.Substring(PatternPos + 3, CloseBrace - (PatternPos + 3)))))
                            PatternPos = CloseBrace
                            SkipAmt = 0
                        Else
                            Throw New MyError("A syntax error was detected in your hash parameters. Aborting process.")
                        End If
                    Else
                        RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.FileHash, CompileHashCode(ProgramOptions.DefaultHash)))
                    End If
                ElseIf Readahead = "v" Then
                    If SafeStringReadAhead(OutputFormat, PatternPos + 2) = "{" Then
                        CloseBrace = OutputFormat.IndexOf("}", PatternPos + 2, OutputFormat.Length - (PatternPos + 2))
                        If CloseBrace > -1 Then
                            ' Implicit String-to-Integer conversion: "%v{2}" gives 2. Text that is
                            ' not a number, as in "%v{x}", throws InvalidCastException, which
                            ' StartList's general handler reports and logs.
                            Dim GroupNumber As Integer = OutputFormat.Substring(PatternPos + 3, CloseBrace - (PatternPos + 3))
                            RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.CaptureGroup, New GroupOpOptions(GroupNumber)))
                            PatternPos = CloseBrace
                            SkipAmt = 0
                        Else
                            Throw New MyError("A syntax error was detected in your capturing group parameters. Aborting process.")
                        End If
                    Else
                        ' A bare "%v" is group 0, the whole match.
                        RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.CaptureGroup, New GroupOpOptions(0)))
                    End If
                ElseIf Readahead = "i" Then
                    If SafeStringReadAhead(OutputFormat, PatternPos + 2) = "{" Then
                        CloseBrace = OutputFormat.IndexOf("}", PatternPos + 2, OutputFormat.Length - (PatternPos + 2))
                        If CloseBrace > -1 Then
                            RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.Counter, CompileCounter(OutputFormat.Substring(PatternPos + 3, CloseBrace - (PatternPos + 3)))))
                            PatternPos = CloseBrace
                            SkipAmt = 0
                        Else
                            Throw New MyError("A syntax error was detected in your counter parameters. Aborting process.")
                        End If
                    Else
                        ' A bare "%i" counts from 0 in steps of 1 with no padding: 0, 1, 2.
                        RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.Counter, New CounterOpOptions(0&, 1, 0, "0"c)))
                    End If
                    ' STRING CONSTANTS
                ElseIf Readahead = "t" Then
                    ' "%t", "%r", "%l" and "%n" compile to fixed text, the same as literal
                    ' characters.
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.Text, New TextOpOptions(ControlChars.Tab)))
                ElseIf Readahead = "r" Then
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.Text, New TextOpOptions(ControlChars.Cr)))
                ElseIf Readahead = "l" Then
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.Text, New TextOpOptions(ControlChars.Lf)))
                ElseIf Readahead = "n" Then
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.Text, New TextOpOptions(ControlChars.CrLf)))
                ElseIf Readahead = "%" Then
                    ' "%%" writes one literal '%'.
                    RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.Text, New TextOpOptions("%")))

                Else
                    ' Nothing else
                    SkipAmt = 0
                End If


                ' For an unknown directive such as "%q", SkipAmt is 0, so only the '%' is consumed
                ' and dropped; the next pass copies "q" as text.
                If SkipAmt > 0 Then PatternPos += SkipAmt
            Else
                ' For the sake of simplicity, let's just take in every character that's not going to be an operator and hang it into the output format (printf pattern)

                ' Placed intentionally below ELSEIF chain

                ' ###Peek ahead to EOS or until we hit the next format pattern 
                Dim nextpercent As Integer
                ' The search starts at the current character, which is not '%', so the run ends at
                ' the next '%' or at the end. In "ab%f", the pass at 0 copies "ab" and sets
                ' PatternPos to 1, so Next resumes at the '%' at 2.
                nextpercent = OutputFormat.IndexOf("%", PatternPos)

                ' Check if there's no more patterns. If so, set the length to the end o the string.
                If nextpercent < 0 Then nextpercent = OutputFormat.Length

                ' Copy in the string constant
                RunVars.OutputFormat.Add(New OFOpcode(OFOpcodeEnum.Text, New TextOpOptions(OutputFormat.Substring(PatternPos, nextpercent - PatternPos))))

                ' Skip parser to the next pattern or EOS (we need (-1-1) in the case of a directly neighboring pattern (i.e. '...%a%...'. Otherwise the pattern would get missed.
                PatternPos = nextpercent - 1
            End If
        Next PatternPos

        ' Done
    End Sub

    ''' <summary>
    ''' Replaces special formatting characters and insert formating data into the output line
    ''' </summary>
    ''' <param name="Filename">Full path + filename</param>
    ''' <returns>Build string</returns>
    Private Function FormatLine(ByRef Filename As String, ByVal IsDir As Boolean, Optional ByVal RegexGroups As GroupCollection = Nothing, Optional ByVal DirSize As Long = 0) As String

        ' Late-bound Object so one variable can hold a DirectoryInfo or a FileInfo. Members found
        ' only on FileInfo, such as Length and DirectoryName, are used only when IsDir is False.
        Dim FileInf As Object
        If IsDir Then FileInf = New IO.DirectoryInfo(Filename) Else FileInf = New IO.FileInfo(Filename)

        ' Starts as Nothing, which VB's string += treats as empty. A template that adds nothing
        ' for an item returns Nothing.
        Dim returnstr As String

        Dim opindex As Integer
        ' Opcodes are replayed in template order.
        For opindex = 0 To RunVars.OutputFormat.Count - 1

            Dim op As OFOpcode = RunVars.OutputFormat(opindex)

            Select Case op.Opcode
                Case OFOpcodeEnum.Text
                    returnstr += CType(op.Options, TextOpOptions).TextString

                Case OFOpcodeEnum.Filename
                    ' Folders get a trailing backslash on "%f" and "%g", which sets folder lines
                    ' apart from file lines.
                    If Not IsDir Then returnstr += FileInf.Name
                    If IsDir Then returnstr += FileInf.Name & "\"

                Case OFOpcodeEnum.FilenameNameOnly
                    If Not IsDir Then returnstr += IO.Path.GetFileNameWithoutExtension(FileInf.Name)
                    If IsDir Then returnstr += FileInf.Name & "\"

                ' "%h" includes the dot, as in ".txt", and adds nothing for a folder.
                Case OFOpcodeEnum.FilenameExtensionOnly
                    If Not IsDir Then returnstr += FileInf.Extension

                Case OFOpcodeEnum.FileSize
                    Dim sz As Double
                    ' A folder's size is the DirSize passed in by ListFiles, not a disk query.
                    ' ResizeBytes formats it with the compiled unit and grouping.
                    If Not IsDir Then sz = FileInf.Length
                    If IsDir Then sz = DirSize
                    Dim options As FilesizeOpOptions = CType(op.Options, FilesizeOpOptions)
                    returnstr += ResizeBytes(sz, options.Order, options.Grouping)

                Case OFOpcodeEnum.FileModDate
                    ' The stored format string goes to Date.ToString, so an invalid format throws
                    ' and ends the run through StartList's general handler.
                    Dim lastmodified As Date = FileInf.LastWriteTime
                    returnstr += lastmodified.ToString(CType(op.Options, DateOpOptions).DateFormatString)

                Case OFOpcodeEnum.FileCreateDate
                    Dim createdate As Date = FileInf.CreationTime
                    returnstr += createdate.ToString(CType(op.Options, DateOpOptions).DateFormatString)

                Case OFOpcodeEnum.FileAccessDate
                    Dim accessdate As Date = FileInf.LastAccessTime
                    returnstr += accessdate.ToString(CType(op.Options, DateOpOptions).DateFormatString)

                Case OFOpcodeEnum.FileAttribAbbrev
                    Try
                        ' Reading attributes can fail for items that vanished or cannot be read;
                        ' those errors leave this field empty instead of ending the run.
                        returnstr += FormatAttributes(FileInf.Attributes, CType(op.Options, AttribOpOptions).AttribFormatString, True)
                    Catch ex As ArgumentException
                    Catch ex As IO.IOException
                    End Try

                Case OFOpcodeEnum.FileAttribFull
                    Try
                        returnstr += FormatAttributes(FileInf.Attributes, CType(op.Options, AttribOpOptions).AttribFormatString, False)
                    Catch ex As ArgumentException
                    Catch ex As IO.IOException
                    End Try
                Case OFOpcodeEnum.FileHash
                    ' Folders get no hash. Each "%z" opens and reads the whole file again.
                    If Not IsDir Then returnstr += CalcFileHash(FileInf.FullName, CType(op.Options, HashOpOptions).HashAlgorithm)
                Case OFOpcodeEnum.Path
                    If Not IsDir Then
                        ' The root is stripped from the start, so "C:\data\a.txt" gives "data\".
                        ' Together with "%d" ("C:\") this rebuilds the folder. A separator is added
                        ' unless the line so far already ends with one.
                        returnstr += FileInf.DirectoryName.Substring(System.IO.Path.GetPathRoot(FileInf.DirectoryName).Length)
                        If Not returnstr.EndsWith(IO.Path.DirectorySeparatorChar) Then returnstr += IO.Path.DirectorySeparatorChar
                    Else
                        ' For a folder, its parent's path without the root plus a separator:
                        ' "C:\data\a" gives "data\", and a folder directly under the root gives
                        ' "\".
                        returnstr += FileInf.Parent.FullName.Substring(System.IO.Path.GetPathRoot(FileInf.ToString).Length) & IO.Path.DirectorySeparatorChar
                    End If
                Case OFOpcodeEnum.RelativePath
                    If Not IsDir Then
                        ' A file's folder with a separator, minus ListPath. With ListPath
                        ' "C:\data\", "C:\data\a\b\x.txt" gives "a\b\", and a file directly in
                        ' ListPath gives "".
                        Dim dummy As String = FileInf.DirectoryName & IO.Path.DirectorySeparatorChar
                        returnstr += dummy.Replace(RunVars.ListPath, "")
                    Else
                        ' For a folder, ListPath and then its own name are removed, leaving its
                        ' parent's relative path: "C:\data\a\b" becomes "a\b\", then "a\".
                        Dim dummy As String = FileInf.FullName & IO.Path.DirectorySeparatorChar
                        dummy = dummy.Replace(RunVars.ListPath, "")
                        returnstr += dummy.Replace(FileInf.Name & IO.Path.DirectorySeparatorChar, "")
                    End If
                Case OFOpcodeEnum.DriveLetter
                    ' The root of the item, such as "C:\" with its separator.
                    returnstr += System.IO.Path.GetPathRoot(FileInf.ToString())

                Case OFOpcodeEnum.CaptureGroup
                    Dim cgIndex As Integer = CType(op.Options, GroupOpOptions).GroupNum
                    ' Without stored groups "%v" adds nothing. Group numbers past the end also add
                    ' nothing: the pattern "(a)(b)" has groups 0 to 2, so "%v{5}" is skipped.
                    If RegexGroups Is Nothing Then Continue For
                    If cgIndex < RegexGroups.Count Then returnstr += RegexGroups(cgIndex).Value

                Case OFOpcodeEnum.Counter
                    ' FormatCounter writes the current count from the opcode's options and then
                    ' advances it by the step.
                    returnstr += FormatCounter(CType(op.Options, CounterOpOptions))

            End Select

        Next opindex

        ' Done
        Return returnstr
    End Function

    ''' <summary>
    ''' Writes the line without adding a terminator; the template's "%n", "%r" or "%l" supplies it.
    ''' Each call adds one to LastSearchLines.
    ''' </summary>
    Private Sub OutputLine(ByRef Line As String)
        ' Output the built string to the requested output method and increment counter
        If ListSettings.ListOutputFormat = ListOutputEnum.File Then
            RunVars.OutputFileStream.Write(Line)
        Else
            ' Appending rebuilds the TextBox text for each line.
            RunVars.ClipboardText.Text &= Line
        End If
        LastSearchLines += 1
    End Sub

#Region " Aid Functions "
    ''' <summary>
    ''' Folder lines are written for FilesAndDirs and DirsOnly.
    ''' </summary>
    Private Function CanOutputDirs() As Boolean
        Return (ListSettings.FileDirList = FileOrDirListEnum.FilesAndDirs OrElse ListSettings.FileDirList = FileOrDirListEnum.DirsOnly)
    End Function

    Private Function CanOutputFiles() As Boolean
        Return (ListSettings.FileDirList = FileOrDirListEnum.FilesAndDirs OrElse ListSettings.FileDirList = FileOrDirListEnum.FilesOnly)
    End Function

    ''' <summary>
    ''' Reads FormatString letter by letter, case-insensitively. Each known letter adds its
    ''' attribute if the flag is set, so the letters pick both which attributes appear and their
    ''' order. With ReadOnly and Archive set and "DRHSA", the result is "RA" abbreviated, or
    ''' "Read-only, Archived" in full.
    ''' </summary>
    Private Function FormatAttributes(ByRef Attribs As FileAttributes, ByVal FormatString As String, ByVal Abbrev As Boolean) As String
        '' Convert the given attribs to a string based on a given formatting style. DRHSA (Dir, RO, Hidd, Sys, Arc)
        Dim returnString As String, ArrayStr As ArrayList = New ArrayList, n As Integer

        ' An empty string uses DefaultAttribFormat, and 'X' or 'x' expands to all letters,
        ' "DRHSACESpT".
        If FormatString.Length = 0 Then
            FormatString = ProgramOptions.DefaultAttribFormat
        ElseIf FormatString.IndexOfAny(New Char() {"X"c, "x"c}) > -1 Then
            FormatString = FormatString.Replace("X", "DRHSACESpT")
            FormatString = FormatString.Replace("x", "DRHSACESpT")
        End If

        For n = 0 To FormatString.Length - 1
            ' In abbreviated mode the output letters are uppercase whatever case was given.
            Select Case Char.ToUpper(FormatString.Chars(n))
                Case "D"c
                    If (Attribs And FileAttributes.Directory) Then
                        If Not Abbrev Then ArrayStr.Add("Directory") Else returnString &= "D"
                    End If
                Case "R"c
                    If (Attribs And FileAttributes.ReadOnly) Then
                        If Not Abbrev Then ArrayStr.Add("Read-only") Else returnString &= "R"
                    End If
                Case "H"c
                    If (Attribs And FileAttributes.Hidden) Then
                        If Not Abbrev Then ArrayStr.Add("Hidden") Else returnString &= "H"
                    End If
                Case "S"c
                    ' "Sp" means Sparse and 'S' alone means System, so "SpS" tests Sparse and then
                    ' System. n is advanced past the 'p'.
                    If SafeStringReadAhead(FormatString, n + 1).ToUpper = "P" Then ' Deal with SpT
                        n += 1
                        If (Attribs And FileAttributes.SparseFile) Then
                            If Not Abbrev Then ArrayStr.Add("Sparse") Else returnString &= "Sp"
                        End If
                    ElseIf (Attribs And FileAttributes.System) Then
                        If Not Abbrev Then ArrayStr.Add("System") Else returnString &= "S"
                    End If
                Case "A"c
                    If (Attribs And FileAttributes.Archive) Then
                        If Not Abbrev Then ArrayStr.Add("Archived") Else returnString &= "A"
                    End If
                Case "C"c
                    If (Attribs And FileAttributes.Compressed) Then
                        If Not Abbrev Then ArrayStr.Add("Compressed") Else returnString &= "C"
                    End If
                Case "E"c
                    If (Attribs And FileAttributes.Encrypted) Then
                        If Not Abbrev Then ArrayStr.Add("Encrypted") Else returnString &= "E"
                    End If
                Case "T"c
                    If (Attribs And FileAttributes.Temporary) Then
                        If Not Abbrev Then ArrayStr.Add("Temporary") Else returnString &= "T"
                    End If
                Case Else
                    ' Characters that name no attribute are copied as text in abbreviated mode:
                    ' "R-H" gives "R-H" when both flags are set and "-" when neither is.
                    If Abbrev Then returnString &= FormatString(n)
            End Select
        Next n

        ' Full mode joins the names with ", ". No matching flags gives an empty string, while
        ' abbreviated mode returns Nothing in that case.
        If Not Abbrev Then returnString = System.String.Join(", ", CType(ArrayStr.ToArray(GetType(String)), String()))

        Return returnString

    End Function

    ''' <summary>
    ''' A ',' anywhere turns on digit grouping and is removed. The rest names the unit,
    ''' case-insensitively: "kb," is kilobytes with grouping, "A" is automatic, and "-" or unknown
    ''' text means no unit conversion.
    ''' </summary>
    Private Function CompileFilesize(ByVal FormatString As String) As FilesizeOpOptions

        Dim AddCommas As Boolean

        If FormatString.IndexOf(",") > -1 Then
            AddCommas = True
            FormatString = FormatString.Replace(",", "")
        Else
            AddCommas = False
        End If

        Dim outputOrder As SizeOrder

        Select Case FormatString.ToUpper
            Case "-"
                outputOrder = SizeOrder.None
            Case "B"
                outputOrder = SizeOrder.Bytes
            Case "KB"
                outputOrder = SizeOrder.KiloBytes
            Case "MB"
                outputOrder = SizeOrder.MegaBytes
            Case "GB"
                outputOrder = SizeOrder.GigaBytes
            Case "TB"
                outputOrder = SizeOrder.TeraBytes
            Case "PB"
                outputOrder = SizeOrder.PetaBytes
            Case "EB"
                outputOrder = SizeOrder.ExaBytes
            Case "ZB"
                outputOrder = SizeOrder.ZettaBytes
            Case "YB"
                outputOrder = SizeOrder.YottaBytes
            Case "A"
                outputOrder = SizeOrder.AutoSize
            Case Else
                outputOrder = SizeOrder.None
        End Select

        Return New FilesizeOpOptions(outputOrder, AddCommas)

    End Function

    ''' <summary>
    ''' Names are matched case-insensitively, and unknown names, including an empty one, fall back
    ''' to CRC32. "SHA256" maps to SHA2_256.
    ''' </summary>
    Private Function CompileHashCode(ByRef FormatString As String) As HashOpOptions
        Dim ReturnType As HashTypes

        Select Case FormatString.ToLower
            Case "c", "crc", "crc32"
                ReturnType = HashTypes.CRC32
            Case "m", "md5"
                ReturnType = HashTypes.MD5
            Case "s", "sha", "sha1", "sha128"
                ReturnType = HashTypes.SHA1
            Case "sha2", "sha256"
                ReturnType = HashTypes.SHA2_256
            Case "sha384"
                ReturnType = HashTypes.SHA2_384
            Case "sha512"
                ReturnType = HashTypes.SHA2_512
            Case Else
                ReturnType = HashTypes.CRC32
        End Select

        Return New HashOpOptions(ReturnType)

    End Function

    ''' <summary>
    ''' The count is padded on the left to CounterPadLen with CounterPadChar: count 7, length 3 and
    ''' '0' give "007". Longer numbers are not cut, so 1000 stays "1000".
    ''' </summary>
    Private Function FormatCounter(ByRef Options As CounterOpOptions) As String
        Dim returnstr As String
        returnstr = Options.Count.ToString.PadLeft(Options.CounterPadLen, Options.CounterPadChar)
        ' The count moves by the step after being formatted, so the first line shows the start
        ' value; a negative step counts down.
        Options.Count += Options.CounterStep
        Return returnstr
    End Function

    ''' <summary>
    ''' Parameters are "start,step,padLength,padChar", each optional and trimmed. "5,2,3" gives 005,
    ''' 007, 009. Text that is not a number throws from the conversions, which StartList's general
    ''' handler reports.
    ''' </summary>
    Private Function CompileCounter(ByRef FormatString As String) As CounterOpOptions
        Dim array() As String = FormatString.Split(","c), counterStart As Long = 0L, counterStep As Integer = 1, counterPadLen As Short = 0, counterPadChar As Char = "0"c
        If array.Length > 0 AndAlso array(0).Trim.Length > 0 Then counterStart = CLng(array(0).Trim)
        If array.Length > 1 AndAlso array(1).Trim.Length > 0 Then counterStep = CInt(array(1).Trim)
        If array.Length > 2 AndAlso array(2).Trim.Length > 0 Then counterPadLen = CShort(array(2).Trim)
        ' A space as pad character must be quoted, as in "1,1,4,' '", because Trim would remove a
        ' bare space. CChar keeps the first character.
        If array.Length > 3 AndAlso array(3).Trim.Length > 0 Then counterPadChar = CChar(RemoveQuotes(array(3).Trim))
        Return New CounterOpOptions(counterStart, counterStep, counterPadLen, counterPadChar)
    End Function

    ''' <summary>
    ''' Strips one leading and one trailing quote of either kind, each side on its own: "'x'" and
    ''' "\"x" both give "x".
    ''' </summary>
    Function RemoveQuotes(ByVal inString As String) As String
        If inString.Chars(0) = """"c Or inString.Chars(0) = "'"c Then inString = inString.Remove(0, 1)
        If inString.Chars(inString.Length - 1) = """"c Or inString.Chars(inString.Length - 1) = "'"c Then inString = inString.Remove(inString.Length - 1, 1)
        Return inString
    End Function
#End Region

#Region " LineFormat Cursor Handling "
    ' We use selection start/length to remember where the carat/selection is when a button insert operation occurs. We need to keep track of this
    ' because the focus gets stolen to the buttons and we cannot find the carat position/selection after the focus changes otherwise.

    ' Reset the carat/selection pos to where it was whenever we focus back to the combo box
    Private Sub cmbFormat_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFormat.GotFocus
        ' Puts back the caret that KeyUp, MouseUp or InsertPattern saved, so typing resumes where
        ' an insert left off.
        cmbFormat.SelectionStart = LineFormatComboStartSel
        cmbFormat.SelectionLength = LineFormatComboLenSel
    End Sub

    ' Keep track of the carat/selection pos on keyboard press
    Private Sub cmbFormat_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbFormat.KeyUp
        ' On KeyUp the key's own edit or caret move has already happened, so the saved position
        ' includes it.
        LineFormatComboStartSel = cmbFormat.SelectionStart
        LineFormatComboLenSel = cmbFormat.SelectionLength
    End Sub

    ' Keep track of the carat/selection pos on mouse button click
    Private Sub cmbFormat_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbFormat.MouseUp
        LineFormatComboStartSel = cmbFormat.SelectionStart
        LineFormatComboLenSel = cmbFormat.SelectionLength
    End Sub
#End Region

#Region " Combo Box Handle "
    ' - - - - - - - - - - - - - -

    Private Sub SaveCombos()
        ' Alright, set us up the bomb.
        Dim WorkInt As Integer, Extras As Integer

        ' Each history keeps the last used value at index 0, moving it up if already present. The
        ' list, capped at 20, is rewritten under a Count key and numbered keys only when its order
        ' changed. The path history is skipped while dropped items are in use.
        If Not IsDropBoxFull Then
            ' Do the Path Combo

            ' Check if what we've searched for already exists in the box. If it's at the top, there's nothing to do.
            ' Otherwise move it to (or insert it at) the top and save the top 20 items.
            WorkInt = cmbPath.FindStringExact(cmbPath.Text)

            If WorkInt <> 0 Then ' The path isn't at the top.
                If WorkInt <= -1 Then ' The combo doesn't already contain a path string. Insert it at the top
                    cmbPath.Items.Insert(0, cmbPath.Text)
                Else ' The path is elsewhere in the combo. Move it to the top.
                    Dim WorkStr As Object = cmbPath.Items.Item(WorkInt)
                    cmbPath.Items.RemoveAt(WorkInt)
                    cmbPath.Items.Insert(0, WorkStr)
                    ' The moved entry is selected so the box keeps showing it.
                    cmbPath.SelectedIndex = 0
                End If

                ' Cut off at 20 - path0 through Path19
                If cmbPath.Items.Count > 20 Then Extras = 20 Else Extras = cmbPath.Items.Count
                ' Count is what LoadCombos uses to know how many keys to read. A combo with 23
                ' items saves Count=20 and Path0 to Path19.
                WriteKey("Paths", "Count", Extras)
                For WorkInt = 0 To Extras - 1
                    WriteKey("Paths", "Path" & WorkInt, cmbPath.Items.Item(WorkInt))
                Next WorkInt
            End If
        End If

        ' Do the Search Pattern Combo: Search0 to Search19, same deal.
        WorkInt = cmbSearchPattern.FindStringExact(cmbSearchPattern.Text)
        ' Same move-to-top and save steps as the path history, under SearchPatterns with keys
        ' Pattern0 and up.
        If WorkInt <> 0 Then ' The pattern isn't at the top.
            If WorkInt <= -1 Then ' The combo doesn't already contain the string. Insert it at the top
                cmbSearchPattern.Items.Insert(0, cmbSearchPattern.Text)
            Else ' The string is elsewhere in the combo. Move it to the top.
                Dim WorkStr As Object = cmbSearchPattern.Items.Item(WorkInt)
                cmbSearchPattern.Items.RemoveAt(WorkInt)
                cmbSearchPattern.Items.Insert(0, WorkStr)
                cmbSearchPattern.SelectedIndex = 0
            End If

            ' Cut off at 20 - Search pattern0 to Search pattern19
            If cmbSearchPattern.Items.Count > 20 Then Extras = 20 Else Extras = cmbSearchPattern.Items.Count
            WriteKey("SearchPatterns", "Count", Extras)
            For WorkInt = 0 To Extras - 1
                WriteKey("SearchPatterns", "Pattern" & WorkInt, cmbSearchPattern.Items.Item(WorkInt))
            Next WorkInt
        End If

        ' Do the Line Format Combo: Format0 to Format19, same deal.
        WorkInt = cmbFormat.FindStringExact(cmbFormat.Text)
        ' Same steps for the template history, under LineFormats with keys Format0 and up.
        If WorkInt <> 0 Then ' The format isn't at the top.
            If WorkInt <= -1 Then ' The combo doesn't already contain the string. Insert it at the top
                cmbFormat.Items.Insert(0, cmbFormat.Text)
            Else ' The string is elsewhere in the combo. Move it to the top.
                Dim WorkStr As Object = cmbFormat.Items.Item(WorkInt)
                cmbFormat.Items.RemoveAt(WorkInt)
                cmbFormat.Items.Insert(0, WorkStr)
                cmbFormat.SelectedIndex = 0
            End If

            ' Cut off at 20 - Line format0 to Line format19
            If cmbFormat.Items.Count > 20 Then Extras = 20 Else Extras = cmbFormat.Items.Count
            WriteKey("LineFormats", "Count", Extras)
            For WorkInt = 0 To Extras - 1
                WriteKey("LineFormats", "Format" & WorkInt, cmbFormat.Items.Item(WorkInt))
            Next WorkInt
        End If

        ' Do the Output Filename Combo: File0 to File19
        WorkInt = cmbOutputFile.FindStringExact(cmbOutputFile.Text)
        ' Same steps for output files, under OutputFiles with keys File0 and up.
        If WorkInt <> 0 Then ' The file isn't at the top.
            If WorkInt <= -1 Then ' The combo doesn't already contain the string. Insert it at the top
                cmbOutputFile.Items.Insert(0, cmbOutputFile.Text)
            Else ' The string is elsewhere in the combo. Move it to the top.
                Dim WorkStr As Object = cmbOutputFile.Items.Item(WorkInt)
                cmbOutputFile.Items.RemoveAt(WorkInt)
                cmbOutputFile.Items.Insert(0, WorkStr)
                cmbOutputFile.SelectedIndex = 0
            End If

            ' Cut off at 20 - Output file0 to Output file19
            If cmbOutputFile.Items.Count > 20 Then Extras = 20 Else Extras = cmbOutputFile.Items.Count
            WriteKey("OutputFiles", "Count", Extras)
            For WorkInt = 0 To Extras - 1
                WriteKey("OutputFiles", "File" & WorkInt, cmbOutputFile.Items.Item(WorkInt))
            Next WorkInt
        End If
    End Sub

    ''' <summary>
    ''' Reads each section's Count, then that many numbered keys, using the same key names
    ''' SaveCombos writes.
    ''' </summary>
    Private Sub LoadCombos()
        Dim workstr As String

        Dim MaxVals As Integer = ReadIntKey("Paths", "Count", 0, Nothing, Nothing)
        For n As Integer = 0 To MaxVals - 1
            workstr = ReadStringKey("Paths", "Path" & n, System.IO.Path.GetPathRoot(Application.StartupPath))
            ' Empty entries are not added to the combo.
            If (Not workstr Is Nothing) And (Not workstr = "") Then cmbPath.Items.Add(workstr)
        Next

        MaxVals = ReadIntKey("SearchPatterns", "Count", 0, Nothing, Nothing)
        For n As Integer = 0 To MaxVals - 1
            workstr = ReadStringKey("SearchPatterns", "Pattern" & n, "*")
            If (Not workstr Is Nothing) And (Not workstr = "") Then cmbSearchPattern.Items.Add(workstr)
        Next

        MaxVals = ReadIntKey("LineFormats", "Count", 0, Nothing, Nothing)
        For n As Integer = 0 To MaxVals - 1
            workstr = ReadStringKey("LineFormats", "Format" & n, "%d%p%f%n")
            If (Not workstr Is Nothing) And (Not workstr = "") Then cmbFormat.Items.Add(workstr)
        Next

        MaxVals = ReadIntKey("OutputFiles", "Count", 0, Nothing, Nothing)
        For n As Integer = 0 To MaxVals - 1
            workstr = ReadStringKey("OutputFiles", "File" & n, "output.txt")
            If (Not workstr Is Nothing) And (Not workstr = "") Then cmbOutputFile.Items.Add(workstr)
        Next
    End Sub
#End Region

#Region " UI Controls "
    ' - - - - - - - - - - - - - - - 

    Private Sub cmdPathBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPathBrowse.Click
        ' The folder browser starts at the typed path when that folder exists.
        If System.IO.Directory.Exists(cmbPath.Text) Then OpenDirDialog.SelectedPath = cmbPath.Text
        If OpenDirDialog.ShowDialog() = DialogResult.OK Then cmbPath.Text = OpenDirDialog.SelectedPath

    End Sub

    Private Sub cmdOutputFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutputFileBrowse.Click
        ' The save dialog starts in the last folder chosen, stored under General and
        ' LastOutputDirectory, or the program folder.
        SaveFileDialog.InitialDirectory = ReadStringKey("General", "LastOutputDirectory", Application.StartupPath)
        If SaveFileDialog.ShowDialog(Me) = DialogResult.OK Then
            Dim directory As String
            cmbOutputFile.Text = SaveFileDialog.FileName
            directory = IO.Path.GetDirectoryName(SaveFileDialog.FileName)
            ' A file name with no folder part stores nothing, keeping the previous folder.
            If directory.Length > 0 Then WriteKey("General", "LastOutputDirectory", directory)
        End If
    End Sub

    Private Sub cmdInsFormat_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdInsFormat.KeyUp
        ' A key press gives no mouse position, so the menu opens at the button's corner.
        If e.KeyCode = Keys.Space Then mnuInsFormat.Show(cmdInsFormat, New Point(0, 0))
    End Sub

    Private Sub frmFileLister_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Options are written when the form closes, so changes made during the session persist.
        SaveSettings()
    End Sub

    Private Sub chkOpenComplete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOpenComplete.CheckedChanged
        ' "Open when done" and "Execute when done" exclude each other. Unchecking the other box
        ' fires its handler, which finds its own box unchecked and does nothing more.
        If chkOpenComplete.Checked AndAlso chkExecComplete.Checked Then chkExecComplete.Checked = False
    End Sub

    Private Sub chkExecComplete_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExecComplete.CheckedChanged
        If chkExecComplete.Checked AndAlso chkOpenComplete.Checked Then chkOpenComplete.Checked = False
    End Sub

    Private Sub DropBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DropBox.DragDrop
        ' A new drop replaces earlier dropped items. The drop-box controls change only when at
        ' least one path arrived.
        Try
            e.Effect = DragDropEffects.Copy
            DroppedFiles = Nothing
            DroppedFiles = CType(e.Data.GetData(DataFormats.FileDrop, True), String())
            If IsDropBoxFull() Then
                DropBoxFull.Visible = True
                DropBox.Visible = False
                DropBox.Enabled = False
                cmbPath.Enabled = False
                cmdPathBrowse.Enabled = False
                ' Dropped files come back from GetDropBoxFiles unfiltered, so regex is forced on
                ' and locked as the filter, and ".*" keeps all of them until a narrower pattern is
                ' typed.
                chkRegex.Checked = True
                chkRegex.Enabled = False
                cmbSearchPattern.Text = ".*"
            End If
        Catch
            MsgBox("Drag/Drop Failed.", MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    Private Sub DropBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DropBox.DragEnter
        ' Copy is offered only when the source allows it and the data holds a file list.
        If (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy And e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub DropBoxFull_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropBoxFull.Click
        ' Clearing re-enables the path controls, but chkRegex stays checked and ".*" stays in the
        ' pattern box.
        If IsDropBoxFull Then ClearDropBox()
    End Sub

#End Region

#Region " Code Minutae "
    ' - - - - - - - - - - - - - - - 

    Public Function CompactPath(ByVal sPath As String, ByVal iPixels As Short) As String
        Dim hdc As IntPtr
        If sPath.Length = 0 Then Return sPath
        ' The API shortens the path in place to fit iPixels, replacing middle parts with an
        ' ellipsis.
        hdc = GetDC(lblCurDir.Handle)
        PathCompactPath(hdc, sPath, iPixels)
        ' The by-reference buffer can come back longer than the shortened path, so the text is cut
        ' at the first null.
        If sPath.IndexOf(ControlChars.NullChar) > -1 Then sPath = sPath.Substring(0, sPath.IndexOf(ControlChars.NullChar))
        ' Releases the device context obtained above on the same window handle.
        ReleaseDC(lblCurDir.Handle, hdc)
        Return sPath
    End Function

    Private Sub ClearDropBox()
        ' Leaving DroppedFiles as Nothing is what makes IsDropBoxFull return False.
        DroppedFiles = Nothing
        DropBox.Enabled = True
        DropBox.Visible = True
        DropBoxFull.Visible = False
        cmbPath.Enabled = True
        cmdPathBrowse.Enabled = True
        chkRegex.Enabled = True
    End Sub

    Private Function IsDropBoxFull() As Boolean
        ' Nothing and a zero-length array both count as empty.
        If Not DroppedFiles Is Nothing AndAlso DroppedFiles.Length > 0 Then Return True Else Return False
    End Function

    Private Function GetDropBoxFiles() As String()
        ' Returns only the dropped paths that exist as files, since folders are handled by
        ' ListFiles' subfolder loop. With no files it returns Nothing, which ListFiles treats as
        ' no files.
        Dim fileList As ArrayList = New ArrayList
        For LongDummy As Long = 0 To DroppedFiles.Length - 1
            If IO.File.Exists(DroppedFiles(LongDummy)) Then fileList.Add(DroppedFiles(LongDummy))
        Next LongDummy
        If fileList.Count > 0 Then
            Return CType(fileList.ToArray(GetType(String)), String())
        End If
    End Function

    Private Function GetFiles(ByRef Path As String, ByRef SearchPattern As String) As String()
        ' In drop-box mode the pattern is ignored, and "*" uses the overload without a pattern.
        If Path = "<<DropBox>>" Then
            Return GetDropBoxFiles()
        ElseIf SearchPattern = "*" Then
            Return IO.Directory.GetFiles(Path)
        Else
            Return IO.Directory.GetFiles(Path, SearchPattern)
        End If
    End Function

    ''' <summary>
    ''' Used by the template and attribute parsers to look one character ahead without an index
    ''' error. It returns a String so callers can compare with "{" or call ToUpper even on the empty
    ''' result.
    ''' </summary>
    Private Function SafeStringReadAhead(ByRef Input As String, ByVal Pos As Integer) As String
        ' Returns a single character at 'Pos' in a string. Returns empty string if out of bounds.

        If Input.Length - 1 < Pos Then Return "" Else Return Input.Chars(Pos)

    End Function

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        ' The help file must sit in the program folder; it is opened through the shell's
        ' association for ".chm".
        Dim HelpFileP As String = Application.StartupPath() & "\help.chm"
        If File.Exists(HelpFileP) Then
            Dim CompiledHelp1 As Process = New Process
            CompiledHelp1.StartInfo.FileName = HelpFileP
            CompiledHelp1.StartInfo.UseShellExecute = True
            Try
                CompiledHelp1.Start()
            Catch
                MsgBox("An error occured when attempting to run the help file.", MsgBoxStyle.Exclamation, "Help Error")
            End Try
        Else
            MsgBox("Help file (""help.chm"") could not be found.", MsgBoxStyle.Exclamation, "Help Error")
        End If
    End Sub

    Private Sub mnuReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReset.Click
        ' Puts the form back to its starting choices. The template is left empty, so a run is
        ' refused until one is given or the default button is used.
        ClearDropBox()
        cmbPath.Text = ""
        cmbSearchPattern.Text = "*"
        chkRegex.Checked = False
        cmbFormat.Text = ""
        chkRecursive.Checked = True
        chkSort.Checked = False
        cmbFileDirList.SelectedIndex = 1
        optOutputFile.Checked = True
        cmbOutputFile.Text = ""
        chkBufferOutput.Checked = False
        chkAppendOutput.Checked = False
        chkOpenComplete.Checked = False
        chkExecComplete.Checked = False
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim AboutDiag As frmAbout = New frmAbout
        AboutDiag.ShowDialog(Me)
    End Sub

    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions.Click
        Dim OptionsDiag As frmOptionsDiag = New frmOptionsDiag
        OptionsDiag.ShowDialog(Me)
    End Sub

    Private Sub frmFileLister_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Return Then
            ' Handled, so that on Mono a ComboBox does not pass the same Return on a second time.
            e.Handled = True
            ' Return behaves like the Run menu item, so while a run is active it stops it.
            RunList()
        End If
    End Sub

    ''' <summary>
    ''' Opens the file with FileShare.Read so files that others only read can still be hashed. Open
    ''' failures return "Read Error" or "Access Denied" as the field text instead of a hash.
    ''' </summary>
    Private Function CalcFileHash(ByRef filepath As String, ByVal HashType As HashTypes) As String
        ' Returns an error text if the file could not be read
        Dim HashMain As System.Security.Cryptography.HashAlgorithm
        Dim Hash() As Byte
        Try
            ' The stream is kept in RunVars so CleanupList can close it if the run stops in the
            ' middle of a hash.
            RunVars.HashFileReader = New FileStream(filepath, FileMode.Open, FileAccess.Read, FileShare.Read)
        Catch ex As IOException
            Return "Read Error"
        Catch ex As UnauthorizedAccessException
            Return "Access Denied"
        End Try
        ' The algorithm comes from HashOpOptions. CRC32 is this program's own HashAlgorithm type,
        ' and the others come from the framework.
        Select Case HashType
            Case HashTypes.CRC32
                HashMain = New CRC32
            Case HashTypes.MD5
                HashMain = New MD5CryptoServiceProvider
            Case HashTypes.SHA1
                HashMain = New SHA1CryptoServiceProvider
            Case HashTypes.SHA2_256
                HashMain = New SHA256Managed
            Case HashTypes.SHA2_384
                HashMain = New SHA384Managed
            Case HashTypes.SHA2_512
                HashMain = New SHA512Managed
        End Select
        ' While a large file is being hashed, the status line names it, shortened to 420 pixels.
        MainInstance.lblCurDir.Invoke(New SetCurDirTextDelegate(AddressOf SetCurDirText), "Hashing: " & CompactPath(filepath, 420))
        Hash = HashMain.ComputeHash(RunVars.HashFileReader)
        ' Closed and cleared right after ComputeHash has read the stream to its end, so
        ' CleanupList finds nothing left to close.
        RunVars.HashFileReader.Close()
        RunVars.HashFileReader = Nothing
        Return ByteArrayToString(Hash)
    End Function

    Private Function ByteArrayToString(ByVal arrInput() As Byte) As String
        ' Two hex digits per byte, then lowercased: bytes AB and 01 give "ab01".
        Dim output As New StringBuilder(arrInput.Length * 2)
        For i As Integer = 0 To arrInput.Length - 1
            output.Append(arrInput(i).ToString("X2"))
        Next
        Return output.ToString.ToLower
    End Function

    Private Sub chkRegex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRegex.CheckedChanged
        ' Reverse matching and full-path matching apply only to regex, so unchecking regex also
        ' clears them and ListSettings does not carry them into a wildcard run.
        chkReverseMatching.Enabled = chkRegex.Checked
        chkFullPath.Enabled = chkRegex.Checked
        If Not chkRegex.Checked Then
            chkReverseMatching.Checked = False
            chkFullPath.Checked = False
        End If
    End Sub


#Region " Listing Threads "
    ''' <summary>
    ''' Container class for the ListFiles thread.
    ''' </summary>
    Private Class ListFilesThreadClass
        ''' <summary>
        ''' The delegate of the function to be thread-run
        ''' </summary>
        Public StartDelegate As ListFilesThreadDelegate

        ''' <summary>
        ''' Calls the delegate (basically, translate the call into the delegate). This is because a thread calls a delegate, not a method.
        ''' </summary>
        Public Sub ListFilesThread()
            ' Runs StartList on the new thread through the delegate set in RunListThread.
            StartDelegate.Invoke()
        End Sub
    End Class

    ''' <summary>
    ''' The delegate which defines what function can be called by the thread
    ''' </summary>
    Public Delegate Sub ListFilesThreadDelegate()

#End Region

#Region " Cross-Thread "
    ''' <summary>
    ''' Changes the text of lblCurDir
    ''' Called from listing thread to display messages about the current file/folder being processed
    ''' </summary>
    ''' <param name="Text">The text to be set</param>
    Private Delegate Sub SetCurDirTextDelegate(ByVal Text As String)

    ''' <summary>
    ''' Undoes any run-configured options after done (includes closing files)
    ''' </summary>
    Private Delegate Sub CleanupListDelegate(ByVal Success As Boolean)

#End Region

#End Region

#End Region

End Class
