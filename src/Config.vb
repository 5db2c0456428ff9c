''' <summary>
''' Settings live in an INI file named after the executable with an .ini extension. Every method
''' that writes first clears a read-only flag on that file.
''' </summary>
Module Config
    'Gets an item from the ini file
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    'Sets an item to the ini file
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    'Returns, as an integer, a configuration setting from an initialization file.
    Private Declare Ansi Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    'BOOL GetPrivateProfileSectionNames(LPTSTR lpszReturnBuffer, DWORD nSize, LPCTSTR lpFileName);
    Private Declare Ansi Function GetPrivateProfileSectionNames Lib "kernel32.dll" Alias "GetPrivateProfileSectionNamesA" (ByVal lpszReturnBuffer As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    'Reads all keys from a specific section of an INI file.
    Private Declare Ansi Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    'Writes all keys to a specific section of an INI file.
    Private Declare Ansi Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    'Filename of our configuration file
    Public ConfigFile As String = IO.Path.ChangeExtension(Application.ExecutablePath, ".ini")

    'Creates an empty configuration file
    <DebuggerStepThrough()> _
    Public Function Clear() As Boolean
        'Do not allow delete with attributes
        NoReadOnly()
        'Attempt to create the file
        Try
            ' CreateText cuts an existing file to zero length, so this empties the settings rather
            ' than adding to them.
            Dim stmConfig As IO.StreamWriter = IO.File.CreateText(ConfigFile)
            'Close and indicate that it was created
            stmConfig.Close()
            Return True
        Catch ex As Exception
            'Indicate the file was not able to be created
            Return False
        End Try
    End Function

    'Backup the configuration file in the current folder
    <DebuggerStepThrough()> _
    Public Function Backup() As Boolean
        'Call the backup with default setting (current folder)
        Return Backup(ConfigFile & ".bak")
    End Function

    'Backup the configuration file to the file defined by BackupFile
    <DebuggerStepThrough()> _
    Public Function Backup(ByVal BackupFile As String) As Boolean
        'If no rooted path, pass it the current folder
        If Not IO.Path.IsPathRooted(BackupFile) Then BackupFile = Application.StartupPath + "\" + BackupFile
        'Copy the file with overwrite
        Try
            ' An existing backup is overwritten. A missing config file makes the copy throw, so
            ' this returns False.
            IO.File.Copy(ConfigFile, BackupFile, True)
            'Successful
            Return True
        Catch ex As Exception
            'Did not work
            Return False
        End Try
    End Function

    'Restore the configuration file in the current folder
    <DebuggerStepThrough()> _
    Public Function RestoreBackup() As Boolean
        'Call the restore with default setting (current folder)
        Return RestoreBackup(ConfigFile & ".bak")
    End Function

    'Restore a backup of the configuration file (default option with no parameters is the current folder)
    <DebuggerStepThrough()> _
    Public Function RestoreBackup(ByVal BackupFile As String) As Boolean
        'If no rooted path, pass it the current folder
        If Not IO.Path.IsPathRooted(BackupFile) Then BackupFile = Application.StartupPath + "\" + BackupFile
        'Copy the file with overwrite
        Try
            'Do not allow copy over ReadOnly files
            NoReadOnly()
            ' The read-only flag is cleared just before this, because copying over a read-only
            ' target would throw.
            IO.File.Copy(BackupFile, ConfigFile, True)
            'Successful
            Return True
        Catch ex As Exception
            'Did not work
            Return False
        End Try
    End Function

    'Reads all sections from a specific INI file
    <DebuggerStepThrough()> _
    Public Function ReadSectionNames() As String()
        Dim buffer As String
        Dim size As Integer = 1024
        Dim ReturnLength As Integer
        'Keep increasing our buffer until the size prints one short of it
        Do
            If buffer Is Nothing Then
                buffer = New String(" "c, size)
            Else
                ' Each pass doubles the buffer, so it grows from 1024 to 2048 to 4096 characters.
                buffer &= New String(" "c, Len(buffer))
            End If
            ' A result exactly two less than the buffer size means the list was cut off, so the
            ' loop asks again with a larger buffer.
            ReturnLength = GetPrivateProfileSectionNames(buffer, Len(buffer), ConfigFile)
        Loop Until ReturnLength <> buffer.Length - 2
        'Resize to the return length
        buffer = buffer.Substring(0, ReturnLength)
        'Trim the last NULL, Split on NULL and return the array
        Return buffer.TrimEnd(Chr(0)).Split(Chr(0))
    End Function

    'Reads a section from a specific INI file
    <DebuggerStepThrough()> _
    Public Function ReadSection(ByVal Section As String, ByVal ReturnRawString As Boolean) As String
        'Return the raw string if specified
        If Not ReturnRawString Then ReadSection(Section)
        'Declare our variables and prepare our buffer
        Dim BufferSize As Integer = 32767
        ' The section is read in one call of at most 32767 characters. Nothing here grows the
        ' buffer.
        Dim result As String = Space(BufferSize)
        Dim numCharacters As Int32 = GetPrivateProfileSection(Section, result, BufferSize, ConfigFile)
        ' The count leaves out the final terminator, so the kept text still has a NUL after each
        ' key=value entry.
        result = result.Substring(0, numCharacters)
        'Return the result
        Return result
    End Function

    'Reads a section from a specific INI file
    <DebuggerStepThrough()> _
    Public Function ReadSection(ByVal Section As String) As KeyPair()
        Dim RawSection As String = ReadSection(Section, True)
        'Trim trailing NULL
        Dim trimmedresult As String
        ' Dropping the trailing NUL stops Split from adding an empty last entry. An empty or
        ' missing section still gives one KeyPair, with an empty key and a Nothing value.
        trimmedresult = RawSection.TrimEnd(Chr(0))
        'Split on Null and initialize KeyPair array
        Dim temparray() As String = trimmedresult.Split(Chr(0))
        Dim KeyArray(temparray.Length - 1) As KeyPair
        'For each line, parse into key/value pair
        Dim delim() As Char = "="
        Dim i As Integer
        Dim LookupNameValue() As String
        For i = 0 To temparray.Length - 1
            ' A limit of 2 keeps an "=" inside the value, so "a=b=c" gives key "a" and value
            ' "b=c".
            LookupNameValue = temparray(i).Split(delim, 2)
            KeyArray(i) = New KeyPair(Nothing, Nothing)
            KeyArray(i).Key = LookupNameValue(0)
            ' A line with no "=" keeps Value as Nothing.
            If LookupNameValue.Length > 1 Then
                KeyArray(i).Value = LookupNameValue(1)
            End If
        Next
        'Return our key/value pairs
        Return KeyArray
    End Function

    'Sets/writes a SectionN to a specific INI file
    <DebuggerStepThrough()> _
    Public Function WriteSection(ByVal Section As String, ByRef Value As String) As Boolean
        'Do not allow write changes to ReadOnly files
        NoReadOnly()
        'Write the section
        If 0 = WritePrivateProfileSection(Section, Value, ConfigFile) Then
            'Unsucessful, return false
            Return False
        End If
        'Successful
        Return True
    End Function

    'Sets/writes a SectionN to a specific INI file from Name/Value pair
    <DebuggerStepThrough()> _
    Public Function WriteSection(ByVal Section As String, ByRef KeyArray() As KeyPair) As Boolean
        Dim NewSection As String = ""
        Dim Counter As Integer
        'For each item passed, construct the section string
        For Counter = 0 To KeyArray.Length - 1
            ' Each entry ends in a NUL, and "True"/"False" values are stored as 1/0. For example,
            ' {("A","True"),("B","x")} becomes "A=1" NUL "B=x" NUL. Writing it replaces every key
            ' already in the section.
            NewSection = NewSection & KeyArray(Counter).Key & "=" & IntStringFromBool(KeyArray(Counter).Value) & Chr(0)
        Next
        'Write the section string
        Return WriteSection(Section, NewSection)
    End Function

    'Clear all the keys from SectionN of a specific INI file
    <DebuggerStepThrough()> _
    Public Function ClearSection(ByVal Section As String) As Boolean
        'Do not allow write changes to ReadOnly files
        NoReadOnly()
        'Clear the section
        Dim ClearValue As String = ""
        ' Writing an empty string replaces all keys in the section with none.
        If 0 = WritePrivateProfileSection(Section, ClearValue, ConfigFile) Then
            'Unsucessful, return false
            Return False
        End If
        'Successful
        Return True
    End Function

    'Delete SectionN of a specific INI file
    Public Function DeleteSection(ByVal Section As String) As Boolean
        Dim aryString(0) As String
        aryString(0) = Section
        ' A single name is wrapped in a one-item array so both overloads share the same rewrite.
        Return DeleteSection(aryString)
    End Function

    'Delete SectionN of a specific INI file
    Public Function DeleteSection(ByVal Sections() As String) As Boolean
        'Do not allow write changes to ReadOnly files
        NoReadOnly()
        Dim sr As IO.StreamReader
        Dim sw As IO.StreamWriter
        'Load the file
        Dim buffer As String
        Dim FileBuffer As String
        Dim skip As Boolean
        Dim IgnoringCounter As Integer
        Dim Encoding As System.Text.Encoding
        Try
            sr = New IO.StreamReader(ConfigFile, True)
            Encoding = sr.CurrentEncoding
            'Normal, defaults on false
            FileBuffer = ""
            skip = False
            'Reset all to false
            Dim Ignoring(Sections.Length - 1) As Boolean
            For IgnoringCounter = 0 To Ignoring.Length - 1
                Ignoring(IgnoringCounter) = False
            Next
            'Set once every requested section has been removed
            Dim alldone As Boolean = False
            Dim Counter2 As Integer
            Dim SectionsCounter As Integer
            Dim IgnoreCounter As Integer
            'Read the entire ini file
            Do
                'Read each line of the ini file
                buffer = sr.ReadLine
                If Not buffer Is Nothing Then
                    'If not done ignoring everything
                    If Not alldone Then
                        'If we were skipping, set false after this header
                        If skip AndAlso Trim(buffer).StartsWith("[") And Trim(buffer).EndsWith("]") Then
                            skip = False
                            Ignoring(IgnoreCounter) = True
                        End If
                        ' Once every flag is set, the remaining lines are copied with no more
                        ' header checks.
                        alldone = True
                        For Counter2 = 0 To Ignoring.Length - 1
                            If Not Ignoring(Counter2) Then
                                alldone = False
                                Exit For
                            End If
                        Next
                        'If not skipping, start checking if we are finding any of the sections we are ignore
                        If Not skip Then
                            For SectionsCounter = 0 To Sections.Length - 1
                                ' Matching ignores case and surrounding spaces. A section already
                                ' marked as removed is not matched again.
                                If Not Ignoring(SectionsCounter) AndAlso _
                                    Trim(buffer).ToLower = "[" & Sections(SectionsCounter).ToLower & "]" Then
                                    'Set skip to true
                                    skip = True
                                    ' This remembers which section is being skipped, so the right
                                    ' flag is set when the next header appears.
                                    IgnoreCounter = SectionsCounter
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    'Add the line if we have not decided to start skipping
                    If Not skip Then _
                           FileBuffer &= buffer & vbCrLf
                End If
            Loop Until buffer Is Nothing
            'Close the reader
            sr.Close()
            'Write the modified copy of the ini file
            sw = New IO.StreamWriter(ConfigFile, False, Encoding)
            ' Every kept line is written back ending in CRLF, including the last one.
            sw.Write(FileBuffer)
            sw.Close()
            'Return true after saving
            Return True
        Catch
            'Unsucessful, return false
            Return False
        End Try
    End Function

    'Reads a character key from an INI file
    <DebuggerStepThrough()> _
    Public Function ReadStringKey(ByVal Section As String, ByVal Key As String, Optional ByVal DefaultValue As String = "") As String
        Dim buffer As String
        Dim size As Integer = 255
        Dim ReturnLength As Integer
        'Keep increasing our buffer until the size prints one short of it
        Do
            If buffer Is Nothing Then
                buffer = New String(" "c, size)
            Else
                buffer &= New String(" "c, Len(buffer))
            End If
            ReturnLength = GetPrivateProfileString(Section, Key, DefaultValue, buffer, Len(buffer), ConfigFile)
        Loop Until ReturnLength <> buffer.Length - 1
        'Resize to the return length
        buffer = buffer.Substring(0, ReturnLength)
        'If nothing returned, use the default value
        If buffer.Length = 0 Then buffer = DefaultValue
        'Return the key value
        Return buffer
    End Function

    'Reads a floating point key from an INI file
    <DebuggerStepThrough()> _
    Public Function ReadFloatKey(ByVal Section As String, ByVal Key As String, Optional ByVal DefaultValue As Object = 0.0, Optional ByVal Min As Object = Nothing, Optional ByVal Max As Object = Nothing) As Object
        'Read the value as a string, we want to handle the error differently
        Dim temp As Object = ReadStringKey(Section, Key, CStr(DefaultValue))
        ' Text that is no number cannot be compared with the bounds, so it gives the default.
        If Not IsNumeric(temp) Then temp = DefaultValue
        'Constrain if applicable
        If Not Min Is Nothing And temp < Min Then temp = DefaultValue
        ' As with Min, a value above Max is replaced by DefaultValue rather than set to Max.
        If Not Max Is Nothing And temp > Max Then temp = DefaultValue
        'Send it back as the type of the input default value
        Return temp
    End Function

    'Reads an integer key from an INI file
    <DebuggerStepThrough()> _
    Public Function ReadIntKey(ByVal Section As String, ByVal Key As String, Optional ByVal DefaultValue As Object = 0, Optional ByVal Min As Object = Nothing, Optional ByVal Max As Object = Nothing) As Object
        'Read the integer value
        Dim temp As Object = GetPrivateProfileInt(Section, Key, DefaultValue, ConfigFile)
        'Constrain if applicable
        If temp < Min And Not Min Is Nothing Then temp = DefaultValue
        ' A value outside Min..Max falls back to DefaultValue instead of being clamped. With Min
        ' 1, Max 10 and a default of 5, a stored 15 gives 5.
        If temp > Max And Not Max Is Nothing Then temp = DefaultValue
        'Send it back as the type of the input default value
        Return temp
    End Function

    'Writes a key to an INI file
    <DebuggerStepThrough()> _
    Public Function WriteKey(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
        'Do not allow write changes to ReadOnly files
        NoReadOnly()
        'Write the file
        Dim result As Integer
        ' Boolean text is stored as 1/0 so that GetPrivateProfileInt can read it back as a number.
        result = WritePrivateProfileString(Section, Key, IntStringFromBool(Value), ConfigFile)
        ' The API returns zero on failure.
        If result = 0 Then
            'Unsucessful, return false
            Return False
        Else
            'Successful
            Return True
        End If
    End Function

    'Clear a specific key from an INI file
    <DebuggerStepThrough()> _
    Public Function ClearKey(ByVal Section As String, ByVal Key As String) As Boolean
        'Do not allow write changes to ReadOnly files
        NoReadOnly()
        'Clear the selected item
        Dim result As Integer
        ' Passing a null string as the value removes the key from the section.
        Try
            result = WritePrivateProfileString(Section, Key, vbNullString, ConfigFile)
        Catch ex As NullReferenceException
            ' Mono removes the key, then fails to copy the null string back after the call.
            result = 1
        End Try
        If result = 0 Then
            'Unsucessful, return false
            Return False
        Else
            'Successful
            Return True
        End If
    End Function

    ''' <summary>
    ''' The file is left untouched when it does not exist. Any error while changing attributes is
    ''' swallowed, so the write that follows reports its own outcome.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub NoReadOnly()
        'If the file exists with an ReadOnly attribute
        If IO.File.Exists(ConfigFile) Then
            'Try to remove the ReadOnly attribute
            Try
                ' Only the read-only bit is removed, and all other attributes are kept.
                If (IO.File.GetAttributes(ConfigFile) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                    IO.File.SetAttributes(ConfigFile, IO.File.GetAttributes(ConfigFile) And Not IO.FileAttributes.ReadOnly)
                End If
            Catch
            End Try
        End If
    End Sub

    'Converts boolean strings to integers
    <DebuggerStepThrough()> _
    Private Function IntStringFromBool(ByVal BoolVal As String) As String
        ' The match is case-sensitive, so "true" is passed through unchanged.
        If BoolVal = "True" Then Return "1"
        If BoolVal = "False" Then Return "0"
        Return BoolVal
    End Function

    ''' <summary>
    ''' Value is Nothing when a section line has no "=".
    ''' </summary>
    Public Class KeyPair
        Public Key As String
        Public Value As String
        Public Sub New(ByVal KeyString As String, ByVal ValueString As String)
            Key = KeyString
            Value = ValueString
        End Sub
    End Class
End Module
