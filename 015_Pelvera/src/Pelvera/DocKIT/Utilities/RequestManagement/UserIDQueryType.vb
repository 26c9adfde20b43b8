' Ways to identify a user in a query; LoginName is 0 and therefore the unset default.
Namespace Pelvera.DocKIT.Utilities.RequestManagement
#Region "Namespaces"
#End Region

    Public Enum UserIDQueryType
        LoginName
        DisplayName
        Email
        Automatic
        ID
    End Enum
End Namespace
