namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>Names and messages of the NTFS permission reader.</summary>
    internal static class Localization
    {
        internal const string FailedGetPermissions = "Failed to get permissions";
        internal const string ItemNotHaveRights = "The item has no access rights: ";
        internal const string UserGroupNotFound = "The user or group {0} was not found.";
        internal const string RootPath = "WinNT:";
        internal const string Domain = "Domain";
        internal const string UNC = @"\\";
    }

    /// <summary>
    /// A hidden string table whose class is not among the sources: its accessor is declared so its
    /// callers compile and answers an empty string; nothing is decoded.
    /// </summary>
    internal static class Text
    {
        internal static class lnyz
        {
            internal static string mkyz(int offset, int length) { return string.Empty; }
        }
    }

    /// <summary>Names a property from an expression, for change notifications.</summary>
    internal static class PropertyNameHelper
    {
        internal static string GetPropertyName<T, TValue>(System.Linq.Expressions.Expression<System.Func<T, TValue>> property)
        {
            return ((System.Linq.Expressions.MemberExpression)property.Body).Member.Name;
        }
    }

    /// <summary>
    /// The column mapping screen's hidden string table, whose class and data are not among the
    /// sources: each accessor it calls is declared so its callers compile and answers an empty
    /// string; nothing is decoded.
    /// </summary>
    internal static class StringTable
    {
        internal static string ActivePanelState() { return string.Empty; }
        internal static string AddDefaultMetadataColumnsLogName() { return string.Empty; }
        internal static string AddNewRowLogName() { return string.Empty; }
        internal static string CheckDuplicatesLogName() { return string.Empty; }
        internal static string CheckInCommentsColumn() { return string.Empty; }
        internal static string ClassLogName() { return string.Empty; }
        internal static string DefaultColumnValueType() { return string.Empty; }
        internal static string DefaultSelectedItemValue() { return string.Empty; }
        internal static string DefaultTemplateName() { return string.Empty; }
        internal static string DeleteItemLogName() { return string.Empty; }
        internal static string DestinationDefaultValueType() { return string.Empty; }
        internal static string DiscussionBoardLastUpdatedDateColumn() { return string.Empty; }
        internal static string DuplicateTargetColumnMessage() { return string.Empty; }
        internal static string EmptyTargetColumnMessage() { return string.Empty; }
        internal static string ExcludedMetadataColumnName() { return string.Empty; }
        internal static string FileContentTypeColumn() { return string.Empty; }
        internal static string FileCreatedByColumn() { return string.Empty; }
        internal static string FileCreatedDateColumn() { return string.Empty; }
        internal static string FileModifiedByColumn() { return string.Empty; }
        internal static string FileModifiedDateColumn() { return string.Empty; }
        internal static string FileNameColumn() { return string.Empty; }
        internal static string FilePropertiesCategory() { return string.Empty; }
        internal static string FilePropertiesPanelName() { return string.Empty; }
        internal static string FilePropertiesSource() { return string.Empty; }
        internal static string FolderContentTypeColumn() { return string.Empty; }
        internal static string FolderCreatedByColumn() { return string.Empty; }
        internal static string FolderCreatedDateColumn() { return string.Empty; }
        internal static string FolderModifiedByColumn() { return string.Empty; }
        internal static string FolderModifiedDateColumn() { return string.Empty; }
        internal static string FolderNameColumn() { return string.Empty; }
        internal static string FunctionValueType() { return string.Empty; }
        internal static string IsRefreshEnabledPropertyName() { return string.Empty; }
        internal static string LoadColumnMappingLogName() { return string.Empty; }
        internal static string LoadDefaultColumnsLogName() { return string.Empty; }
        internal static string LoadMetadataColumnsLogName() { return string.Empty; }
        internal static string MappingFileColumnsPropertyName() { return string.Empty; }
        internal static string MetadataFileCategory() { return string.Empty; }
        internal static string MetadataFileSource() { return string.Empty; }
        internal static string MetadataFileTableColumnsPropertyName() { return string.Empty; }
        internal static string MetadataFileValueType() { return string.Empty; }
        internal static string MetadataTableColumnsPropertyName() { return string.Empty; }
        internal static string ModuleLogName() { return string.Empty; }
        internal static string NewRowAlternateValue() { return string.Empty; }
        internal static string RefreshChildrenLogName() { return string.Empty; }
        internal static string RunTimeFilePropertiesCategory() { return string.Empty; }
        internal static string SaPropertyName() { return string.Empty; }
        internal static string SelectNextItemLogName() { return string.Empty; }
        internal static string SelectedColumnMappingItemPropertyName() { return string.Empty; }
        internal static string SelectedItemMarker() { return string.Empty; }
        internal static string SpecificValueType() { return string.Empty; }
    }
}
