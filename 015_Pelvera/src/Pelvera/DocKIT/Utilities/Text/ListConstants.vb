Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Separators and escapes of FrontPage RPC list values.
    ''' </summary>
    Friend NotInheritable Class ListConstants
        Friend Const RPC_ESCAPE As String = "\"
        Friend Const RPC_SEMICOLONSEPARATOR As String = ";"
        Friend Const SPECIAL_CHARS As String = "\u"
        Friend Const SPECIAL_PATTERN As String = "&#x"
        Friend Const VALUE_SEPARATOR As String = ";#"
    End Class
End Namespace
