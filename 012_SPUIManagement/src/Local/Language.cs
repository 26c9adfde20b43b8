namespace SPUIManagement.Local
{
    /// <summary>Texts, column names and file extensions of the metadata mapping page.</summary>
    public static class Language
    {
        public const string ALTERNATEFIELD = "ALTERNATEFIELD";
        public const string CONTENTTYPE = "CONTENTTYPE";
        public const string CREATED = "CREATED";
        public const string Contribute = "Contribute";
        public const string DISCUSSIONBYLASTUPDATEDDATE = "DISCUSSIONBYLASTUPDATEDDATE";
        public const string DOUBLEBACKSLASH = "\\";
        public const string EXCLAMATION = "EXCLAMATION";
        public const string FILENOTFOUND = "FILENOTFOUND";
        public const string FullControl = "Full Control";
        public const string INFORMATION = "INFORMATION";
        public const string INFORMATION_Message = "INFORMATION Message";
        public const string LOADMAPPINGFILE = "LOADMAPPINGFILE";
        public const string LOAD_COLUMN_MAPPING_TEMPLATES = "LOAD COLUMN MAPPING TEMPLATES";
        public const string LOAD_MAPPING_TEMPLATE = "LOAD MAPPING TEMPLATE";
        public const string LOAD_TEMPLATES = "LOAD TEMPLATES";
        public const string MAPPING = "MAPPING";
        public const string MFILECREATEDBY = "MFILECREATEDBY";
        public const string MFILEMODIFIEDBY = "MFILEMODIFIEDBY";
        public const string MFILEModified = "MFILEModified";
        public const string NONE = "None";
        public const string Owner = "Owner";
        public const string Read = "Read";
        public const string ReadListName = "Read List Name";
        public const string ReadSite = "Read Site";
        public const string VMO = "VMO";
        public const string Write = "Write";
        public const string XMLFILEEXTENTION = ".xml";
        public const string defaultBookmarksValue = "default Bookmarks Value";
        public const string defaultColumnMappingSettingsValue = "default Column Mapping Settings Value";
        public const string dockIt = "DocKIT";
        public const string userInfo = "user Info";
        public const string validateUserMapping = "validate User Mapping";
        public const string validateUserName = "validate User Name";
    }
}
