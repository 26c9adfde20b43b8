Imports System.Xml

Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Read-only view; AssociatedColumns maps string keys to XmlElement, and SchemaXml is a parsed
    ''' element here, unlike ISPFieldInfo where it is a string.
    ''' </summary>
    Public Interface ISPContentTypeInfo
        ReadOnly Property Id As String
        ReadOnly Property Name As String
        ReadOnly Property Group As String
        ReadOnly Property Description As String
        ReadOnly Property Version As String
        ReadOnly Property Parent As String
        ReadOnly Property AssociatedColumns As Dictionary(Of String, XmlElement)
        ReadOnly Property DefaultDocuments As List(Of SPDefaultDocumentInfo)
        ReadOnly Property SchemaXml As XmlElement
    End Interface
End Namespace
