''' <summary>
''' Round-trips random data of several sizes through Encrypt and Decrypt, and checks that a wrong
''' password makes Decrypt throw.
''' </summary>
Public Class ZalteVoLIBTests
    <Fact>
    Public Sub DecryptGivesBackWhatEncryptLocked()
        For Each size As Integer In {0, 5, 8, 1000}
            Dim data(size - 1) As Byte
            Call New Random(size).NextBytes(data)
            Dim locked As Byte() = ZalteVoLIB.Encrypt("secret", data)
            ' Output is padded to the next whole multiple of 8: sizes 0 and 5 give 8, 8 gives 16,
            ' and 1000 gives 1008.
            Assert.Equal((size \ 8 + 1) * 8, locked.Length)
            Assert.Equal(data, ZalteVoLIB.Decrypt("secret", locked))
        Next
    End Sub

    <Fact>
    Public Sub DecryptWithTheWrongPasswordFails()
        Dim locked As Byte() = ZalteVoLIB.Encrypt("secret", Text.Encoding.ASCII.GetBytes("some text to lock"))
        Dim e As SystemException = Assert.Throws(Of SystemException)(Function() ZalteVoLIB.Decrypt("wrong", locked))
        Assert.StartsWith("CryptDecrypt failed", e.Message)
    End Sub
End Class
