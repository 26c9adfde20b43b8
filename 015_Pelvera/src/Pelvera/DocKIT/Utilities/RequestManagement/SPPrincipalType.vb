Namespace Pelvera.DocKIT.Utilities.RequestManagement
#Region "Namespaces"
#End Region

    ''' <summary>
    ''' ADUser is 0, which is also the value of an unset field. AD groups and SharePoint groups are
    ''' separate kinds.
    ''' </summary>
    Public Enum SPPrincipalType
        ADUser
        ADGroup
        SharePointGroup
        ''' <summary>Users, groups and SharePoint groups alike, as the people search takes it.</summary>
        All
    End Enum
End Namespace
