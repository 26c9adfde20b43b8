Namespace Pelvera.DocKIT.Utilities.RequestManagement
#Region "Namespaces"
#End Region

    ''' <summary>
    ''' None is 4, not 0. An unset field reads as Windows, not as None.
    ''' </summary>
    Public Enum SPAuthenticationMode
        Windows
        Forms
        CloudIdentity
        Federated
        None
    End Enum
End Namespace
