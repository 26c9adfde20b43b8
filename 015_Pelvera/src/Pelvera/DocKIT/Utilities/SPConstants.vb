Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Names of the elements and attributes of SharePoint field and content type schemas, and the
    ''' log sources of the classes that read them.
    ''' </summary>
    Friend NotInheritable Class SPConstants
        ' Field and content type schema attributes.
        Friend Const ATTRIBUTE_NAME As String = "Name"
        Friend Const ATTRIBUTE_ID As String = "ID"
        Friend Const ATTRIBUTE_LIST As String = "List"
        Friend Const ATTRIBUTE_GROUP As String = "Group"
        Friend Const ATTRIBUTE_DESCRIPTION As String = "Description"
        Friend Const ATTRIBUTE_DISPLAY_NAME As String = "DisplayName"
        Friend Const ATTRIBUTE_TYPE As String = "Type"
        Friend Const ATTRIBUTE_URL As String = "Url"
        Friend Const ATTRIBUTE_VERSION As String = "Version"
        Friend Const ATTRIBUTE_SOURCE_ID As String = "SourceID"
        Friend Const ATTRIBUTE_SHOW_FIELD As String = "ShowField"
        Friend Const ATTRIBUTE_HIDDEN As String = "Hidden"
        Friend Const ATTRIBUTE_INDEXED As String = "Indexed"
        Friend Const ATTRIBUTE_REIQUIRED As String = "Required"
        Friend Const ATTRUBUTE_READ_ONLY As String = "ReadOnly"
        Friend Const ATTRIBUTE_DECIMALS As String = "Decimals"
        Friend Const ATTRIBUTE_FROM_BASE_TYPE As String = "FromBaseType"
        Friend Const ATTRIBUTE_ENFORCE_UNIQUE_VALUES As String = "EnforceUniqueValues"
        Friend Const ATTRIBUTE_ALLOW_FILLIN_VALUE As String = "FillInChoice"
        Friend Const ATTRIBUTE_CONTENT_TYPE_FIELD As String = "FieldRef"
        Friend Const ATTRIBUTE_CONTENT_TYPE_ID_NO_SPACE As String = "ContentTypeId"
        Friend Const ATTRIBUTE_DOCUMENT_DEFAULT As String = "DefaultValue"
        Friend Const ATTRIBUTE_DOCUMENT_SET_WELCOME_PAGE As String = "WelcomePageView"
        Friend Const ATTRIBUTE_BCS_FIELD As String = "BdcField"
        Friend Const ATTRIBUTE_RELATED_FIELD As String = "RelatedField"
        Friend Const ATTRIBUTE_SECONDARY_NAME As String = "SecondaryFieldBdcNames"
        Friend Const ATTRIBUTE_SECONDARY_VALUE As String = "SecondaryFieldsWssStaticNames"
        Friend Const ATTRIBUTE_LOB_SYSTM_INSTANCE_NAME As String = "SystemInstance"
        Friend Const ATTRIBUTE_LOB_ENTITY_NAMESPACE As String = "EntityNamespace"
        Friend Const ATTRIBUTE_LOB_ENTITY_NAME As String = "EntityName"
        Friend Const ATTRIBUTE_VALUE_NAME As String = "Title"
        ' Taxonomy field customization property names.
        Friend Const ATTRIBUTE_MICROSOFT_TAXONOMY_TERM_SET_TEXT_FIELD_ID As String = "SspId"
        Friend Const ATTRIBUTE_MICROSOFT_TAXONOMY_TERM_SET_FIELD_ID As String = "TermSetId"
        Friend Const ATTRIBUTE_OPEN_TERM_SET As String = "Open"
        ' A field that ships with SharePoint has this source; a lookup to this list id points at the site collection.
        Friend Const ATTRIBUTE_SAMPLE_SHAREPOINT_PATTERN As String = "http://schemas.microsoft.com/sharepoint/v3"
        Friend Const ATTRIBUTE_SAMPLE_SHAREPOINT_SITECOLLECTIONGUID As String = "{00000000-0000-0000-0000-000000000000}"
        ' Elements.
        Friend Const ELEMENT_ROOT_VALUE As String = "Value"
        Friend Const ELEMENT_DEFAULT As String = "Default"
        Friend Const ELEMENT_CHOICES As String = "CHOICES"
        Friend Const ELEMENT_FIELD_REFERENCES As String = "FieldRefs"
        Friend Const ELEMENT_APPLICATION_SETTINGS As String = "Property"
        ' Field type kinds.
        Friend Const FIELDTYPE_KIND_CHOICE As String = "Choice"
        Friend Const FIELDTYPE_KIND_MULTICHOICE As String = "MultiChoice"
        Friend Const FIELDTYPE_KIND_RATING As String = "RatingCount"
        Friend Const FIELDTYPE_KIND_LOOKUP As String = "Lookup"
        Friend Const FIELDTYPE_KIND_LOOKUPMULTI As String = "LookupMulti"
        Friend Const FIELDTYPE_KIND_METADATA As String = "TaxonomyFieldType"
        Friend Const FIELDTYPE_KIND_TERMSET As String = "TaxonomyFieldType"
        Friend Const FIELDTYPE_KIND_MULTITERMSET As String = "TaxonomyFieldTypeMulti"
        Friend Const FIELDTYPE_KIND_ENTITY As String = "BusinessData"
        Friend Const FIELDTYPE_KIND_CUSTOM As String = "Custom"
        ' Document set content type id.
        Friend Const CointentTypeID_DoumentSet As String = "0x0120D520"
        ' XML namespaces and paths of the content type schema.
        Friend Const XML_NAMESPACE_DOCUMENT_126 As String = "http://schemas.microsoft.com/office/documentsets/metadata"
        Friend Const XML_NAMESPACE_X As String = "http://schemas.microsoft.com/sharepoint/events"
        Friend Const XML_NAMESPACE_PREFIX_X As String = "x"
        Friend Const XML_NAMESPACE_PREFIX_MS As String = "ms"
        Friend Const XML_XPATH_CONTENT_TYPE As String = "//ContentType"
        Friend Const XML_XPATH_DOCSET_METAINFO As String = "//ms:WelcomePageView"
        Friend Const XML_XPATH_CONTENT_TYPE_ID_SITE_GROUP As String = "//ms:SharedField"
        Friend Const XML_HASH_DELIMETER As String = "#"
        Friend Const LINQ_ROOT As String = "root"
        Friend Const LINQ_EMPTY_STRING As String = ""
        ' Log sources.
        Friend Const CLASS_TYPE_NAME_SPFiledInfo As String = "SPFieldInfo"
        Friend Const CLASS_TYPE_NAME_SPCONTENT_TYPEINFO As String = "SPContentTypeInfo"
        Friend Const Function_NAME_READ_BCS_ATTRIBUTE As String = "ReadBcsAttribute"
        Friend Const Function_NAME_GET_DEFAULT_DOCUMENTS As String = "GetDefaultDocuments"
        Friend Const FUNCTION_NAME_GET_PARENT_CONTENT_TYPE_ID As String = "GetParentContentTypeId"
        Friend Const ERROR_CODE_INVALID_VALUE As String = "Invalid value"
    End Class
End Namespace
