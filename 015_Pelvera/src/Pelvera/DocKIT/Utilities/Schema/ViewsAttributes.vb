Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Child elements of a View element, and the query of a view that has none.
    ''' </summary>
    Friend NotInheritable Class ViewsAttributes
        Friend Const DefaultValueOrEmpty As String = ""
        Friend Const Paged As String = "Paged"
        Friend Const Query As String = "Query"
        Friend Const RowLimit As String = "RowLimit"
        Friend Const ViewFields As String = "ViewFields"
    End Class
End Namespace
