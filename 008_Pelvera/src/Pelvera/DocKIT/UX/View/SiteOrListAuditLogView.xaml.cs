/*
 * Code-behind for a list showing site or list audit log items. DisplayGridView applies a style and
 * a GridView from resources and then calls SetResultGrouping. That method first clears any
 * grouping and then adds a group container style and a property group description to the audit
 * collection view source. The view source's filter accepts every item.
 */
using System;
using System.Windows.Controls;
using System.Windows.Data;
using Pelvera.DocKIT.Core;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for SiteOrListAuditLogView.xaml
    /// </summary>
    public partial class SiteOrListAuditLogView : UserControl
    {
        public SiteOrListAuditLogView()
        {
            InitializeComponent();
        }        

        private void ClearGrouping()
        {
            try
            {
                // The list's GroupStyle is cleared before the view source lookup, so the styles go
                // even if the view source cannot be found.
                SiteOrListAuditLogItemslView.GroupStyle.Clear();                
                CollectionViewSource auditViewSource = this.FindResource(AppConstants.AuditLogCollectionViewSource) as CollectionViewSource;
                if (auditViewSource == null)
                {
                    return;
                }
                auditViewSource.GroupDescriptions.Clear();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "SiteAuditLogPage.xaml.cs", "ClearGrouping", new[] { ex.Message });
            }
        }

        private void SetResultGrouping()
        {
            try
            {
                // Clearing first stops a second DisplayGridView call from stacking a duplicate
                // GroupStyle and group description.
                ClearGrouping();              
                GroupStyle groupStyle = new GroupStyle();
                groupStyle.ContainerStyle = this.FindResource(AppConstants.SiteAuditLogGrouping) as System.Windows.Style;
                SiteOrListAuditLogItemslView.GroupStyle.Add(groupStyle);

                CollectionViewSource auditViewSource = this.FindResource(AppConstants.AuditLogCollectionViewSource) as CollectionViewSource;
                if (auditViewSource == null)
                {
                    return;
                }
                // Items are grouped by the property named in
                // AppConstants.CurrentScanModeTitleType, each group shown with the
                // SiteAuditLogGrouping container style.
                PropertyGroupDescription groupDescription = new PropertyGroupDescription(AppConstants.CurrentScanModeTitleType);
                auditViewSource.GroupDescriptions.Add(groupDescription);                             
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "SiteAuditLogPage.xaml.cs", "SetResultGrouping", new[] { ex.Message });
            }
        }        

        public void DisplayGridView()
        {
            try
            {                
                // TryFindResource gives null for a missing style, which leaves the list unstyled.
                // The FindResource call for the GridView throws instead, which is logged, and then
                // no grouping is set.
                SiteOrListAuditLogItemslView.Style = this.TryFindResource(AppConstants.ListViewSiteAuditLogItemsStyle) as System.Windows.Style;
                SiteOrListAuditLogItemslView.View = this.FindResource(AppConstants.SiteAuditLogGridView) as System.Windows.Controls.GridView;
                SetResultGrouping();                
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(System.Guid.Empty, "SiteAuditLogPage.xaml.cs", "Load", new[] { ex.Message });
            }
        }

        private void OnAuditLogCollectionViewSourcefilter(object sender, System.Windows.Data.FilterEventArgs e)
        {
            // Every audit item passes the filter, so the view always shows the full collection.
            e.Accepted = true;
        }
    }
}
