/*
 * Code-behind for a tab strip of six bordered tabs that summarise one migrated site in the job
 * history. Each tab click does two things. ApplySelectedBackGround finds the main window's
 * MainPage and, when its history canvas holds a UsersHistoryView, calls that view's Bind method
 * for the tab. ResetPanels puts every tab border back on the default style so the clicked Border
 * can take the selected style. DisplayAuditLogsDetails replaces the MainPage loader panel's
 * content with a new audit-log grid, fed by filters over the UsersHistoryViewModel audit items.
 * Exceptions are caught and written to the active log writer rather than rethrown.
 */
namespace Pelvera.DocKIT.UX.View
{
    using System;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using Pelvera.DocKIT.Core.Logging;
    using Pelvera.DocKIT.UX.Model;
    using Pelvera.DocKIT.UX.ViewModel;
    using DockitMigrator;
    using System.Collections.Generic;

    /// <summary>
    /// Interaction logic for SPOJobHistorySiteSummaryView.xaml
    /// </summary>
    public partial class SPOJobHistorySiteSummaryView : UserControl
    {
        public SPOJobHistorySiteSummaryView()
        {
            this.InitializeComponent();
        }
        /// <summary>
        /// Display site columns when the column tab is clicked
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event</param>
        private void QueryMigratedColumnTooltip_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Here the borders are reset before the Bind call, while the other tab handlers bind
            // first. ApplySelectedBackGround never touches styles, so either order leaves all six
            // borders on the default style except the sender.
            this.ResetPanels();
            this.ApplySelectedBackGround(DHConstants.ColumnText);
            Border menuItem = sender as Border;
            if (menuItem != null)
            {
                // Style is cleared first and then set from the resource lookup. If TryFindResource
                // finds no such key, the as-cast yields null and the border is left with no
                // explicit style.
                menuItem.Style = null;
                menuItem.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfigurationSelected) as System.Windows.Style;
            }
        }
        private void QueryMigratedColumnTooltips()
        {
            try
            {
                var vm = this.DataContext as UsersHistoryViewModel;

                if (vm != null)
                {
                    // Keeps only entries whose Action text contains the column-creation marker,
                    // copied into a new list. An entry with a null Action throws inside Where, and
                    // the catch below logs it, so no grid is shown.
                    List<SiteOrListAuditLogModel> orderedSource = vm._auditLogItems.Where(u => u.Action.Contains(DHConstants.ColumnCreation)).ToList();
                    // The third argument becomes the grid's HeaderTitle, so the constant passed
                    // here is what the user sees as the table title.
                    DisplayAuditLogsDetails(orderedSource, vm, DHConstants.ColumnText);
                }
            }
            catch (Exception ex)
            {
                // A fresh Guid is generated for each logged failure, so separate failures are not
                // correlated in the log.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DHConstants.QueryMigratedGeneral, DHConstants.QueryMigratedColumnTooltips, ex.Message);
            }
        }

        private void QueryMigratedContentTypesTooltips()
        {
            try
            {
                var vm = this.DataContext as UsersHistoryViewModel;

                if (vm != null)
                {
                    // Same filter as the column case but matching the content-type-creation
                    // marker. The ContentTypes constant becomes the grid title.
                    List<SiteOrListAuditLogModel> orderedSource = vm._auditLogItems.Where(u => u.Action.Contains(DHConstants.ContentTypeCreation)).ToList();
                    DisplayAuditLogsDetails(orderedSource, vm, DHConstants.ContentTypes);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DHConstants.QueryMigratedGeneral,DHConstants.QueryMigratedContentTypesTooltips, ex.Message);
            }
        }
        private void QueryMigratedSitePermissionsTooltips()
        {
            try
            {
                var vm = this.DataContext as UsersHistoryViewModel;

                if (vm != null)
                {
                    // Matches on the user-permission marker and titles the grid with the
                    // SitePermissions constant.
                    List<SiteOrListAuditLogModel> orderedSource = vm._auditLogItems.Where(u => u.Action.Contains(DHConstants.UserPersmission)).ToList();
                    DisplayAuditLogsDetails(orderedSource, vm, DHConstants.SitePermissions);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DHConstants.QueryMigratedGeneral, DHConstants.QueryMigratedSitePermissionsTooltip, ex.Message);
            }
        }

        private void QueryMigratedSiteFeaturesTooltips()
        {
            try
            {
                var vm = this.DataContext as UsersHistoryViewModel;

                if (vm != null)
                {
                    // Matches on the site-feature marker and titles the grid with the
                    // SiteFeaturesText constant.
                    List<SiteOrListAuditLogModel> orderedSource = vm._auditLogItems.Where(u => u.Action.Contains(DHConstants.SiteFeature)).ToList();
                    DisplayAuditLogsDetails(orderedSource, vm, DHConstants.SiteFeaturesText);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DHConstants.QueryMigratedGeneral, DHConstants.QueryMigratedSiteFeaturesTooltip, ex.Message);
            }
        }

        /// <summary>
        /// Builds a fresh SiteOrListAuditLogView with its own SiteOrListAuditLogViewModel each call
        /// and places it in the MainPage's loader panel. The header comes from the supplied view
        /// model's selected site title and the title from tabIndex. The rows come from
        /// orderedSource.
        /// </summary>
        private void DisplayAuditLogsDetails(List<SiteOrListAuditLogModel> orderedSource, UsersHistoryViewModel vm, string tabIndex)
        {
            try
            {
                // If the main window is not a MainWindow, or its navigation content is not a
                // MainPage, a NullReferenceException follows when it is used; it is caught and
                // logged below.
                MainPage jobHisotryView = (Application.Current.MainWindow as MainWindow).MainNavigation.Content as MainPage;
                UsersHistoryViewModel usersHistoryViewModel = vm;
                // Shows the job-history panel and collapses the viewer panel so the audit grid is
                // what is visible.
                jobHisotryView.jobHistoryPanel.Visibility = Visibility.Visible;
                jobHisotryView.jobHistoryViewerPanel.Visibility = Visibility.Collapsed;
                SiteOrListAuditLogView view = new SiteOrListAuditLogView();
                SiteOrListAuditLogViewModel tableVM = new SiteOrListAuditLogViewModel();
                // SelectedSiteInfo must be set on the view model. A null there throws here and is
                // logged, before any panel content is replaced.
                tableVM.Header = usersHistoryViewModel.SelectedSiteInfo.WebTitle;
                tableVM.HeaderTitle = tabIndex;
                view.DisplayGridView();
                
                view.DataContext = tableVM;
                // Clearing and then inserting at index 0 leaves the new audit view as the loader
                // panel's only child, replacing whatever grid a previous tab put there.
                if (jobHisotryView._scrolljHistorySitesLoader.Children.Count > 0)
                {
                    jobHisotryView._scrolljHistorySitesLoader.Children.Clear();
                }
                jobHisotryView._scrolljHistorySitesLoader.Children.Insert(0, view);
                // Rows are loaded only after the view is attached and its DataContext is set, so
                // the grid receives them through tableVM.
                tableVM.LoadByEntities(orderedSource);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DHConstants.QueryMigratedGeneral,DHConstants.DisplayAuditLogsDetails, ex.Message);
            }
        }

        private void QueryMigratedContentTypesTooltip_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Binds the content-types data first, then resets all tab borders and highlights the
            // clicked one.
            this.ApplySelectedBackGround(DHConstants.ContentTypesText);
            this.ResetPanels();
            Border menuItem = sender as Border;
            if (menuItem != null)
            {
                menuItem.Style = null;
                menuItem.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfigurationSelected) as System.Windows.Style;
            }
        }

        private void QueryMigratedSitePermissionsTooltip_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Binds the site-permissions data, then restyles the tabs the same way as the other
            // handlers.
            this.ApplySelectedBackGround(DHConstants.SitePermissionsText);
            this.ResetPanels();
            Border menuItem = sender as Border;
            if (menuItem != null)
            {
                menuItem.Style = null;
                menuItem.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfigurationSelected) as System.Windows.Style;
            }
        }

        private void QueryMigratedSiteFeaturesTooltip_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Binds the site-features data, then restyles the tabs the same way as the other
            // handlers.
            this.ApplySelectedBackGround(DHConstants.SiteFeaturesText);
            this.ResetPanels();
            Border menuItem = sender as Border;
            if (menuItem != null)
            {
                menuItem.Style = null;
                menuItem.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfigurationSelected) as System.Windows.Style;
            }
        }
       
        /// <summary>
        /// Despite its name, this changes no colours. It maps a tab constant to the matching Bind
        /// method on the UsersHistoryView currently shown in the MainPage's history canvas. The
        /// case labels need the DHConstants values to be compile-time constants.
        /// </summary>
        private void ApplySelectedBackGround(string tabIndex)
        {
            try
            {
                MainPage Mybtn = (Application.Current.MainWindow as MainWindow).MainNavigation.Content as MainPage;
                // When the canvas holds any other view, or no MainPage is found, nothing is bound
                // and no error is logged.
                if (Mybtn != null && Mybtn._scrolljHistoryViewerCanvas.Content is UsersHistoryView)
                {
                UsersHistoryView UserView = Mybtn._scrolljHistoryViewerCanvas.Content as UsersHistoryView;
                if (UserView != null)
                {
                    // A tabIndex matching none of the seven cases falls through silently without
                    // binding anything.
                    switch (tabIndex)
                    {
                        case DHConstants.ColumnText:
                            UserView.BindSiteColumns();
                            break;
                        case DHConstants.ContentTypesText:
                            UserView.BindSiteContentTypes();
                            break;
                        case DHConstants.SitePermissionsText:
                            UserView.BindSitePermissions();
                            break;
                        case DHConstants.SiteFeaturesText:
                            UserView.BindSiteFeatures();
                            break;
                        case DHConstants.UserAlertsText:
                            UserView.BindSiteUserAlerts();
                            break;
                        case DHConstants.WorkFlowText:
                            UserView.BindSiteWorkFlows();
                            break;
                        case DHConstants.WebPartText:
                            UserView.BindSiteWebPart();
                            break;
                        
                    }
                }
            }
            }
            catch (Exception ex)
            {
                // Logged with Guid.Empty, unlike the filter methods, which create a new Guid per
                // error.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.ButtonSummaryViewModel, DHConstants.ApplySelectedBackGround, ex.Message);

            }
        }
        /// <summary>
        /// Shows the site contents through UsersHistoryView.SiteContents when that view is on the
        /// canvas. It then resets all tab borders and marks the clicked Border as selected. The
        /// restyling happens even when no UsersHistoryView is present.
        /// </summary>
        private void WebPart_Click(object sender, MouseButtonEventArgs e)
        {
            try
            {
                MainPage Mybtn = (Application.Current.MainWindow as MainWindow).MainNavigation.Content as MainPage;
                if (Mybtn != null && Mybtn._scrolljHistoryViewerCanvas.Content is UsersHistoryView)
                {
                UsersHistoryView UserView = Mybtn._scrolljHistoryViewerCanvas.Content as UsersHistoryView;
                    if (UserView != null)
                {
                        UserView.SiteContents();
                    }
                }
                this.ResetPanels();
                Border menuItem = sender as Border;
                if (menuItem != null)
                {
                    menuItem.Style = null;
                    menuItem.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfigurationSelected) as System.Windows.Style;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.ButtonSummaryViewModel, DHConstants.QueryMigratedSiteContainTooltip_MouseLeftButtonDown, ex.Message);

            }
        }

        /// <summary>
        /// Samllscreen UI change 
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void ButtonResizeGrid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Skips the resize when the named grid field is still null, so no width change is
            // attempted before it is assigned.
            if (this.ButtonResizeGrid != null)
            {
                // The threshold is strict. An ActualWidth of 999.9 selects the 250-wide layout,
                // and exactly 1000 selects the 300-wide layout.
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
        /// this function is used for ui control small width screen
        /// </summary>
        private void ButtonResizeGridSmallWidthChanges()
        {
            try
            {
                // All six tab borders get the same narrow width, so the strip shrinks by 50 per
                // tab, 300 in total, against the full layout.
                this.QueryMigratedSiteContainTooltip.Width = 250;
                this.QueryMigratedColumnTooltip.Width = 250;
                this.QueryMigratedSiteFeaturesTooltip.Width = 250;
                this.QueryMigratedContentTypesTooltip.Width = 250;
                this.QueryMigratedSitePermissionsTooltip.Width = 250;
                this.QueryMigratedWorkFlowTooltip.Width = 250;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.ButtonSummaryViewModel, DHConstants.ButtonResizeGridSmallWidthChanges, ex.Message);
            }
        }

        /// <summary>
        /// function for changes while the fullwidth screen 
        /// </summary>
        private void ButtonResizeGridFullWidthChanges()
        {
            try
            {
                // Restores every tab border to 300, the wide counterpart of the 250 set for narrow
                // grids.
                this.QueryMigratedSiteContainTooltip.Width = 300;
                this.QueryMigratedColumnTooltip.Width = 300;
                this.QueryMigratedSiteFeaturesTooltip.Width = 300;
                this.QueryMigratedContentTypesTooltip.Width = 300;
                this.QueryMigratedSitePermissionsTooltip.Width = 300;
                this.QueryMigratedWorkFlowTooltip.Width = 300;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.ButtonSummaryViewModel, DHConstants.ButtonResizeGridFullWidthChanges, ex.Message);
            }
        }

        /// <summary>
        /// Removes the explicit style from all six tab borders. ResetPanels calls it before
        /// applying the default style.
        /// </summary>
        private void ClearPanelStyles()
        {
            try
            {
                this.QueryMigratedSiteContainTooltip.Style = null;
                this.QueryMigratedColumnTooltip.Style = null;
                this.QueryMigratedSiteFeaturesTooltip.Style = null;
                this.QueryMigratedContentTypesTooltip.Style = null;
                this.QueryMigratedSitePermissionsTooltip.Style = null;
                this.QueryMigratedWorkFlowTooltip.Style = null;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.ButtonSummaryViewModel, DHConstants.ClearPanelStyles, ex.Message);

            }
        }

        /// <summary>
        /// After the clear, each of the six borders gets the default tab style from resources. If
        /// the key is not found, each border ends with no explicit style. Handlers call this before
        /// giving the clicked Border the selected style.
        /// </summary>
        private void ResetPanels()
        {
            try
            {
                this.ClearPanelStyles();
                this.QueryMigratedSiteContainTooltip.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfiguration) as System.Windows.Style;
                this.QueryMigratedColumnTooltip.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfiguration) as System.Windows.Style;
                this.QueryMigratedSiteFeaturesTooltip.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfiguration) as System.Windows.Style;
                this.QueryMigratedContentTypesTooltip.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfiguration) as System.Windows.Style;
                this.QueryMigratedSitePermissionsTooltip.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfiguration) as System.Windows.Style;
                this.QueryMigratedWorkFlowTooltip.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfiguration) as System.Windows.Style;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.ButtonSummaryViewModel, DHConstants.ResetPanels, ex.Message);

            }
        }

        /// <summary>
        /// Applies the default panel styles when the view loads
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void QueryMigratedSiteContainTooltip_Loaded(object sender, RoutedEventArgs e)
        {
            // Runs when this tab border loads, giving all six tabs the default, unselected look at
            // start-up.
            this.ResetPanels();
        }

        /// <summary>
        /// Binds the user-alerts data through UserAlertstypesTitle, then resets every tab border
        /// and highlights the sender if it is a Border.
        /// </summary>
        private void QueryMigratedUserAlertTypeeTooltip_Click(object sender, RoutedEventArgs e)
        {
            this.UserAlertstypesTitle();
            this.ResetPanels();
            Border menuItem = sender as Border;
            if (menuItem != null)
            {
                menuItem.Style = null;
                menuItem.Style = this.TryFindResource(DHConstants.ButtonAutomaticConfigurationSelected) as System.Windows.Style;
            }
        }

        private void UserAlertstypesTitle()
        {
            try
            {
                // ApplySelectedBackGround already catches and logs its own exceptions, so this
                // outer handler only sees failures outside that call.
                this.ApplySelectedBackGround(DHConstants.UserAlertsText);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.QueryMigratedUserAlertTypeeTooltip, DHConstants.UserAlertstypesTitle, ex.Message);

            }
        }
        private void QueryMigratedWorkFlowTooltip_Click(object sender, RoutedEventArgs e)
        {
            // Only rebinds the workflow data; this handler does not change any tab border style.
            this.MigratedWorkFlowTitle();
        }
        private void MigratedWorkFlowTitle()
        {
            try
            {
                this.ApplySelectedBackGround(DHConstants.WorkFlowText);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.ButtonSummaryViewModel, DHConstants.MigratedWorkFlowTitle, ex.Message);

            }
        }
        private void QueryMigratedWebPartTooltip_Click(object sender, RoutedEventArgs e)
        {
            // Only rebinds the web-part data; this handler does not change any tab border style.
            this.MigratedWebPartTitle();
        }
        private void MigratedWebPartTitle()
        {
            try
            {
                this.ApplySelectedBackGround(DHConstants.WebPartText);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DHConstants.ButtonSummaryViewModel, DHConstants.MigratedWebPartTitle, ex.Message);

            }
        }
        private void QueryMigratedSiteContainTooltip_Click(object sender, RoutedEventArgs e)
        {
        }
    }
}
