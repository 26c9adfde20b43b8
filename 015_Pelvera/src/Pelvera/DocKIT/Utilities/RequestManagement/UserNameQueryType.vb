' ID is 0 here but 4 in UserIDQueryType, so the two enums' numbers don't match for ID.
Namespace Pelvera.DocKIT.Utilities.RequestManagement
#Region "Namespaces"
#End Region

    Public Enum UserNameQueryType
		ID
		DisplayName
		Email
    End Enum
End Namespace
