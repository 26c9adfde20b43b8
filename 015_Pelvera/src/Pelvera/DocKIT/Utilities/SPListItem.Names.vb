' Names and texts SPListItem reads; written from their callers.

Namespace Pelvera.DocKIT.Utilities
    Partial Class SPListItem

        Private Const ApproverComments_Key As String = "_ModerationComments"
        Private Const AttachmentFlag As String = "Attachments"
        Private Const ContentTypeColumnKey As String = "ContentType"
        Private Const CreatedByColumnKey As String = "Author"
        Private Const ModifiedByColumnKey As String = "Editor"

    End Class
End Namespace
