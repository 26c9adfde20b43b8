/*
 * Code-behind for the job-history summary strip that switches fixed control widths when the button
 * grid changes size. When the grid is narrower than 1000 the compact widths apply, otherwise the
 * normal ones. Failures while setting widths are logged, not rethrown.
 */
namespace Pelvera.DocKIT.UX.View
{
    using System;
    using Pelvera.DocKIT.Core.Logging;
    using System.Windows;
    using System.Windows.Controls;

    /// <summary>
    /// Interaction logic for SPOJobHistorySummaryView.xaml
    /// </summary>
    public partial class SPOJobHistorySummaryView : UserControl
    {
        public SPOJobHistorySummaryView()        
        {
            this.InitializeComponent();
         }
        /// <summary>
        /// Resize Grid Changes
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event</param>
        private void ButtonResizeGrid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Does nothing while the named grid field is null.
            if (this.ButtonResizeGrid != null)
            {
                // For example, an ActualWidth of 980 takes the small layout and 1200 takes the
                // normal one; exactly 1000 counts as normal.
                if (this.ButtonResizeGrid.ActualWidth < 1000)
                {
                    this.ButtonResizeGridSmallWidthChanges();
                }
                else
                {
                    this.ButtonResizeGridFullWidthChanges();
                }
            }
        }
        /// <summary>
        /// Normal Width
        /// </summary>
        private void ButtonResizeGridFullWidthChanges()
        {
            try
            {
                // The normal layout uses 250 and 420 for the two borders and 200 or 250 for the
                // six tooltip controls. It is the wider counterpart of the small layout.
                this.SelectedSiteContainTooltipBorder.Width = 250;
                this.SelectedSiteModelBorder.Width = 420;
                this.QueryMigratedSiteTooltip.Width = 200;
                this.QueryMigratedSiteContainTooltip.Width = 200;
                this.QueryMigratedConfigTooltip.Width = 200;
                this.QueryMigratedContainTooltip.Width = 250;
                this.QueryMigratedListTooltip.Width = 250;
                this.QueryMigratedWebPartTooltip.Width = 250;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.ButtonSummaryView, DHConstants.ButtonResizeGridFullWidthChanges, ex.Message);
            }
        }
        /// <summary>
        /// Small Width
        /// </summary>
        private void ButtonResizeGridSmallWidthChanges()
        {
            try
            {
                // This border stays at 250 in both layouts; only the model border and the six
                // tooltips shrink, for example 200 to 150 for the site-contain tooltip.
                this.SelectedSiteContainTooltipBorder.Width = 250;
                this.SelectedSiteModelBorder.Width = 400;
                this.QueryMigratedSiteTooltip.Width = 170;
                this.QueryMigratedSiteContainTooltip.Width = 150;
                this.QueryMigratedConfigTooltip.Width = 150;
                this.QueryMigratedContainTooltip.Width = 170;
                this.QueryMigratedListTooltip.Width = 170;
                this.QueryMigratedWebPartTooltip.Width = 170;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.ButtonSummaryView, DHConstants.ButtonResizeGridSmallWidthChanges, ex.Message);
            }
        }
    }
}
