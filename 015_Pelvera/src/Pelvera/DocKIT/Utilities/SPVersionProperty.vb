Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' One field's value in one version of a list item, as the version history reports it.
    ''' </summary>
    Public Class SPVersionProperty
        Public Property SequenceId As Integer
        Public Property FieldName As String
        Public Property ModifiedDate As String
        Public Property FieldValue As String
    End Class
End Namespace
