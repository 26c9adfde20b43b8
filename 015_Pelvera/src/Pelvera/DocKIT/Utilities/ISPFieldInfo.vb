Imports Microsoft.SharePoint.Client
Imports System.Collections.Specialized

Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' The field schema comes in several forms: SchemaXml as a string, Schema as a parsed
    ''' XmlElement, Attributes as a NameValueCollection, and SchemaXmlExtended.
    ''' </summary>
    Public Interface ISPFieldInfo
        ReadOnly Property ID As Guid
        ReadOnly Property FieldTypeKind As String
        ReadOnly Property FromBaseType As Boolean
        ReadOnly Property Hidden As Boolean
        ReadOnly Property SchemaXml As String
        ReadOnly Property DefaultValue As String
        ReadOnly Property ReadOnlyField As Boolean
        ReadOnly Property Description As String
        ''' <summary>
        ''' InternalName, DisplayName, StaticName and Name are separate properties, and the
        ''' interface does not require them to match.
        ''' </summary>
        ReadOnly Property InternalName As String
        ReadOnly Property DisplayName As String
        ReadOnly Property Required As Boolean
        ReadOnly Property FillInChoice As Boolean
        ReadOnly Property LookupListID As String
        ReadOnly Property LookupShowField As String
        ReadOnly Property LookupFieldRef As String
        ReadOnly Property Indexed As Boolean
        ReadOnly Property EnforceUniqueValues As Boolean
        ''' <summary>
        ''' Decimals, LookupListID and SspId are strings, while ID and MappedEntityFieldId are
        ''' Guids.
        ''' </summary>
        ReadOnly Property Decimals As String
        ReadOnly Property SspId As String
        ReadOnly Property TermSetId As String
        ReadOnly Property LobSystemInstanceName As String
        ReadOnly Property LobEntityName As String
        ReadOnly Property LobEntityNamespace As String
        ReadOnly Property BcsRelatedField As String
        ReadOnly Property BcsField As String
        ReadOnly Property BcsSecondaryFields As Dictionary(Of String, String)
        ReadOnly Property Choices As StringCollection
        ReadOnly Property IsUserDefined As Boolean
        ReadOnly Property SourceID As String
        ReadOnly Property Group As String
        ''' <summary>
        ''' This is the only asynchronous member; the returned list holds the terms as plain
        ''' strings.
        ''' </summary>
        Function GetAllMappedTerms() As Task(Of List(Of String))
        ReadOnly Property Schema As System.Xml.XmlElement
        ReadOnly Property Name As String
        ReadOnly Property StaticName As String
        ''' <summary>
        ''' NameValueCollection can hold several values under one key, and its lookups ignore case
        ''' by default.
        ''' </summary>
        ReadOnly Property Attributes As NameValueCollection
        ReadOnly Property SchemaXmlExtended As SPFieldSchemaExtended
        ReadOnly Property MappedEntityFieldId As Guid
        ReadOnly Property OwnerField As SPFieldOwner
    End Interface
End Namespace
