Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.System

Public Class RequestParityProvider

    Private Const parity As String = "cn=Remoting,cn=ObjectModel,ou=ROM,O=Pelvera Software Systems,rt=RPC,rt=SOAP,rp=ManageRequest"

    '[---- AES encryption parameters ----]
    Private Const PASSPHRASE As String = "<passphrase>" 'Can be any string
    Private Const SALTVALUE As String = "<salt-value>" 'Can be any string
    Private Const PARITY_ITERATIONS As Integer = 367 'Can be any number
    Private Const INITVECTOR As String = "<init-vector-16>" 'Must be 16 bytes
    Private Const KEYSIZE As Short = 256

    ''' <summary>
    ''' Decrypting this token needs the same passphrase, salt, init vector, iteration count and key
    ''' size, so changing any constant here changes every token produced.
    ''' </summary>
    Public Shared Function GetRequestParity() As String
        Return Cryptographer.AesEncrypt(parity, PASSPHRASE, SALTVALUE, PARITY_ITERATIONS, INITVECTOR, KEYSIZE)
    End Function

End Class
