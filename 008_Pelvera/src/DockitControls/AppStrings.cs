namespace DockitControls
{
    /// <summary>
    /// Texts and icon paths of the mapping page's menu. No icon path data is among the sources:
    /// every icon is the same plain square.
    /// </summary>
    internal static class AppStrings
    {
        // The first tile opens the column mapping view (ItemPage's first kind).
        internal const string ReportsMenuText = "Column Mapping";
        internal const string UsersMenuText = "User Mapping";
        internal const string DomainMenuText = "Domain Mapping";
        internal const string PermissionsMenuText = "Permission Mapping";
        internal const string RenamingMenuText = "Renaming Rules";
        internal const string SiteListMenuText = "Site and List Templates";
        internal const string TemplatesMenuText = "Templates";

        private const string Square = "M0,0 L16,0 16,16 0,16 Z";
        internal const string AboutGeometry = Square;
        internal const string ActiveSyncGeometry = Square;
        internal const string ComplianceGeometry = Square;
        internal const string DomainGeometry = Square;
        internal const string ImpersonationGeometry = Square;
        internal const string MailboxOptionsGeometry = Square;
        internal const string MessagingGeometry = Square;
        internal const string MigrationGeometry = Square;
        internal const string OfficeGeometry = Square;
        internal const string PermissionGeometry = Square;
        internal const string PermissionNewGeometry = Square;
        internal const string ProvisionGeometry = Square;
        internal const string RenamingGeometry = Square;
        internal const string ReportsGeometry = Square;
        internal const string SettingsGeometry = Square;
        internal const string SiteListGeometry = Square;
        internal const string Temp1Geometry = Square;
        internal const string Temp2Geometry = Square;
        internal const string Temp3Geometry = Square;
        internal const string UserGeometry = Square;
        internal const string UserGroupGeometry = Square;
        internal const string UserMappingGeometry = Square;
    }
}
