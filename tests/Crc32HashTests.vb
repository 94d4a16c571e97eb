Imports Xunit

Public Class Crc32HashTests
    <Fact>
    Public Sub HashesTheCheckString()
        ' The ASCII bytes of "123456789" are hashed in a single call.
        Dim hash = New AlviLor.Crc32Hash().ComputeHash(System.Text.Encoding.ASCII.GetBytes("123456789"))
        ' Assert.Equal compares byte arrays element by element, so byte order matters too.
        Assert.Equal(New Byte() {&H26, &H39, &HF4, &HCB}, hash)
    End Sub
End Class
