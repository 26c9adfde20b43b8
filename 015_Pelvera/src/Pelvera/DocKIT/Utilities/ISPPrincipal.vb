Imports Microsoft.SharePoint.Client

Namespace Pelvera.DocKIT.Utilities

    Public Interface ISPPrincipal
        ReadOnly Property Id As String
        ReadOnly Property Name As String
        ReadOnly Property LoginName As String
        ReadOnly Property Email As String
        ReadOnly Property Description As String
        ''' <summary>
        ''' Resolves to Pelvera.DocKIT.Utilities.PrincipalType, because the enclosing namespace is
        ''' searched before the imported Microsoft.SharePoint.Client.
        ''' </summary>
        ReadOnly Property PrincipalType As PrincipalType
        ReadOnly Property Context As SPClaimsContext

    End Interface

End Namespace
