Option Explicit On 

Namespace AlviLor
Public Class Crc32Hash
    Inherits System.Security.Cryptography.HashAlgorithm

#Region " Checksum "
    ''' <summary>
    ''' This is the reflected form of the standard CRC-32 polynomial. With it, "123456789" hashes to
    ''' CBF43926, returned as bytes 26 39 F4 CB.
    ''' </summary>
    Const DefaultPolynomial As Integer = &HEDB88320
    Private CKPTable() As Integer
    Private CheckSum As Integer = &HFFFFFFFF
    Private CKPPolynomial As Integer

    Sub New()
        HashSizeValue = 32
        CKPPolynomial = DefaultPolynomial
        Initialize()
    End Sub

    Sub New(ByVal Polynomial As Integer)
        HashSizeValue = 32
        CKPPolynomial = Polynomial
        Initialize()
    End Sub

    Protected Overrides Sub HashCore(ByVal array() As Byte, ByVal ibStart As Integer, ByVal cbSize As Integer)
        Dim index As Integer
        For i As Integer = ibStart To ibStart + cbSize - 1
            index = CheckSum And &HFF Xor array(i)
            ' Clearing the low byte makes the division by &H100 exact. Masking with &HFFFFFF then
            ' drops the sign bits, giving a logical right shift by 8 on a signed Integer.
            CheckSum = (CheckSum And &HFFFFFF00) \ &H100 And &HFFFFFF
            CheckSum = CheckSum Xor CKPTable(index)
        Next
    End Sub

    Protected Overrides Function HashFinal() As Byte()
        Dim hash(3) As Byte
        ' Final inversion. Empty input leaves CheckSum at all ones, so the result is four zero
        ' bytes.
        Dim AllOnes As Integer = Not (CheckSum)
        ' BitConverter uses machine byte order, which is little-endian on x86.
        hash = System.BitConverter.GetBytes(AllOnes)
        Return hash
    End Function

    ''' <summary>
    ''' Resets CheckSum so the same instance can hash again. The table is rebuilt on every call.
    ''' </summary>
    Public Overrides Sub Initialize()
        CheckSum = &HFFFFFFFF
        ' Get ready for the next hash computation
        ' Build a cyclic redundancy check lookup table.
        CKPTable = CKPTableInit(CKPPolynomial)
    End Sub

    Private Shared Function CKPTableInit(ByVal Polynomial As Integer) As Integer()
        Dim CKPTable(&HFF) As Integer
        Dim value As Integer

        For i As Integer = 0 To &HFF
            value = i
            For j As Integer = 0 To 7
                If (value And 1) = 1 Then
                    ' Uses the same trick as HashCore: clear bit 0, divide exactly by 2 as Long,
                    ' then mask the sign. The result is a logical right shift by 1.
                    value = Convert.ToInt32((value And &HFFFFFFFE) \ 2L And &H7FFFFFFFL)
                    value = value Xor Polynomial
                Else
                    value = Convert.ToInt32((value And &HFFFFFFFE) \ 2L And &H7FFFFFFFL)
                End If
            Next
            CKPTable(i) = value
        Next
        Return CKPTable
    End Function
#End Region
End Class

End Namespace
