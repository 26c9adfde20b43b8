' Holds one default document's URL, stored as Name, and its content type ID.
Namespace Pelvera.DocKIT.Utilities
Public Structure SPDefaultDocumentInfo

    Friend Sub New(ByVal inputName As String, ByVal inputContentId As String)
        Me.Name = inputName
        Me.ContentTypeId = inputContentId
    End Sub

    Public Name As String
    Public ContentTypeId As String


End Structure
End Namespace
