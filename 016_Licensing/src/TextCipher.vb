Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Symmetric cipher of the licence files' text (Rijndael, CBC): pu encrypts to Base64, pv
''' decrypts it again.
''' </summary>
Friend Class TextCipher
    Private ReadOnly _key() As Byte
    Private ReadOnly _vector() As Byte

    Public Sub New(ByVal key() As Byte, ByVal vector() As Byte)
        _key = key
        _vector = vector
    End Sub

    Public Function pu(ByVal text As String) As String
        Using algorithm As New RijndaelManaged(), encryptor As ICryptoTransform = algorithm.CreateEncryptor(_key, _vector)
            Dim plain() As Byte = Encoding.UTF8.GetBytes(text)
            Return Convert.ToBase64String(encryptor.TransformFinalBlock(plain, 0, plain.Length))
        End Using
    End Function

    Public Function pv(ByVal text As String) As String
        Using algorithm As New RijndaelManaged(), decryptor As ICryptoTransform = algorithm.CreateDecryptor(_key, _vector)
            Dim cipher() As Byte = Convert.FromBase64String(text)
            Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(cipher, 0, cipher.Length))
        End Using
    End Function
End Class
