' HTTP authentication schemes; Unknown is 0, so an unset value reads Unknown, not Anonymous.
Namespace Pelvera.DocKIT.Utilities.RequestManagement
#Region "Namespaces"
#End Region

    Public Enum WindowsAuthenticationType
		Unknown
        Anonymous
        Basic
        Digest
        Ntlm
        Negotiate
        NegotiateNtlm
    End Enum
End Namespace
