''' <summary>
''' The standard CRC-32 (polynomial EDB88320, reflected, as zlib computes it) as a HashAlgorithm,
''' so CalcFileHash can use it like the others. The hash is the four bytes of the CRC, most
''' significant first: "123456789" gives cb f4 39 26.
''' </summary>
Public Class CRC32
    Inherits System.Security.Cryptography.HashAlgorithm

    Private Shared ReadOnly Table() As UInteger = MakeTable()
    Private Crc As UInteger

    Public Sub New()
        HashSizeValue = 32
        Initialize()
    End Sub

    Private Shared Function MakeTable() As UInteger()
        Dim result(255) As UInteger
        For n As UInteger = 0 To 255
            Dim c As UInteger = n
            For k As Integer = 0 To 7
                If (c And 1UI) <> 0 Then c = &HEDB88320UI Xor (c >> 1) Else c >>= 1
            Next
            result(CInt(n)) = c
        Next
        Return result
    End Function

    Public Overrides Sub Initialize()
        Crc = &HFFFFFFFFUI
    End Sub

    Protected Overrides Sub HashCore(ByVal array() As Byte, ByVal ibStart As Integer, ByVal cbSize As Integer)
        For i As Integer = ibStart To ibStart + cbSize - 1
            Crc = Table(CInt((Crc Xor array(i)) And &HFFUI)) Xor (Crc >> 8)
        Next
    End Sub

    Protected Overrides Function HashFinal() As Byte()
        Dim value As UInteger = Crc Xor &HFFFFFFFFUI
        Return New Byte() {CByte(value >> 24), CByte((value >> 16) And &HFFUI), CByte((value >> 8) And &HFFUI), CByte(value And &HFFUI)}
    End Function
End Class
