Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Numbered implicitly 0, 1 and 2; ISPPrincipal.PrincipalType resolves to this enum.
    ''' </summary>
    Public Enum PrincipalType
        User
        SharePointGroup
        SecurityGroup
    End Enum
End Namespace
