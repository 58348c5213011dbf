Imports System.Security.Cryptography
Imports i9.Services.Encryption

Public Class AESEncryptionTests

    <Fact>
    Public Sub EncryptedTextDecryptsBackWithTheSameKey()
        ' Decryption uses an instance built from the key alone, so the test also checks that it
        ' reads text encrypted with these explicit mode, size and padding settings.
        Dim aes As New AESEncryption("q5Wr2b7nWzEOuW8mGVpt9w==", CipherMode.CBC, 256, 128, PaddingMode.PKCS7)
        Dim secret = aes.Encrypt("JBSWY3DPEHPK3PXP çãé")
        Assert.NotEqual("JBSWY3DPEHPK3PXP çãé", secret)
        Assert.Equal("JBSWY3DPEHPK3PXP çãé", New AESEncryption("q5Wr2b7nWzEOuW8mGVpt9w==").Decrypt(secret))
    End Sub

    <Fact>
    Public Sub EachEncryptionDrawsANewIV()
        Dim aes As New AESEncryption("chave")
        ' Two encryptions of the same text with one instance must differ, yet each must still
        ' decrypt, so each ciphertext carries what decryption needs.
        Dim a = aes.Encrypt("texto"), b = aes.Encrypt("texto")
        Assert.NotEqual(a, b)
        Assert.Equal("texto", aes.Decrypt(b))
    End Sub

    <Fact>
    Public Sub AnotherKeyDoesNotGiveTheTextBack()
        Dim secret = New AESEncryption("chave").Encrypt("texto")
        Dim result As String = Nothing
        ' A wrong key may either throw or yield other text, and Record.Exception lets the test
        ' accept both outcomes.
        Dim ex = Record.Exception(Sub() result = New AESEncryption("outra").Decrypt(secret))
        Assert.True(ex IsNot Nothing OrElse result <> "texto")
    End Sub

    <Fact>
    Public Sub AMissingKeyIsRefused()
        ' A key of Nothing is refused in the constructor, before any encryption is attempted.
        Assert.Throws(Of ArgumentException)(Function() New AESEncryption(Nothing))
    End Sub

End Class
