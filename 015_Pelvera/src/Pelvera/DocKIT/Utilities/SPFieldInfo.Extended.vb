Imports System.Threading
Imports System.Xml

Namespace Pelvera.DocKIT.Utilities

    ''' <summary>A column's kind as the list replicator tells taxonomy columns apart.</summary>
    Public Enum AgileType
        None
        Taxonomy
        TaxonomyMulti
        TaxonomyMultiHierarchy
    End Enum

    ''' <summary>
    ''' What the list replicator reads from a column's schema beyond ISPFieldInfo: its taxonomy
    ''' kind and term set, and the list and column a lookup refers to.
    ''' </summary>
    Public Class SPFieldSchemaExtended
        Public Property FieldTypeKind As AgileType
        Public Property TermSetGUID As String
        Public Property TermStoreGUID As String
        Public Property LookupListID As String
        Public Property LookupListStaticName As String
        Public Property LookupFieldStaticName As String

        Public Sub New(schema As XmlElement)
            If schema Is Nothing Then Return
            Select Case schema.GetAttribute("Type")
                Case "TaxonomyFieldType" : FieldTypeKind = AgileType.Taxonomy
                Case "TaxonomyFieldTypeMulti" : FieldTypeKind = AgileType.TaxonomyMulti
            End Select
            TermSetGUID = CustomProperty(schema, "TermSetId")
            TermStoreGUID = CustomProperty(schema, "SspId")
            Dim list As String = schema.GetAttribute("List")
            Dim id As Guid
            If Guid.TryParse(list, id) Then LookupListID = list Else LookupListStaticName = list
            LookupFieldStaticName = schema.GetAttribute("ShowField")
        End Sub

        ''' <summary>A value of the schema's Customization properties, or empty.</summary>
        Private Shared Function CustomProperty(schema As XmlElement, name As String) As String
            Dim value As XmlNode = schema.SelectSingleNode(".//*[local-name()='Property'][*[local-name()='Name']='" & name & "']/*[local-name()='Value']")
            Return If(value Is Nothing, String.Empty, value.InnerText)
        End Function
    End Class

    ''' <summary>A target column as read back with its schema and its stored properties.</summary>
    Public Class TargetFieldInfo
        Public Sub New(schema As XmlElement)
            Me.Schema = schema
            SchemaXmlExtended = New SPFieldSchemaExtended(schema)
        End Sub

        Public ReadOnly Property Schema As XmlElement
        Public ReadOnly Property SchemaXmlExtended As SPFieldSchemaExtended
        Public ReadOnly Property AllProperties As New Dictionary(Of String, String)
    End Class

    ''' <summary>The entity a mapped column belongs to: the columns created in it, by entity name.</summary>
    Public Class SPFieldOwner
        Public ReadOnly Property Fields As New List(Of SPFieldOwnerEntry)

        Public Sub Create(fields As List(Of ISPFieldInfo))
            For Each field As ISPFieldInfo In fields
                Me.Fields.Add(New SPFieldOwnerEntry With {.EntityName = field.InternalName})
            Next
        End Sub
    End Class

    Public Class SPFieldOwnerEntry
        Public Property EntityName As String
    End Class

    Partial Public Class SPFieldInfo
        Private _schemaXmlExtended As SPFieldSchemaExtended
        Private ReadOnly _ownerField As New SPFieldOwner()

        Public Sub New(field As TargetFieldInfo)
            Me.New(Nothing, field.Schema)
        End Sub

        Public ReadOnly Property SchemaXmlExtended As SPFieldSchemaExtended Implements ISPFieldInfo.SchemaXmlExtended
            Get
                If _schemaXmlExtended Is Nothing Then _schemaXmlExtended = New SPFieldSchemaExtended(_schema)
                Return _schemaXmlExtended
            End Get
        End Property

        ''' <summary>The entity column this column maps to, when its schema names one.</summary>
        Public ReadOnly Property MappedEntityFieldId As Guid Implements ISPFieldInfo.MappedEntityFieldId
            Get
                Dim id As Guid
                If _schema IsNot Nothing AndAlso Guid.TryParse(_schema.GetAttribute("MappedEntityFieldId"), id) Then Return id
                Return Guid.Empty
            End Get
        End Property

        Public ReadOnly Property OwnerField As SPFieldOwner Implements ISPFieldInfo.OwnerField
            Get
                Return _ownerField
            End Get
        End Property

        ''' <summary>The column a lookup shows.</summary>
        Public ReadOnly Property LookupField As String
            Get
                Return If(_schema Is Nothing, String.Empty, _schema.GetAttribute("ShowField"))
            End Get
        End Property
    End Class

    Partial Class SPClaimsContext
        ''' <summary>The session the source's columns are read through: the context itself.</summary>
        Public ReadOnly Property SPOSession As SPClaimsContext
            Get
                Return Me
            End Get
        End Property

        ''' <summary>The schema of the web's column with the given static name, or Nothing.</summary>
        Public Function RetrieveSourceFieldInfo(webUrl As String, staticName As String) As XmlElement
            Dim found As XmlElement = Nothing
            Task.Run(Async Function()
                         Dim web As SPWebInfo = Await GetWebAsync(webUrl)
                         Await web.GetFieldsAsync(Function(field)
                                                      If found Is Nothing AndAlso String.Equals(field.StaticName, staticName, StringComparison.OrdinalIgnoreCase) Then found = field.Schema
                                                      Return Task.CompletedTask
                                                  End Function, CancellationToken.None)
                     End Function).GetAwaiter().GetResult()
            Return found
        End Function
    End Class

End Namespace
