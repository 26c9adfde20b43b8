' Defines the XML shapes used to read list-creation and list-update requests and to write the
' result of a list update, all mapped by XmlSerializer. Request values travel as attributes, so
' each request reads as one element. The result type holds three wrapped collections of Method
' items plus one ListProperties element. The request types use typed fields, so a malformed number
' or boolean makes deserialization fail, while the properties type keeps every value as a string.
Namespace Pelvera.DocKIT.Utilities.Schema

    ''' <summary>
    ''' This class is used to deserialize the details about the list to be created.
    '''  </summary>
    Public Class ListCreateSchema

        <Xml.Serialization.XmlAttribute()>
        Public ListName As String

        <Xml.Serialization.XmlAttribute()>
        Public Description As String

        ''' <summary>
        ''' Read as an integer; a missing attribute leaves 0, and text such as "abc" makes
        ''' deserialization fail.
        ''' </summary>
        <Xml.Serialization.XmlAttribute()>
        Public TemplateID As Integer

        ''' <summary>
        ''' XmlSerializer calls this empty public constructor to build an instance from XML; without
        ''' it the type could not be deserialized.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Friend, so only code in this assembly can build a create request directly from values it
        ''' already holds, without reading XML.
        ''' </summary>
        Friend Sub New(ByVal pListName As String, ByVal pDescription As String, ByVal pTemplateID As Integer)
            ListName = pListName
            Description = pDescription
            TemplateID = pTemplateID
        End Sub

    End Class

    ''' <summary>
    ''' This class is used to deserialize the details about the list to be updated.
    '''  </summary>
    Public Class ListUpdateSchema

        <Xml.Serialization.XmlAttribute()>
        Public ID As String

        <Xml.Serialization.XmlAttribute()>
        Public Title As String

        <Xml.Serialization.XmlAttribute()>
        Public Description As String

        ''' <summary>
        ''' Boolean attributes accept only true, false, 1 or 0, and any that are absent stay False.
        ''' </summary>
        <Xml.Serialization.XmlAttribute()>
        Public EnableAttachments As Boolean

        <Xml.Serialization.XmlAttribute()>
        Public EnableModeration As Boolean

        <Xml.Serialization.XmlAttribute()>
        Public EnableVersioning As Boolean

        <Xml.Serialization.XmlAttribute()>
        Public EnableMinorVersion As Boolean

        ''' <summary>
        ''' Both version limits stay 0 when their attributes are left out.
        ''' </summary>
        <Xml.Serialization.XmlAttribute()>
        Public MajorVersionLimit As Integer

        <Xml.Serialization.XmlAttribute()>
        Public MajorWithMinorVersionsLimit As Integer

        ''' <summary>
        ''' Starts as True so that a request which omits this attribute keeps it on; the serializer
        ''' only overwrites fields whose attributes appear.
        ''' </summary>
        <Xml.Serialization.XmlAttribute()>
        Public AllowContentTypes As Boolean = True

        ''' <summary>
        ''' Follows the same default rule as AllowContentTypes, so a missing attribute means True.
        ''' </summary>
        <Xml.Serialization.XmlAttribute()>
        Public OnQuickLaunch As Boolean = True

        <Xml.Serialization.XmlAttribute()>
        Public RequireCheckout As Boolean

        <Xml.Serialization.XmlAttribute()>
        Public Hidden As Boolean

        <Xml.Serialization.XmlAttribute()>
        Public AllowMultiResponses As Boolean

        <Xml.Serialization.XmlAttribute()>
        Public ShowUser As Boolean

        <Xml.Serialization.XmlAttribute()>
        Public MultipleDataList As Boolean

        <Xml.Serialization.XmlAttribute()>
        Public EnableAssignedToEmail As Boolean

        ''' <summary>
        ''' String attributes left out of the XML stay Nothing, while an empty attribute gives an
        ''' empty string, so callers can tell the two apart.
        ''' </summary>
        <Xml.Serialization.XmlAttribute()>
        Public EmailInsertsFolder As String

        <Xml.Serialization.XmlAttribute()>
        Public EmailAlias As String

        <Xml.Serialization.XmlAttribute()>
        Public SendToLocation As String

    End Class

    ''' <summary>
    ''' This class is used to serialize the details(Methods that indicates the field operations that is to be performed) about the list update.
    ''' </summary>
    <Xml.Serialization.XmlType("Results")>
    Public Class ListResultSchema


        ''' <summary>
        ''' Each list starts empty rather than Nothing, so callers can Add without a check and
        ''' serialization writes an empty NewFields wrapper instead of dropping it; each entry
        ''' becomes a Method child.
        ''' </summary>
        <Xml.Serialization.XmlArray("NewFields"), Xml.Serialization.XmlArrayItem("Method")>
        Public NewMethods As New List(Of FieldMethodSchema)

        <Xml.Serialization.XmlArray("UpdateFields"), Xml.Serialization.XmlArrayItem("Method")>
        Public UpdateMethods As New List(Of FieldMethodSchema)

        <Xml.Serialization.XmlArray("DeleteFields"), Xml.Serialization.XmlArrayItem("Method")>
        Public DeleteMethods As New List(Of FieldMethodSchema)

        'Default Value
        <Xml.Serialization.XmlElement("ListProperties")>
        Public ListProperties As New ListPropertiesSchema

    End Class

    ''' <summary>
    ''' This class is used to serialize the details about the default values of the list properties.
    ''' </summary>
    Public Class ListPropertiesSchema

        ''' <summary>
        ''' Every property is a string, so values are written exactly as the caller sets them, and
        ''' any left as Nothing is omitted from the output rather than written as an empty
        ''' attribute.
        ''' </summary>
        <Xml.Serialization.XmlAttribute()>
        Public ID As String

        <Xml.Serialization.XmlAttribute()>
        Public BaseType As String

        <Xml.Serialization.XmlAttribute()>
        Public Version As String

        <Xml.Serialization.XmlAttribute()>
        Public ServerTemplate As String

        <Xml.Serialization.XmlAttribute()>
        Public EnableAttachments As String

        <Xml.Serialization.XmlAttribute()>
        Public EnableModeration As String

        <Xml.Serialization.XmlAttribute()>
        Public EnableVersioning As String

        <Xml.Serialization.XmlAttribute()>
        Public EnableMinorVersion As String

        <Xml.Serialization.XmlAttribute()>
        Public RequireCheckout As String

        <Xml.Serialization.XmlAttribute()>
        Public MajorVersionLimit As String

        <Xml.Serialization.XmlAttribute()>
        Public MajorWithMinorVersionsLimit As String

        <Xml.Serialization.XmlAttribute()>
        Public Hidden As String

        <Xml.Serialization.XmlAttribute()>
        Public AllowMultiResponses As String

        <Xml.Serialization.XmlAttribute()>
        Public MultipleDataList As String

        <Xml.Serialization.XmlAttribute()>
        Public EnableAssignedToEmail As String

        <Xml.Serialization.XmlAttribute()>
        Public EmailInsertsFolder As String

        <Xml.Serialization.XmlAttribute()>
        Public EmailAlias As String

        <Xml.Serialization.XmlAttribute()>
        Public SendToLocation As String

    End Class


End Namespace
