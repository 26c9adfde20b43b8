Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Pelvera.DocKIT.Utilities.Text

    ''' <summary>
    ''' Text encryption with AES in CBC mode, using a key derived by Rfc2898DeriveBytes and giving
    ''' Base64 output. Decrypting needs the same pass phrase, salt, iteration count, initialization
    ''' vector and key size that were used to encrypt.
    ''' </summary>
    Public Class Cryptographer

        ''' <summary>
        ''' Encrypts given text using AES algorithm
        ''' </summary>
        ''' <param name="plainText">Input text to be encrypted.</param>
        ''' <param name="passPhrase">Pass phrase.</param>
        ''' <param name="saltValue">Salt value.</param>
        ''' <param name="passwordIterations">Password iterations.</param>
        ''' <param name="initVector">Initialization vector.</param>
        ''' <param name="keySize">Key size.</param>
        ''' <returns>Encrypted output value.</returns>
        Public Shared Function AesEncrypt(ByVal plainText As String, ByVal passPhrase As String, _
                                          ByVal saltValue As String, ByVal passwordIterations As Integer, ByVal initVector As String, _
                                          ByVal keySize As Integer) As String

            ' Convert strings into byte arrays.
            Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(initVector)
            ' The initialization vector must give exactly 16 ASCII bytes, the AES block size, or
            ' CreateEncryptor throws. The salt needs at least 8 bytes and the iteration count must
            ' be positive, or Rfc2898DeriveBytes throws. Non-ASCII characters become '?', so
            ' different strings can yield the same bytes. keySize is in bits, and keySize / 8 must
            ' be 16, 24 or 32; for example, 256 gives a 32-byte key.
            Dim saltValueBytes As Byte() = Encoding.ASCII.GetBytes(saltValue)

            ' Convert our plaintext into a byte array.
            Dim plainTextBytes As Byte() = Encoding.UTF8.GetBytes(plainText)

            ' First, we must create a password, from which the key will be 
            ' derived. This password will be generated from the specified 
            ' passphrase and salt value. Password creation can be done in
            ' several iterations.
            Dim password As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations)

            ' Use the password to generate pseudo-random bytes for the encryption
            ' key. Specify the size of the key in bytes (instead of bits).
            Dim keyBytes As Byte() = password.GetBytes(keySize / 8)

            ' Create uninitialized AES encryption object.
            Dim symmetricKey As AesCryptoServiceProvider = New AesCryptoServiceProvider()

            ' It is reasonable to set encryption mode to Cipher Block Chaining
            ' (CBC). Use default options for other symmetric key parameters.
            symmetricKey.Mode = CipherMode.CBC

            ' Generate encryptor from the existing key bytes and initialization 
            ' vector. Key size will be defined based on the number of the key 
            ' bytes.
            Dim encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)

            ' Define memory stream which will be used to hold encrypted data.
            Dim memoryStream As MemoryStream = New MemoryStream()

            ' Define cryptographic stream (always use Write mode for encryption).
            Dim cryptoStream As CryptoStream = New CryptoStream(memoryStream, _
                                                                encryptor, _
                                                                CryptoStreamMode.Write)

            ' Start encrypting.
            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)

            ' Finish encrypting.
            cryptoStream.FlushFinalBlock()

            ' Convert our encrypted data from a memory stream into a byte array.
            Dim cipherTextBytes As Byte() = memoryStream.ToArray()

            ' Close both streams.
            memoryStream.Close()
            ' The default PKCS7 padding rounds the output up to whole 16-byte blocks. Five bytes
            ' of text give 16 bytes, or 24 Base64 characters, and even empty text yields one full
            ' block.
            cryptoStream.Close()

            ' Convert encrypted data into a base64-encoded string.
            Dim cipherText As String = Convert.ToBase64String(cipherTextBytes)

            ' Return encrypted string.
            Return cipherText
        End Function


        ''' <summary>
        ''' Decrypts given string using AES algorithm
        ''' </summary>
        ''' <param name="cipherText">Input text to be decrypted.</param>
        ''' <param name="passPhrase">Pass phrase.</param>
        ''' <param name="saltValue">Salt value.</param>
        ''' <param name="passwordIterations">Password iterations.</param>
        ''' <param name="initVector">Initialization vector.</param>
        ''' <param name="keySize">Key size.</param>
        ''' <returns>Decrypted output value.</returns>
        Public Shared Function AesDecrypt(ByVal cipherText As String, _
                                          ByVal passPhrase As String, ByVal saltValue As String, ByVal passwordIterations As Integer, _
                                          ByVal initVector As String, ByVal keySize As Integer) As String

            ' Convert strings defining encryption key characteristics into byte
            ' arrays. Let us assume that strings only contain ASCII codes.
            ' If strings include Unicode characters, use Unicode, UTF7, or UTF8
            ' encoding.
            Dim initVectorBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(initVector)
            ' A malformed Base64 string throws FormatException. A wrong key or vector usually
            ' throws CryptographicException when the padding is checked.
            Dim saltValueBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(saltValue)

            ' Convert our ciphertext into a byte array.
            Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)

            ' First, we must create a password, from which the key will be 
            ' derived. This password will be generated from the specified 
            ' passphrase and salt value. Password creation can be done in
            ' several iterations.
            Dim password As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(passPhrase, _
                                                                        saltValueBytes, _
                                                                        passwordIterations)

            ' Use the password to generate pseudo-random bytes for the encryption
            ' key. Specify the size of the key in bytes (instead of bits).
            Dim keyBytes As Byte() = password.GetBytes(keySize / 8)

            ' Create uninitialized AES encryption object.
            Dim symmetricKey As AesCryptoServiceProvider = New AesCryptoServiceProvider()

            ' It is reasonable to set encryption mode to Cipher Block Chaining
            ' (CBC). Use default options for other symmetric key parameters.
            symmetricKey.Mode = CipherMode.CBC

            ' Generate decryptor from the existing key bytes and initialization 
            ' vector. Key size will be defined based on the number of the key 
            ' bytes.
            Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

            ' Define memory stream which will be used to hold encrypted data.
            Dim memoryStream As MemoryStream = New MemoryStream(cipherTextBytes)

            ' Define cryptographic stream (always use Read mode for decryption).
            Dim cryptoStream As CryptoStream = New CryptoStream(memoryStream, _
                                                                decryptor, _
                                                                CryptoStreamMode.Read)

            ' Since at this point we don't know what the size of decrypted data
            ' will be, allocate the buffer long enough to hold ciphertext;
            ' plaintext is never longer than ciphertext.
            Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length - 1) {}

            ' Start decrypting.
            Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, _
                                                                  0, _
                                                                  plainTextBytes.Length)

            ' Close both streams.
            memoryStream.Close()
            ' Only decryptedByteCount bytes are turned into text, and the rest of the buffer is
            ' ignored.
            cryptoStream.Close()

            ' Convert decrypted data into a string.
            ' Let us assume that the original plaintext string was UTF8-encoded.
            Dim plainText As String = Encoding.UTF8.GetString(plainTextBytes, _
                                                              0, _
                                                              decryptedByteCount)

            ' Return decrypted string.
            Return plainText
        End Function

    End Class
End Namespace
