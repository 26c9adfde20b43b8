Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Values of the Scope attribute of a view.
    ''' </summary>
    Friend NotInheritable Class ViewScopeAttributes
        Friend Const DefaultValueOrEmpty As String = ""
        Friend Const Recursive As String = "Recursive"
        Friend Const RecursiveAll As String = "RecursiveAll"
    End Class
End Namespace
