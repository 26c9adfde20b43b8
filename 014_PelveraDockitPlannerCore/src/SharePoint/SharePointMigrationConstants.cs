namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    // The encoded string table behind these getters is not part of these sources. Each getter
    // the planner files call is declared so that they compile; none is decoded, so each returns
    // an empty string.
    internal static class SharePointMigrationConstants
    {
        internal static string ActionField() => string.Empty;
        internal static string CategoryField() => string.Empty;
        internal static string ContentIndexField() => string.Empty;
        internal static string DefaultSettingsFolderPath() => string.Empty;
        internal static string DependencySeparator() => string.Empty;
        internal static string EntityElementName() => string.Empty;
        internal static string EntityTypeAttribute() => string.Empty;
        internal static string FeatureDependenciesColumn() => string.Empty;
        internal static string FeatureDisplayNameColumn() => string.Empty;
        internal static string FeatureHiddenColumn() => string.Empty;
        internal static string FeatureIdColumn() => string.Empty;
        internal static string FeatureIdFilterFormat() => string.Empty;
        internal static string FeatureNotFoundMessage() => string.Empty;
        internal static string FeatureReaderLogSource() => string.Empty;
        internal static string FeatureScopeColumn() => string.Empty;
        internal static string FileTypeValue() => string.Empty;
        internal static string FolderTypeValue() => string.Empty;
        internal static string GetDependentFeaturesError() => string.Empty;
        internal static string GetFeatureDisplayNameError() => string.Empty;
        internal static string HiddenTrueValue() => string.Empty;
        internal static string IsFolderField() => string.Empty;
        internal static string ItemIdAttribute() => string.Empty;
        internal static string ItemIdField() => string.Empty;
        internal static string ItemNameField() => string.Empty;
        internal static string ItemRelativeUrlField() => string.Empty;
        internal static string ItemSizeField() => string.Empty;
        internal static string ListIdField() => string.Empty;
        internal static string ListTitleField() => string.Empty;
        internal static string MountFeaturesError() => string.Empty;
        internal static string PackageIndexField() => string.Empty;
        internal static string PreValidationItemNameField() => string.Empty;
        internal static string RemarksField() => string.Empty;
        internal static string SerializerArgumentName() => string.Empty;
        internal static string SetFamilyInfoError() => string.Empty;
        internal static string SharePoint2007FeaturesFile() => string.Empty;
        internal static string SharePoint2010FeaturesFile() => string.Empty;
        internal static string SharePoint2013FeaturesFile() => string.Empty;
        internal static string SharePoint2016FeaturesFile() => string.Empty;
        internal static string SiteScopeValue() => string.Empty;
        internal static string SourceIndexField() => string.Empty;
        internal static string SourcePathField() => string.Empty;
        internal static string StateField() => string.Empty;
        internal static string TargetPathField() => string.Empty;
        internal static string TraverseItemsError() => string.Empty;
        internal static string TraversorLogSource() => string.Empty;
        internal static string UrlAttribute() => string.Empty;
        internal static string UrlField() => string.Empty;
        internal static string WebIdField() => string.Empty;
        internal static string WebTitleField() => string.Empty;
    }
}
