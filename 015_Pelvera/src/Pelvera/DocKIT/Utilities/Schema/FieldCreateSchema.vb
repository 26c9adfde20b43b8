Namespace Pelvera.DocKIT.Utilities.Schema

    ''' <summary>The settings a field is created with.</summary>
    Public Class FieldCreateSchema
        Public Name As String
        Public Type As String
        Public Group As String
        Public DisplayName As String
        Public FromBaseType As Boolean
        Public Description As String
        Public Choices As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(type As String, group As String, displayName As String, fromBaseType As Boolean, description As String)
            Me.Type = type
            Me.Group = group
            Me.DisplayName = displayName
            Me.FromBaseType = fromBaseType
            Me.Description = description
        End Sub
    End Class

    ''' <summary>The settings an existing field, found by Name, is updated with.</summary>
    Public Class FieldUpdateSchema
        Inherits FieldCreateSchema
    End Class

End Namespace
