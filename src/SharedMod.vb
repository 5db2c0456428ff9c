Option Explicit On
Option Strict On

Imports System.IO
Imports System.Text.RegularExpressions

Module SharedMod

''' <summary>
''' These are structures, so copying one into a local copies its fields rather than sharing them.
''' </summary>
Public ProgramOptions As ProgramOptionsType
Public RunVars As RunVariablesType

'Renders a filesize in bytes along with an appropriate unit
Public Function ResizeBytes(ByVal Size As Double, _
    Optional ByVal Order As SizeOrder = SizeOrder.AutoSize, _
    Optional ByVal CommaSep As Boolean = True _
) As String
    'Break Size down to the set number of bytes
    Dim Count As Short = 0
    ' The suffix index equals the number of 1024 divisions, and SizeOrder.Bytes through YottaBytes
    ' are 0 to 8, so an explicit order divides exactly that many times. For example, 1234567890
    ' with MegaBytes divides twice to about 1177.4 and gets "MB".
    Dim Sizes As String() = New String() {"B", "KB", "MB", "GB", "TB", "PB", "EB", "ZB", "YB"}
    ' None skips all division and leaves Count at 0, so the result is the plain integer with no
    ' suffix, e.g. "1,234,567,890".
    If Order = FileLister.SizeOrder.None Then GoTo Dump

        Do Until Count >= Sizes.Length
            'Check for auto order, if true, break if less than a k
            If Order = SizeOrder.AutoSize Then
                ' This stops at 1024 or below, so exactly 1024 stays "1,024B" while 2048 becomes
                ' "2KB". 1234567890 divides three times to about 1.15 and shows as "1.1GB".
                If (Size / 1024) <= 1 Then Exit Do
            Else
                'Break down to the specified order
                If Count >= Order Then Exit Do
            End If

            'Do the shift
            Size /= 1024
            Count += 1S
        Loop

Dump:
    Dim str As String
    'Assemble and return the size w/suffix
    If Count = 0 Then   'Don't add a decimal and fraction for Bytes
        ' CType of a Boolean to TriState works because VB's True is -1, the value of
        ' TriState.True, and False maps to TriState.False.
        str = FormatNumber(Size, 0, TriState.True, TriState.UseDefault, CType(CommaSep, TriState))
    Else
        str = FormatNumber(Size, 1, TriState.True, TriState.UseDefault, CType(CommaSep, TriState))
        ' Whole values drop the fraction, so 2.0 shows as "2". The check looks for a period, so it
        ' only matches when the current culture uses "." as its decimal separator.
        If str.EndsWith(".0") Then
            'Remove the decimal point and decimal 0 from the string
            str = str.Remove(str.Length - 2, 2)
        End If
    End If

    If Order <> FileLister.SizeOrder.None Then
        str &= Sizes(Count)
    End If

    Return str
End Function
#Region " Program Options "


    Public Enum ListOutputEnum As Integer
        Clipboard = 0
        File
    End Enum

    Public Enum FileOrDirListEnum As Integer
        FilesAndDirs
        FilesOnly
        DirsOnly
    End Enum

    ''' <summary>
    ''' Bytes through YottaBytes must stay 0 to 8 to index the Sizes array in ResizeBytes. None at
    ''' -1 lets the size dialog map its list with SelectedIndex - 1, so reordering breaks both.
    ''' </summary>
    Public Enum SizeOrder As Integer
        None = -1
        Bytes
        KiloBytes
        MegaBytes
        GigaBytes
        TeraBytes
        PetaBytes
        ExaBytes
        ZettaBytes
        YottaBytes
        AutoSize
    End Enum

    Public Enum HashTypes As Integer
        CRC32
        MD5
        SHA1
        SHA2_256
        SHA2_384
        SHA2_512
    End Enum

    Public Structure ListSettingsType
        Dim Path As String
        Dim SearchPattern As String
        Dim Regex As Boolean
        Dim RegexReverseMatching As Boolean
        Dim RegexFullPath As Boolean
        Dim LineFormat As String
        Dim TraverseSubDirs As Boolean
        Dim Sort As Boolean
        Dim FileDirList As FileOrDirListEnum
        Dim ListOutputFormat As ListOutputEnum
        Dim OutputFile As String    'File to output to
        Dim ExecComplete As Boolean
        Dim OpenComplete As Boolean
        Dim AppendOutput As Boolean 'Append output to the end of the OutputFile file
        Dim BufferOutput As Boolean 'Only write to Outputfile when the list form is unloaded
    End Structure

    Public Enum OFOpcodeEnum As Integer
        Text    'Filler text
        Filename    'Filename
        FilenameNameOnly    'Just the file name without the extension (if any)
        FilenameExtensionOnly   'Just the file extension (no name)
        FileSize    'Filesize (can pick from bytes to yottabytes)
        FileModDate 'Last modified date
        FileCreateDate  'Date file was created
        FileAccessDate  'Last file access date
        FileAttribAbbrev    'File attributes, abbreviated
        FileAttribFull  'File attributes
        FileHash    'Crypto hash of the file's data
        Counter 'A counter, for sequentially numbered files
        CaptureGroup    'SearchPattern RegEx captures
        Path    'File's path
        RelativePath    'File's path starting with the base path
        DriveLetter 'File's drive letter, if any
    End Enum

    Public Structure ProgramOptionsType
        Dim TextEditor As String
        Dim SearchPatternDelim As Char
        Dim DefaultFilesizeFormat As String
        Dim DefaultDateTimeFormat As String
        Dim DefaultAttribFormat As String
        Dim DefaultHash As String   'Default data hash algorithm to use
    End Structure

    Public Structure RunVariablesType
        Dim OutputFormat As ArrayList
        Dim HashFileReader As FileStream    'Necessary to read data for the Filehash OFOpcode
        Dim RegexPattern As Regex
        Dim ClipboardText As TextBox    'Dirty way to get this done, but...
        'File-based output variables
        Dim OutputFileStream As StreamWriter
        Dim OutputFilePath As String
        Dim ListPath As String  'Base path for a listing
    End Structure

#End Region
#Region " Output Construction Classes "

    Public Class OFOpcode
        Public Opcode As OFOpcodeEnum
        Public Options As Object
        ''' <summary>
        ''' Options is left as Object, and the one-argument overload sets it to Nothing, so readers
        ''' must allow for that.
        ''' </summary>
        Sub New(ByRef Code As OFOpcodeEnum, ByRef Opts As Object)
            Opcode = Code
            Options = Opts
        End Sub
        Sub New(ByRef Code As OFOpcodeEnum)
            Opcode = Code
            Options = Nothing
        End Sub
    End Class

    Public Class TextOpOptions
        Public TextString As String = ""
        Sub New(ByRef Text As String)
            TextString = Text
        End Sub
    End Class

    Public Class DateOpOptions
        Public DateFormatString As String = "G"
        Sub New(ByRef DateFormat As String)
            DateFormatString = DateFormat
        End Sub
    End Class

    Public Class FilesizeOpOptions
        Public Order As SizeOrder = SizeOrder.AutoSize
        Public Grouping As Boolean = True
        Sub New(ByRef OrderArg As SizeOrder, ByRef GroupingArg As Boolean)
            Order = OrderArg
            Grouping = GroupingArg
        End Sub
    End Class

    Public Class AttribOpOptions
        Public AttribFormatString As String = "X"
        Sub New(ByRef AttribFormat As String)
            AttribFormatString = AttribFormat
        End Sub
    End Class

    Public Class HashOpOptions
        Public HashAlgorithm As HashTypes
        Sub New(ByRef HashFormat As HashTypes)
            HashAlgorithm = HashFormat
        End Sub
    End Class

    Public Class GroupOpOptions
        Public GroupNum As Integer = 0
        Sub New(ByRef Group As Integer)
            GroupNum = Group
        End Sub
    End Class

    Public Class CounterOpOptions
        Public CounterStart As Long = 0
        Public CounterStep As Integer = 1
        Public CounterPadLen As Short = 0
        Public CounterPadChar As Char = "0"c
        ''' <summary>
        ''' This initializer runs while CounterStart is still 0, so the constructor sets Count again
        ''' after assigning CounterStart.
        ''' </summary>
        Public Count As Long = CounterStart
        Sub New(Optional ByRef Start As Long = 0, Optional ByRef StepInt As Integer = 1, Optional ByRef PadLen As Short = 0, Optional ByRef PadChar As Char = "0"c)
            CounterStart = Start
            CounterStep = StepInt
            CounterPadLen = PadLen
            CounterPadChar = PadChar

            Count = CounterStart
        End Sub
    End Class

#End Region

End Module

Public Class MyError : Inherits Exception
        Public ErrNumber As Integer = 0
        Private ErrMessage As String = ""
        Sub New(ByRef msg As String, Optional ByVal Err As Integer = 0)
            ErrNumber = Err
            ErrMessage = msg
        End Sub
        ''' <summary>
        ''' The message is kept here rather than passed to the base Exception, so this override is
        ''' what supplies it.
        ''' </summary>
        Public Overrides ReadOnly Property Message() As String
            Get
                Return ErrMessage
            End Get
        End Property
    End Class
