namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Field schema attributes, REST field properties with their XPath, field types and the
    /// internal names of the standard columns, as a field cache reads them.
    /// </summary>
    public static class SPConstants
    {
        // Field schema XML (SchemaXml, and the Property elements of its Customization).
        public const string ATTRIBUTE_ID = "ID";
        public const string ATTRIBUTE_NAME = "Name";
        public const string ATTRIBUTE_INTERNALNAME = "Name";
        public const string ATTRIBUTE_DISPLAYNAME = "DisplayName";
        public const string ATTRIBUTE_TYPE = "Type";
        public const string ATTRIBUTE_SOURCEID = "SourceID";
        public const string ATTRIBUTE_FROMBASETYPE = "FromBaseType";
        public const string ATTRIBUTE_GROUP = "Group";
        public const string ATTRIBUTE_HIDDEN = "Hidden";
        public const string ATTRIBUTE_READONLY = "ReadOnly";
        public const string ATTRIBUTE_REQUIRED = "Required";
        public const string ATTRIBUTE_FILLIN = "FillInChoice";
        public const string ATTRIBUTE_FILLINCHOICE = "CreateValuesInEditForm";
        public const string ATTRIBUTE_LOOKUPLIST = "List";
        public const string ATTRIBUTE_LOOKUPFIELD = "ShowField";
        public const string ATTRIBUTE_SSPID = "SspId";
        public const string ATTRIBUTE_TERMSETID = "TermSetId";
        public const string ATTRIBUTE_VALUE = "Value";
        public const string ATTRIBUTE_LOB_NAME = "EntityName";
        public const string ATTRIBUTE_LOB_NAMESPACE = "EntityNamespace";
        public const string ATTRIBUTE_LOB_FIELD = "BdcField";
        public const string ATTRIBUTE_SECONDARY = "SecondaryFieldWssStaticNames";
        public const string CONTAINER_ELEMENT_DEFAULT = "Default";
        public const string CONTAINER_ELEMENT_CUSTOMIZATION = "Property";
        public const string SOURCE_ID_ROOT_WEB = "http://schemas.microsoft.com/sharepoint/v3";
        public const string LOOKUPLIST_SELF = "Self";
        public const string LOOKUPFIELD_ID = "ID";

        // Field types.
        public const string FIELDTYPE_CALCULATED = "Calculated";
        public const string FIELDTYPE_LOOKUP = "Lookup";
        public const string FIELDTYPE_LOOKUPMULTI = "LookupMulti";
        public const string FIELDTYPE_DEPENDANTLOOKUP = "DependentLookup";
        public const string FIELDTYPE_LOB = "BusinessData";
        public const string FIELDTYPE_MANAGEDMETADATA = "TaxonomyFieldType";
        public const string FIELDTYPE_TAXONOMYFIELD = "TaxonomyFieldType";
        public const string FIELDTYPE_MULTIVALUETAXONOMYFIELD = "TaxonomyFieldTypeMulti";
        public const string FIELD_ENTERPRISEKEYWORD = "TaxKeyword";

        // REST field properties, and their XPath from a field's properties node.
        public const string REST__FIELDTYPE_LOOKUP = "Lookup";
        public const string REST__PROPERTY__ID = "Id";
        public const string REST__PROPERTY__INTERNALNAME = "InternalName";
        public const string REST__PROPERTY__DISPLAYNAME = "Title";
        public const string REST__PROPERTY__TYPEASSTRING = "TypeAsString";
        public const string REST__PROPERTY__FIELDTYPEKIND = "FieldTypeKind";
        public const string REST__PROPERTY__READONLYFIELD = "ReadOnlyField";
        public const string REST__PROPERTY__SCOPE = "Scope";
        public const string REST__PROPERTY__LOOKUPLIST = "LookupList";
        public const string REST__PROPERTY__LOOKUPFIELD = "LookupField";
        public const string REST__PROPERTY__LOOKUPWEBID = "LookupWebId";
        public const string REST__XPATH__ID = "d:Id";
        public const string REST__XPATH__INTERNALNAME = "d:InternalName";
        public const string REST__XPATH__DISPLAYNAME = "d:Title";
        public const string REST__XPATH__TYPEASSTRING = "d:TypeAsString";
        public const string REST__XPATH__FIELDTYPEKIND = "d:FieldTypeKind";
        public const string REST__XPATH__FROMBASETYPE = "d:FromBaseType";
        public const string REST__XPATH__READONLYFIELD = "d:ReadOnlyField";
        public const string REST__XPATH__HIDDEN = "d:Hidden";
        public const string REST__XPATH__REQUIRED = "d:Required";
        public const string REST__XPATH__GROUP = "d:Group";
        public const string REST__XPATH__DEFAULTVALUE = "d:DefaultValue";
        public const string REST__XPATH__SCOPE = "d:Scope";
        public const string REST__XPATH__LOOKUPLIST = "d:LookupList";
        public const string REST__XPATH__LOOKUPFIELD = "d:LookupField";
        public const string REST__XPATH__LOOKUPWEBID = "d:LookupWebId";
        public const string REST__XPATH__ALLOWMULTIVALUE = "d:AllowMultipleValues";
        public const string REST__XPATH__TERMSETID = "d:TermSetId";
        public const string REST__XPATH__TERMSTOREID = "d:SspId";
        public const string XPATH__ELEMENT__CHOICES = "d:Choices";
        public const string XPATH__ELEMENT__CHOICE = "d:element";
        public const string XPATH__ATTRIBUTE__FILLIN = "d:FillInChoice";
        public const string XPATH__ELEMENT__FILLIN = "d:CreateValuesInEditForm";
        public const string XPATH__ELEMENT__ISKEYWORD = "d:IsKeyword";
        public const string XPATH__ATTRIBUTE__ISKEYWORD = "IsKeyword";
        public const string XPATH__ELEMENT__RELATED = "d:TextField";
        public const string XPATH__ATTRIBUTE__RELATED = "TextField";
        public const string XPATH__ELEMENT__DISPLAYNAME = "d:SchemaXml";

        // Internal names of the standard columns, and the names their values carry in versions.
        public const string Attachments = "Attachments";
        public const string Author = "Author";
        public const string ContentType = "ContentType";
        public const string Created = "Created";
        public const string CreatedBy = "Created_x0020_By";
        public const string Date = "Created_x0020_Date";
        public const string DocIcon = "DocIcon";
        public const string Editor = "Editor";
        public const string FileLeafRef = "FileLeafRef";
        public const string FileRef = "FileRef";
        public const string ID = "ID";
        public const string ID2 = "_ID";
        public const string LinkFilename = "LinkFilename";
        public const string Modified = "Modified";
        public const string ModifiedBy = "Modified_x0020_By";
        public const string ModifiedByUser = "_ModerationComments";
        public const string ModifiedTime = "Last_x0020_Modified";
        public const string OriginalLocation = "_OriginalLocation";
        public const string ProgId = "ProgId";
        public const string TaskItemType = "TaskType";
        public const string Title = "Title";
        public const string Type = "FSObjType";
        public const string VERSION_ATTACHMENTS = "Attachments";
        public const string VERSION_AUTHOR = "Author";
        public const string VERSION_CREATED = "Created";
        public const string VERSION_DOCICON = "DocIcon";
        public const string VERSION_FILELEAFREF = "FileLeafRef";
        public const string VERSION_FILEREF = "FileRef";
        public const string VERSION_ID = "ID";
        public const string VERSION_MODIFIED = "Modified";
        public const string VERSION_MODIFIEDBY = "Editor";
        public const string VERSION_MODIFIEDTIME = "Modified";
        public const string VERSION_ORIGINALLOCATION = "_OriginalLocation";
        public const string VERSION_PROGID = "ProgId";
        public const string VERSION_TITLE = "Title";
        public const string VERSION_TYPE = "FSObjType";

        public const string ToStringFormat = "{0} ({1}, {2})";
        public const string LOG_CATEGORY = "SPFieldCache";
        public const string LOG_ACTION = "Mount";
        public const string LOG_ACTION__SOMETHING_ELSE = "Read";
    }
}
