' Search is the only member, value 0, so any unset ServiceType already reads Search.
Namespace Pelvera.DocKIT.Utilities.RequestManagement
#Region "Namespaces"
#End Region

    Public Enum ServiceType
        [Search]
    End Enum
End Namespace
