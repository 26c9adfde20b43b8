 
namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// A single filter call receives all nine log categories at once, each as an include flag.
    /// </summary>
    public interface ILogActions
    {
        /// <summary>Applies the filter.</summary>
        /// <param name="includeContent">if set to <c>true</c> [include content].</param>
        /// <param name="includePermissions">if set to <c>true</c> [include permissions].</param>
        /// <param name="includeFeatures">if set to <c>true</c> [include features].</param>
        /// <param name="includeAlerts">if set to <c>true</c> [include alerts].</param>
        /// <param name="includeWebparts">if set to <c>true</c> [include webparts].</param>
        /// <param name="includeWorkflows">if set to <c>true</c> [include workflows].</param>
        /// <param name="includeColumns">if set to <c>true</c> [include columns].</param>
        /// <param name="includeContentTypes">if set to <c>true</c> [include content types].</param>
        /// <param name="includeViews">if set to <c>true</c> [include views].</param>
        void ApplyFilter(bool includeContent, bool includePermissions, bool includeFeatures, bool includeAlerts, bool includeWebparts, bool includeWorkflows, bool includeColumns, bool includeContentTypes, bool includeViews);
    }
}
