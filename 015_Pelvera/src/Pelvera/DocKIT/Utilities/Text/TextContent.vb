Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Plain text fragments.
    ''' </summary>
    Friend NotInheritable Class TextContent
        Friend Const Slash As String = "/"
    End Class
End Namespace
