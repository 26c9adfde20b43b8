namespace Pelvera.DocKIT.Core
{
    /// <summary>Resource keys of the audit log view of a run's site or list, and the property its entries are grouped by.</summary>
    public static partial class AppConstants
    {
        public const string AuditLogCollectionViewSource = "AuditLogCollectionViewSource";
        public const string SiteAuditLogGrouping = "SiteAuditLogGrouping";
        public const string ListViewSiteAuditLogItemsStyle = "ListViewSiteAuditLogItemsStyle";
        public const string SiteAuditLogGridView = "SiteAuditLogGridView";
        public const string CurrentScanModeTitleType = "Category";
    }
}
