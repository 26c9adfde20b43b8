namespace DockitControls
{
    /// <summary>Names, folders, default values and characters of the mapping pages.</summary>
    internal static class SharedConstants
    {
        internal const string DockitSettings = "DockitSettings";
        internal const string LocalTemplates = "Local Templates";
        internal const string Default = "Default";
        internal const string DefaultSettings = "DefaultSettings";
        internal const string DefaultProfileName = "Default";
        internal const string ContentMappingProfileName = "ContentMapping";
        internal const string TemplatePathData = "M0,0 L10,0 10,10 0,10 Z";
        internal const string xml = ".xml";
        internal const string XmlEntension = ".XML";

        internal const string ContentMappingsTitle = "Content Mappings";
        internal const string ColumnMappingsTitle = "Column Mappings";
        internal const string PermissionMappingsTitle = "Permission Mappings";
        internal const string ValueMappingsTitle = "Value Mappings";
        internal const string RenamingMappingsTitle = "Renaming Rules";
        internal const string ReferenceMappingsTitle = "Site and List Templates";

        internal const string SettingsTemplates = "\\SettingsTemplates";
        internal const string ContentMappingSubFolderName = "\\ContentMapping";
        internal const string ContentMappingSubFolderName365 = "\\ContentMapping365";
        internal const string ColumnMappingSubFolderName = "\\ColumnMapping";
        internal const string ColumnMappingSubFolderName365 = "\\ColumnMapping365";
        internal const string PermissionMappingSubFolderName = "\\PermissionMapping";
        internal const string PermissionMappingSubFolderName365 = "\\PermissionMapping365";
        internal const string SiteListMappingsSubFolderName = "\\SiteListMapping";
        internal const string SiteListMappingsSubFolderName365 = "\\SiteListMapping365";
        internal const string XplicaContentMappingFolderName = "\\XPlica\\ContentMapping";
        internal const string XplicaContentMappingSubFolderName = "\\XPlica\\ContentMapping";
        internal const string XplicaContentMappingSubFolderName365 = "\\XPlica\\ContentMapping365";
        internal const string XplicaColumnMappingSubFolderName = "\\XPlica\\ColumnMapping";
        internal const string XplicaColumnMappingSubFolderName365 = "\\XPlica\\ColumnMapping365";
        internal const string XplicaPermissionMappingSubFolderName = "\\XPlica\\PermissionMapping";
        internal const string XplicaPermissionMappingSubFolderName365 = "\\XPlica\\PermissionMapping365";
        internal const string XplicaSettingsDefaultTemplateName365 = "\\XPlica\\DefaultTemplate365";
        internal const string XplicaSettingsUnMappedTemplateName = "XPlica\\UnMappedTemplate";

        internal const string DockitIDSettingName = "DockitIDSettings";
        internal const string DockitID = "DockitID";
        internal const string FileProperties = "File Properties";
        internal const string FileCreatedDate = "Created";
        internal const string FileModifiedDate = "Modified";
        internal const string FileCreatedBy = "Created By";
        internal const string FileModifiedBy = "Modified By";
        internal const string FileContentType = "Content Type";
        internal const string FileCheckInComments = "Check In Comments";
        internal const string FileCreatedDateInformation = "File created date";
        internal const string FileModifiedInformation = "File modified date";
        internal const string DiscussionBoardLastUpdatedDate = "Last Updated";
        internal const string OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne = "1900-01-01 00:00:00";

        internal const string LoadNavigationFailed = "LoadNavigation failed";
        internal const string LoadDefaultsFailed = "LoadDefaults failed";
        internal const string LoadDefaultCharacterMappingFailed = "LoadDefaultCharacterMapping failed";
        internal const string LoadDockitColumnDeafultsFailed = "LoadDockitColumnDefaults failed";
        internal const string LoadXplicaColumnMappingDefaultsFailed = "LoadXplicaColumnMappingDefaults failed";
        internal const string LoadTemplatesFailed = "LoadTemplates failed";
        internal const string LoadO365TemplatesFailed = "LoadO365Templates failed";
        internal const string LbxMenuSelectionChangedFailed = "LbxMenu_SelectionChanged failed";

        internal const string BlankSpace = "";
        internal const string Space = " ";
        internal const string BackSlash = "\\";
        internal const string ForwardSlash = "/";
        internal const string Tilde = "~";
        internal const string Hash = "#";
        internal const string Percentage = "%";
        internal const string Ampersand = "&";
        internal const string Star = "*";
        internal const string Colon = ":";
        internal const string SemiColon = ";";
        internal const string Comma = ",";
        internal const string Period = ".";
        internal const string Plus = "+";
        internal const string Pipe = "|";
        internal const string Underscore = "_";
        internal const string At = "@";
        internal const string Quotation = "\"";
        internal const string QuestionSymbol = "?";
        internal const string LessThan = "<";
        internal const string GreaterThan = ">";
        internal const string LeftBracket = "[";
        internal const string RightBracket = "]";
        internal const string LeftCurlyBarace = "{";
        internal const string RightCurlyBarace = "}";
        internal const string SpecialCharacter1 = "!";
        internal const string SpecialCharacter2 = "$";
        internal const string SpecialCharacter3 = "^";
        internal const string SpecialCharacter4 = "'";
        internal const string SpecialCharacter5 = "=";
        internal const string SpecialCharacter6 = "(";
        internal const string SpecialCharacter7 = ")";
        internal const string SpecialCharacter8 = "`";
        internal const string InvalidCharacter1 = "\t";
        internal const string InvalidCharacter2 = "..";
        internal const string InvalidCharacter3 = "_vti_";
        internal const string InvalidCharacter4 = ".files";
        internal const string InvalidCharacter5 = "_files";
        internal const string InvalidCharacter6 = "-Dateien";
        internal const string InvalidCharacter7 = "_fichiers";
        internal const string InvalidCharacter8 = "_bestanden";
        internal const string InvalidCharacter9 = "_file";
        internal const string InvalidCharacter10 = "_archivos";
        internal const string InvalidCharacter11 = "-filer";
        internal const string InvalidCharacter12 = "_tiedostot";
        internal const string InvalidCharacter13 = "_pliki";
        internal const string InvalidCharacter14 = "_soubory";
        internal const string InvalidCharacter15 = "_elemei";
    }

    /// <summary>The product name the mapping views log under.</summary>
    internal static class AppConstants
    {
        internal const string ProductName = "DockIT Migrator";
    }

    /// <summary>Where in the mapping views an error was logged.</summary>
    internal static class ExceptionLogLocations
    {
        internal const string MappingCollection_LoadTargetPermissions_FirstGroup = "MappingCollection.LoadTargetPermissions";
        internal const string SiteListTemplateView_Bd_MouseLeftButtonDown = "SiteListTemplateView.Bd_MouseLeftButtonDown";
        internal const string SiteListTemplateView_CollectionViewSourceRefresh = "SiteListTemplateView.CollectionViewSourceRefresh";
        internal const string SiteListTemplateView_Combotb_Click = "SiteListTemplateView.Combotb_Click";
        internal const string SiteListTemplateView_UserMappingListView_SelectionChanged = "SiteListTemplateView.UserMappingListView_SelectionChanged";
        internal const string SiteListTemplateView_targetItemBDR_MouseLeftButtonDown = "SiteListTemplateView.targetItemBDR_MouseLeftButtonDown";
        internal const string UniqueColumnValuesView_ComboTargetItemCheckBox_Click = "UniqueColumnValuesView.ComboTargetItemCheckBox_Click";
        internal const string UniqueColumnValuesView_SourceLoad_Click = "UniqueColumnValuesView.SourceLoad_Click";
        internal const string UniqueColumnValuesView_TargetLoad_Click = "UniqueColumnValuesView.TargetLoad_Click";
        internal const string UniqueColumnValuesView_grdMain_MouseLeftButtonDown = "UniqueColumnValuesView.grdMain_MouseLeftButtonDown";
        internal const string UniqueColumnValuesView_targetItemBDR_MouseLeftButtonDown = "UniqueColumnValuesView.targetItemBDR_MouseLeftButtonDown";
    }
}

namespace Pelvera.Dockit.Utilities
{
    /// <summary>Reserved mapping template names.</summary>
    public static class Constants
    {
        public const string NewMapping = "<New Mapping>";
        public const string DefaultMapping = "Default";
        public const string UnMapped = "UnMapped";
        public const string UnmappedWindowsUser = "Unmapped Windows User";
        public const string _ENTERTEMPLATENAME = "Please enter a template name.";
    }
}

namespace Pelvera.XPlica
{
    /// <summary>Names and messages of the mapping settings pages.</summary>
    public static class Constants
    {
        public const string message = "MappingSettings";
        public const string DEFAULT = "Default";
        public const string _MAPPINGSETTINGS = "Mapping Settings";
        public const string _MAPPINGMANAGERSETTINGS = "Mapping Manager Settings";
        public const string _CONTROLSMAPPINGSETTINGS = "Controls Mapping Settings";
        public const string _UNABLETODELETETHINGDEFAULT = "Unable to delete ";
        public const string _THINGDEFAULTMAPPINGBYDEFAULT = ": the default mapping is used by default.";
    }
}
