Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Attributes of the User and Group elements returned by the users and groups web service.
    ''' </summary>
    Friend NotInheritable Class SPPrincipalAttributes
        Friend Const Description As String = "Description"
        Friend Const Email As String = "Email"
        Friend Const Id As String = "ID"
        Friend Const IsSecurityGroup As String = "IsDomainGroup"
        Friend Const LoginName As String = "LoginName"
        Friend Const Title As String = "Name"
    End Class
End Namespace
