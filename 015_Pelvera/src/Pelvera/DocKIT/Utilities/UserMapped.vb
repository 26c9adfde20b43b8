' Pairs a source user name with the target user name it maps to, held in two public fields.
Namespace Pelvera.DocKIT.Utilities
    Public Class UserMapped

        Public SourceUser As String
        Public TargetUser As String

        Public Sub New()

        End Sub

        Public Sub New(ByVal sUser As String, ByVal tuser As String)
            SourceUser = sUser
            TargetUser = tuser
        End Sub
    End Class
End Namespace
