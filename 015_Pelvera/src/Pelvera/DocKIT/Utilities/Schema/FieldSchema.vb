Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.Schema
    Public Class FieldSchema
        <XmlAttribute> Public ID As String

        <XmlAttribute> Public Name As String

        <XmlAttribute> Public Type As String
    End Class

    Public Class FieldMethodSchema
        <XmlAttribute> Public ID As String

        <XmlElement> Public ErrorCode As String

        <XmlElement> Public Field As FieldSchema

        Friend Sub New(ByVal methodId As String, ByVal schemaField As FieldSchema)
            Me.ID = methodId
            Me.Field = schemaField
        End Sub

        Public Sub New()

        End Sub
    End Class
End Namespace
