' Encrypts a string with Rijndael in CBC mode and returns the cipher text as Base64. The key comes
' from PasswordDeriveBytes over a fixed passphrase, salt, hash name and iteration count, and the
' IV is a fixed string. Because none of these vary, the same plain text always gives the same
' output.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace SoapServices
Friend Class RijnEncrypt

    Friend Shared Function Encrypt(ByVal plainText As String) As String
        Dim passPhrase As String = "<PASSPHRASE>"
        Dim saltValue As String = "<SALT_VALUE>"
        Dim hashAlgorithm As String = "<HASH_ALGORITHM>"
        Dim passwordIterations As Integer = 2
        Dim initVector As String = "<INIT_VECTOR_16>"
        Dim keySize As Integer = 256
        ' The IV must be as long as the cipher block, which is 16 bytes for RijndaelManaged's
        ' default 128-bit block; otherwise CreateEncryptor throws.
        Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(initVector)
        Dim saltValueBytes As Byte() = Encoding.ASCII.GetBytes(saltValue)
        Dim plainTextBytes As Byte() = Encoding.UTF8.GetBytes(plainText)
        ' Asks for keySize / 8 bytes, so 256 / 8 = 32 bytes, which makes a 256-bit key.
        Dim keyBytes As Byte() = New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations).GetBytes(CInt(keySize / 8))
        Dim encryptor As ICryptoTransform = (New RijndaelManaged() With {.Mode = CipherMode.CBC}).CreateEncryptor(keyBytes, initVectorBytes)
        Dim memoryStream As New MemoryStream()
        Dim cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)
        cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
        ' Writes the last padded block. Without this call, ToArray would miss the final block of
        ' cipher text.
        cryptoStream.FlushFinalBlock()
        Dim cipherTextBytes As Byte() = memoryStream.ToArray()
        memoryStream.Close()
        cryptoStream.Close()
        Return Convert.ToBase64String(cipherTextBytes)
    End Function

End Class
End Namespace
