Imports Pelvera.DocKIT.Utilities.Text

Public Class CryptographerTests

    ' A password stored by the program is encrypted and read back with the same settings.
    <Fact>
    Public Sub AesRoundTripGivesTheTextBack()
        Dim cipher = Cryptographer.AesEncrypt("P@ss wörd", "phrase", "salt-value", 2, "0123456789abcdef", 256)
        Assert.NotEqual("P@ss wörd", cipher)
        Assert.Equal("P@ss wörd", Cryptographer.AesDecrypt(cipher, "phrase", "salt-value", 2, "0123456789abcdef", 256))
    End Sub

    <Fact>
    Public Sub AesDecryptWithAnotherPhraseFails()
        Dim cipher = Cryptographer.AesEncrypt("secret", "phrase", "salt-value", 2, "0123456789abcdef", 256)
        Assert.ThrowsAny(Of Exception)(Function() Cryptographer.AesDecrypt(cipher, "other", "salt-value", 2, "0123456789abcdef", 256))
    End Sub

End Class
