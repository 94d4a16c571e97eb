' Computes a table-driven, bit-reflected CRC-32 as a .NET HashAlgorithm, so it can be driven
' through ComputeHash or TransformBlock. Each constructor stores the polynomial and calls
' Initialize, which resets the register to all ones and builds the 256-entry table. HashCore then
' folds each byte through the table, and HashFinal returns the inverted register as four bytes in
' the machine's BitConverter byte order.
Option Explicit On 

Namespace AlviLor
Public Class Crc32Hash
    Inherits System.Security.Cryptography.HashAlgorithm

#Region " Checksum "
    Const DefaultPolynomial As Integer = &HEDB88320
    Private CrcTable() As Integer
    Private CheckSum As Integer = &HFFFFFFFF
    Private CrcPolynomial As Integer

    Sub New()
        HashSizeValue = 32
        CrcPolynomial = DefaultPolynomial
        Initialize()
    End Sub

    Sub New(ByVal Polynomial As Integer)
        HashSizeValue = 32
        CrcPolynomial = Polynomial
        Initialize()
    End Sub

    Protected Overrides Sub HashCore(ByVal array() As Byte, ByVal ibStart As Integer, ByVal cbSize As Integer)
        Dim index As Integer
        For i As Integer = ibStart To ibStart + cbSize - 1
            ' And binds tighter than Xor, so this is the register's low byte Xor the input byte,
            ' always 0 to 255.
            index = CheckSum And &HFF Xor array(i)
            ' This is a logical shift right by 8. For CheckSum -1: -1 And &HFFFFFF00 is -256, \
            ' 256 gives -1, and the mask leaves &HFFFFFF, clearing the sign bits that integer
            ' division keeps.
            CheckSum = (CheckSum And &HFFFFFF00) \ &H100 And &HFFFFFF
            CheckSum = CheckSum Xor CrcTable(index)
        Next
    End Sub

    Protected Overrides Function HashFinal() As Byte()
        Dim hash(3) As Byte
        Dim Inverted As Integer = Not (CheckSum)
        hash = System.BitConverter.GetBytes(Inverted)
        Return hash
    End Function

    Public Overrides Sub Initialize()
        CheckSum = &HFFFFFFFF
        ' Get ready for the next hash computation
        ' Build a cyclic redundancy check lookup table.
        CrcTable = CrcTableInit(CrcPolynomial)
    End Sub

    Private Shared Function CrcTableInit(ByVal Polynomial As Integer) As Integer()
        Dim CrcTable(&HFF) As Integer
        Dim value As Integer

        For i As Integer = 0 To &HFF
            value = i
            For j As Integer = 0 To 7
                If (value And 1) = 1 Then
                    ' Clearing bit 0, dividing as Long and masking with &H7FFFFFFF shifts right by
                    ' one without sign extension, so the result always fits Convert.ToInt32.
                    value = Convert.ToInt32((value And &HFFFFFFFE) \ 2L And &H7FFFFFFFL)
                    value = value Xor Polynomial
                Else
                    value = Convert.ToInt32((value And &HFFFFFFFE) \ 2L And &H7FFFFFFFL)
                End If
            Next
            CrcTable(i) = value
        Next
        Return CrcTable
    End Function
#End Region
End Class

End Namespace
