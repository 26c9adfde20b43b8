/*
 * Drives a page that lists migration history entries, filters them by name as the user types,
 * switches between grid and tile layouts, and for SharePoint Online to SharePoint Online jobs lets
 * the user drill from the top level into sites and lists. The UsersHistoryViewModel set as
 * DataContext holds the state the handlers share: SiteInfoItems is the navigation path, with an
 * entry appended when the user drills into a site or list and entries taken off the end when going
 * back or clicking an earlier entry. Each level change swaps the right-hand summary view and
 * toggles which of the two audit grids is visible before the view model loads that level's
 * children. Audit-log subsets are picked by matching action text and shown in the site/list audit
 * grid through the private BindColumns. Failures inside the try blocks are logged by message
 * through the active log writer and not rethrown.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.SPOnpremises.View;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for UsersHistoryView.xaml
    /// </summary>
    public partial class UsersHistoryView : Page
    {
        #region Private Methods
        /// <summary>
        /// Filter callback for UserHistoriesCollectionViewSource, run for each item whenever the
        /// view is refreshed. An item is accepted when its UserName contains the search text,
        /// ignoring case. Both branches run the same test. With an empty box IndexOf returns 0, so
        /// every item passes. Example: the text "ann" accepts "Joanne" (IndexOf gives 2) and
        /// rejects "Bob" (IndexOf gives -1). The cast expects every item in the source to be a
        /// UsersHistoryModel.
        /// </summary>
        private void UserHistoriesCollectionViewSource_Filter(object sender, FilterEventArgs e)
        {
            if (string.IsNullOrEmpty(txtUserHistory.Text))
                e.Accepted = ((UsersHistoryModel)e.Item).UserName.IndexOf(txtUserHistory.Text, StringComparison.OrdinalIgnoreCase) >= 0;
            else
                e.Accepted = ((UsersHistoryModel)e.Item).UserName.IndexOf(txtUserHistory.Text, StringComparison.OrdinalIgnoreCase) >= 0;
        }

        /// <summary>
        /// Switches the page to the OneDrive layout. The job-adding button, the grid/tile mode
        /// toggle and the right-panel toggle are hidden, the content container gets its OneDrive
        /// style, and the create-job button is shown.
        /// </summary>
        public void DisplayOneDriveView()
        {
            try
            {
                btnAddJobs.Visibility = Visibility.Collapsed;
                tbMode.Visibility = Visibility.Collapsed;
                tbtnRightPanel.Visibility = Visibility.Collapsed;
                // Clearing the style first makes the next assignment a real property change even
                // when the same Style instance is already applied. TryFindResource returns null
                // for a missing key, which leaves the container unstyled instead of throwing.
                gHistoryConetentContainer.Style = null;
                gHistoryConetentContainer.Style = TryFindResource("style_OneHistoryContentContainer") as Style;
                btnCreateJob.Visibility = Visibility.Visible;
            }
            catch (Exception ex)
            {
                // Only the exception message is written. Visibility changes made before the
                // failure stay in effect.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.DisplayOneDriveView, ex.Message);
            }
        }
        #endregion

        #region RefreshCollectionViewSource
        /// <summary>
        /// Re-applies the filter to the list after the search text changes. It does nothing when
        /// the source or its view is not available yet.
        /// </summary>
        public void RefreshCollectionViewSource()
        {
            try
            {
                // FindResource throws for a missing key, so the null test only catches a resource
                // of another type. A missing key ends in the catch block.
                var collectionViewSource = this.FindResource("UserHistoriesCollectionViewSource") as CollectionViewSource;
                if (collectionViewSource == null)
                    return;
                // A CollectionViewSource has no View until its Source collection has been set, so
                // a refresh before data binding is skipped.
                var collectionView = collectionViewSource.View;
                if (collectionView != null)
                {
                    // Refresh runs UserHistoriesCollectionViewSource_Filter again over every item
                    // and rebuilds any grouping.
                    collectionView.Refresh();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.RefreshCollectionViewSource, ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Runs on every keystroke, so the visible rows always match the current contents of the
        /// search box.
        /// </summary>
        private void txtUserHistory_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {
                RefreshCollectionViewSource();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.txtUserHistory_TextChanged, ex.Message);
            }
        }

        /// <summary>
        /// A double-click on a row and the View Log button share one path, which acts on the list's
        /// current selection.
        /// </summary>
        private void lvwUserHistory_MouseDoubleClick(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            TryToGetLogView();
        }

        private void btnViewLog_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            TryToGetLogView();
        }

        /// <summary>
        /// InitializeComponent creates the named XAML elements that every other member of this page
        /// reads or changes.
        /// </summary>
        public UsersHistoryView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Puts one summary view into the right panel, chosen by navigation depth. A non-empty
        /// SiteInfoItems path gets the site summary and an empty path gets the overall job summary.
        /// Example: with two path entries SPOJobHistorySiteSummaryView is inserted, and with none
        /// SPOJobHistorySummaryView is. The same view model becomes the DataContext of either view.
        /// </summary>
        public void ChangeSPOSummaryView(UsersHistoryViewModel viewModel)
        {
            try
            {
                if (viewModel == null)
                    return;

                // Clearing first keeps the panel at a single child, so repeated calls replace the
                // summary instead of stacking summaries.
                if (gRightPanelContainer.Children.Count > 0)
                {
                    gRightPanelContainer.Children.Clear();
                }

                if (viewModel.SiteInfoItems.Count > 0)
                {
                    SPOJobHistorySiteSummaryView spoJobHistorySummaryView = new SPOJobHistorySiteSummaryView();
                    spoJobHistorySummaryView.DataContext = viewModel;
                    gRightPanelContainer.Children.Insert(0, spoJobHistorySummaryView);
                }
                else
                {
                    SPOJobHistorySummaryView spoJobHistorySummaryView = new SPOJobHistorySummaryView();
                    spoJobHistorySummaryView.DataContext = viewModel;
                    gRightPanelContainer.Children.Insert(0, spoJobHistorySummaryView);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.ChangeSPOSummaryView, ex.Message);
            }
        }

        /// <summary>
        /// Shows the top-level layout. The expand-panel button and the main audit grid are made
        /// visible, the site/list audit grid is hidden, and the overall job summary goes into the
        /// right panel. This is called whenever navigation returns to an empty path, before
        /// LoadTopLevelItems fills the list.
        /// </summary>
        public void ChangeSPOTotalSummaryView(UsersHistoryViewModel viewModel)
        {
            try
            {
                if (viewModel == null)
                    return;

                if (gRightPanelContainer.Children.Count > 0)
                {
                    gRightPanelContainer.Children.Clear();
                }

                this.btnExpandRightPanel.Visibility = Visibility.Visible;

                this.gAuditResult.Visibility = Visibility.Visible;
                this.gSiteListAuditResult.Visibility = Visibility.Collapsed;
                SPOJobHistorySummaryView spoJobHistorySummaryView = new SPOJobHistorySummaryView();
                spoJobHistorySummaryView.DataContext = viewModel;
                gRightPanelContainer.Children.Insert(0, spoJobHistorySummaryView);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.ChangeSPOTotalSummaryView, ex.Message);
            }
        }

        /// <summary>
        /// Shows the layout for a site level. The site information border, main audit grid and
        /// expand button are made visible. The right panel always gets the site summary view,
        /// whatever the path length.
        /// </summary>
        public void ChangeSPOSubsiteSummaryView(UsersHistoryViewModel viewModel)
        {
            try
            {
                if (viewModel == null)
                    return;
                this.mSiteInformationBrd.Visibility = Visibility.Visible;
                this.gAuditResult.Visibility = Visibility.Visible;
                this.gSiteListAuditResult.Visibility = Visibility.Collapsed;
                this.btnExpandRightPanel.Visibility = Visibility.Visible;

                if (gRightPanelContainer.Children.Count > 0)
                {
                    gRightPanelContainer.Children.Clear();
                }
                SPOJobHistorySiteSummaryView spoJobHistorySummaryView = new SPOJobHistorySiteSummaryView();
                spoJobHistorySummaryView.DataContext = viewModel;
                gRightPanelContainer.Children.Insert(0, spoJobHistorySummaryView);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.ChangeSPOSubsiteSummaryView, ex.Message);
            }
        }

        /// <summary>
        /// Shows the layout for a single list or library, the reverse of the site layouts. The site
        /// information border, expand button and main audit grid are hidden, and
        /// gSiteListAuditResult is shown so that DisplaySPOView can place the list content there.
        /// The summary view is switched to library or list mode before it receives the view model
        /// and is inserted.
        /// </summary>
        public void ChangeSPOListSummaryView(ProjectHistoryDetailsViewModel viewModel, bool isLibraryMode)
        {
            try
            {
                if (viewModel == null)
                    return;

                this.mSiteInformationBrd.Visibility = Visibility.Collapsed;
                this.btnExpandRightPanel.Visibility = Visibility.Collapsed;
                this.gAuditResult.Visibility = Visibility.Collapsed;
                this.gSiteListAuditResult.Visibility = Visibility.Visible;

                if (gRightPanelContainer.Children.Count > 0)
                {
                    gRightPanelContainer.Children.Clear();
                }
                SPOJobHistoryListSummaryView spoJobHistorySummaryView = new SPOJobHistoryListSummaryView();
                if (isLibraryMode)
                {
                    spoJobHistorySummaryView.ChangeToLibraryMode();
                }
                else
                {
                    spoJobHistorySummaryView.ChangeToListMode();
                }
                spoJobHistorySummaryView.DataContext = viewModel;
                gRightPanelContainer.Children.Insert(0, spoJobHistorySummaryView);

            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.ChangeSPOSubsiteSummaryView, ex.Message);
            }
        }

        /// <summary>
        /// Opens the content of one list or library inside this page. A new
        /// ProjectHistoryDetailsViewModel is built on vm with the job name, the SPOToSPO job type,
        /// libraryName as its UserName and currentItem as the current site info. A content view is
        /// then configured, items are loaded from the job's time-stamp folder, the right summary is
        /// switched to list mode, and the content replaces whatever gSiteListAuditResult held.
        /// Callers pass non-null vm and currentItem, because both are read without checks.
        /// </summary>
        public void DisplaySPOView(string JobName, string libraryName, UsersHistoryViewModel vm, UsersHistoryModel currentItem)
        {
            try
            {
                vm.historyDetailViewModel = null;
                // A new detail view model is created on each call, so nothing from a previously
                // opened list carries over.
                vm.historyDetailViewModel = new ProjectHistoryDetailsViewModel();
                vm.historyDetailViewModel._jobName = JobName;
                vm.historyDetailViewModel.JobType = Core.Settings.JobType.SPOToSPO;
                vm.historyDetailViewModel.UserName = libraryName;
                vm.historyDetailViewModel.CurrentSiteInfo = currentItem;
                bool isLibraryMode = false;
                // Library mode is chosen only when SourceListBaseType matches SPListType.Library
                // after trimming, with case ignored. A value with extra spaces or different casing
                // still counts. A null, empty or whitespace-only value keeps list mode.
                if (!string.IsNullOrWhiteSpace(currentItem.SourceListBaseType) &&
                    string.Equals(currentItem.SourceListBaseType.Trim(), SPListType.Library, StringComparison.InvariantCultureIgnoreCase))
                {
                    isLibraryMode = true;
                }
                vm.historyDetailViewModel.IsLibraryMode = isLibraryMode;

                SPOJobListHistoryContentView spoJobListHistoryContentView = new SPOJobListHistoryContentView();
                spoJobListHistoryContentView.DataContext = null;
                spoJobListHistoryContentView.DataContext = vm.historyDetailViewModel;
                spoJobListHistoryContentView.tblBackToJobs.Text = MultilingualResources.UserHistoryView_Header;
                // The embedded view's own back, search, mode and expand controls are hidden
                // because navigation at this level is handled by this page's path and buttons.
                spoJobListHistoryContentView.btnOpenExportedFolder.Visibility = Visibility.Collapsed;
                spoJobListHistoryContentView.gSearchContainer.Visibility = Visibility.Collapsed;
                spoJobListHistoryContentView.btnChangeMode.Visibility = Visibility.Collapsed;
                spoJobListHistoryContentView.btnExpandRightPanel.Visibility = Visibility.Collapsed;
                spoJobListHistoryContentView.btnBackToJobs.Visibility = Visibility.Collapsed;
                spoJobListHistoryContentView.imgBackToJobs.Visibility = Visibility.Collapsed;
                // The grid layout is set and the view is bound to the detail view model before
                // items are loaded. The audit list log is requested only after LoadSPOItems has
                // run against vm._jobHistoryTimeStampFolderPath.
                spoJobListHistoryContentView.DisplayGridView();
                vm.historyDetailViewModel.LoadSPOItems(vm._jobHistoryTimeStampFolderPath);
                spoJobListHistoryContentView.TryGetAuditListLog();
                // The layout switch makes gSiteListAuditResult visible before the content view is
                // inserted into it.
                this.ChangeSPOListSummaryView(vm.historyDetailViewModel, isLibraryMode);
                // Clearing first leaves the list content as the grid's only child.
                if (this.gSiteListAuditResult.Children.Count > 0)
                {
                    this.gSiteListAuditResult.Children.Clear();
                }
                this.gSiteListAuditResult.Children.Insert(0, spoJobListHistoryContentView);

            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.DisplaySPOView, ex.Message);
            }
        }

        /// <summary>
        /// Acts on the row selected in lvwUserHistory and chooses one of three paths. A list in an
        /// SPOToSPO job becomes a List path entry and opens in DisplaySPOView. A list in any other
        /// job type is passed to the view model's ViewLog command. Any other item is treated as a
        /// subsite: its children are loaded when a matching subsite record exists. Nothing happens
        /// when there is no selection or no UsersHistoryViewModel. For list items _jobSettings must
        /// be set.
        /// </summary>
        private void TryToGetLogView()
        {
            try
            {
                if (lvwUserHistory != null)
                {
                    Pelvera.DocKIT.UX.ViewModel.UsersHistoryViewModel detailViewModel = this.DataContext as UsersHistoryViewModel;
                    if (detailViewModel != null)
                    {
                        UsersHistoryModel model = lvwUserHistory.SelectedValue as UsersHistoryModel;
                        if (model != null)
                        {
                            // The row's UserName fills both ListTitle and WebTitle. The new entry
                            // becomes the current selection and is appended as the last path
                            // entry, which later back navigation removes first.
                            if (model.ItemType == ItemType.List && detailViewModel._jobSettings.MigrationJobType == JobType.SPOToSPO)
                            {
                                detailViewModel.Clear();
                                SPOListInformationModel spoListInformationModel = new SPOListInformationModel();
                                spoListInformationModel.WebId = model.WebID;
                                spoListInformationModel.ListId = model.ListID;
                                spoListInformationModel.Type = AuditLogType.List;
                                spoListInformationModel.WebUrl = model.Url;
                                spoListInformationModel.ListUrl = model.ServerRelativeUrl;
                                spoListInformationModel.ListTitle = model.UserName;
                                spoListInformationModel.WebTitle = model.UserName;
                                spoListInformationModel.SourceConcatenatedUrl = model.SourceConcatenatedUrl;
                                spoListInformationModel.SourceListBaseType = model.SourceListBaseType;

                                detailViewModel.SelectedSiteInfo = spoListInformationModel;
                                detailViewModel.SiteInfoItems.Add(spoListInformationModel);
                                detailViewModel.ViewCategory = SPOItemClassification.Library;
                                DisplaySPOView(detailViewModel._jobName, model.UserName, detailViewModel, model);
                            }
                            else if (model.ItemType == ItemType.List)
                            {
                                // For job types other than SPOToSPO, a list row is handled
                                // entirely by the view model's command, and the path and layout
                                // are left as they were.
                                detailViewModel.ViewLog.Execute(model);
                            }
                            else
                            {
                                // The subsite summary is shown before the lookup, so the layout
                                // changes even when no matching subsite record is found.
                                ChangeSPOSubsiteSummaryView(detailViewModel);
                                // Guid.ToString() gives the lowercase hyphenated "D" format. The
                                // case-insensitive comparison lets a TargetWebId stored in
                                // uppercase still match the same Guid.
                                var suebSiteItem = detailViewModel._subSitesInfos.FirstOrDefault(t => string.Equals(t.TargetWebId, model.WebID.ToString(), StringComparison.InvariantCultureIgnoreCase));
                                if (suebSiteItem != null)
                                {
                                    detailViewModel.Clear();
                                    detailViewModel.SelectedSiteInfo = null;
                                    // new Guid parses the stored TargetWebId string. The first
                                    // list-info record for that web supplies its URL, title, id
                                    // and source URL for the Site path entry. With no such record
                                    // currentSubSiteAllLists is null, the next line throws, and
                                    // the catch logs it.
                                    var currentSubSiteAllLists = detailViewModel._allListInfos.FirstOrDefault(t => t.WebId == new Guid(suebSiteItem.TargetWebId));
                                    SPOListInformationModel tmpSPO = new SPOListInformationModel();
                                    tmpSPO.Type = AuditLogType.Site;
                                    tmpSPO.WebUrl = currentSubSiteAllLists.WebUrl;
                                    tmpSPO.WebTitle = currentSubSiteAllLists.WebTitle;
                                    tmpSPO.WebId = currentSubSiteAllLists.WebId;
                                    tmpSPO.SourceWebUrl = currentSubSiteAllLists.SourceWebUrl;
                                    detailViewModel.SelectedSiteInfo = null;
                                    detailViewModel.SelectedSiteInfo = tmpSPO;

                                    // The Site entry is appended and the category set before
                                    // GetSiteChildrenInfo loads that subsite's lists and child
                                    // sites.
                                    detailViewModel.SiteInfoItems.Add(tmpSPO);
                                    detailViewModel.ViewCategory = SPOItemClassification.Site;
                                    detailViewModel.GetSiteChildrenInfo(suebSiteItem);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.TryToGetLogView, ex.Message);
            }
        }

        /// <summary>
        /// Replaces the main page's central container with a full audit-log view for the path entry
        /// currently selected. The view is reached through the application's main window, whose
        /// mWindow content is expected to be MainPage. The logo is hidden and the main view panel
        /// is shown before the new view is inserted.
        /// </summary>
        private void SPOMoreAuditLogs()
        {
            try
            {

                var mainWindow = Application.Current.MainWindow as DockitMigrator.MainWindow;
                var mainPage = mainWindow.mWindow.Content as MainPage;

                var viewModel = this.DataContext as UsersHistoryViewModel;
                mainPage.pMainView.Visibility = Visibility.Visible;
                mainPage.imgdockitLogo.Visibility = System.Windows.Visibility.Collapsed;
                var currentItemView = new SiteOrListAuditLogView();
                var currentItemViewModel = new SiteOrListAuditLogViewModel();

                currentItemView.DisplayGridView();
                currentItemView.DataContext = currentItemViewModel;
                if (mainPage.brdMainContainer.Children.Count > 0)
                {
                    mainPage.brdMainContainer.Children.Clear();
                }
                mainPage.brdMainContainer.Children.Insert(0, currentItemView);

                // Loading happens after the view is in the container. It reads the selected path
                // entry and the folder path from this page's view model, so both must be set when
                // the expanded view is opened.
                currentItemViewModel.LoadObjects(viewModel.SelectedSiteInfo, viewModel.TimeStampLogFolderPath);
                currentItemViewModel.Load();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.TryToGetLogView, ex.Message);
            }
        }

        /// <summary>
        /// Switches lvwUserHistory to the grid layout and picks the column set by job type.
        /// SPOToSPO jobs get gvSiteListHistory and the Add Jobs button, and other jobs get
        /// gvUserHistory and the Create Job button. Column widths are then shared out evenly.
        /// Grouping added by DisplayTileViewWithGrouping is left in place here.
        /// </summary>
        public void DisplayGridView()
        {
            try
            {
                lvwUserHistory.Style = this.FindResource("style_UserHistoryGridListView") as Style;
                if (!IsSiteListMigration())
                {
                    btnCreateJob.Visibility = Visibility.Visible;
                    btnAddJobs.Visibility = Visibility.Collapsed;
                    lvwUserHistory.View = this.FindResource("gvUserHistory") as GridView;
                }
                else
                {
                    btnCreateJob.Visibility = Visibility.Collapsed;
                    btnAddJobs.Visibility = Visibility.Visible;
                    lvwUserHistory.View = this.FindResource("gvSiteListHistory") as GridView;
                }
                CalcGridViewColumnsOnLoad();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.DisplayGridView, ex.Message);
            }
        }

        /// <summary>
        /// Returns true only when the DataContext is a UsersHistoryViewModel with job settings
        /// whose MigrationJobType is SPOToSPO. A missing view model or missing settings gives
        /// false, and so does a failure, which is logged. The result decides grid columns, tile
        /// grouping and whether the scroll buttons are re-evaluated.
        /// </summary>
        private bool IsSiteListMigration()
        {
            bool isSiteListMigration = false;
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                if (detailViewModel != null && detailViewModel._jobSettings != null && detailViewModel._jobSettings.MigrationJobType == JobType.SPOToSPO)
                {
                    isSiteListMigration = true;
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.IsSiteListMigration, ex.Message);
            }
            return isSiteListMigration;
        }

        /// <summary>
        /// Switches to ungrouped tiles. Setting View to null makes the ListView drop its GridView
        /// columns and lay items out through the tile style.
        /// </summary>
        public void DisplayTileView()
        {
            try
            {
                ClearGroupStyle();
                lvwUserHistory.Style = this.FindResource("style_UserHistoryTileListView") as Style;
                lvwUserHistory.View = null;
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.DisplayTileView, ex.Message);
            }
        }

        /// <summary>
        /// Removes grouping in two places that must be cleared together. The ListView's GroupStyle
        /// decides how groups look, and the source's GroupDescriptions decide how items are split
        /// into groups.
        /// </summary>
        public void ClearGroupStyle()
        {
            try
            {
                // The group styles are cleared before the resource lookup, so they are removed
                // even when the source cannot be found.
                lvwUserHistory.GroupStyle.Clear();
                var collectionViewSource = this.FindResource("UserHistoriesCollectionViewSource") as CollectionViewSource;
                if (collectionViewSource == null)
                    return;
                collectionViewSource.GroupDescriptions.Clear();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.ClearGroupStyle, ex.Message);
            }
        }

        /// <summary>
        /// Same tile switch as DisplayTileView, followed by grouping by item type. CreateGroupStyle
        /// clears grouping again itself, so repeated calls never stack group styles.
        /// </summary>
        public void DisplayTileViewWithGrouping()
        {
            try
            {
                ClearGroupStyle();
                lvwUserHistory.Style = this.FindResource("style_UserHistoryTileListView") as Style;
                lvwUserHistory.View = null;
                CreateGroupStyle();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.DisplayTileView, ex.Message);
            }
        }

        /// <summary>
        /// Groups the list by the ItemType property of each item and gives every group the
        /// style_UserHistoryGroupContainer container style. Clearing first keeps exactly one
        /// GroupStyle and one description after any number of calls. If the source resource cannot
        /// be cast, the GroupStyle is still added but no grouping is applied.
        /// </summary>
        public void CreateGroupStyle()
        {
            try
            {
                ClearGroupStyle();
                GroupStyle groupStyle = new GroupStyle();
                groupStyle.ContainerStyle = this.FindResource("style_UserHistoryGroupContainer") as Style;
                lvwUserHistory.GroupStyle.Add(groupStyle);
                var collectionViewSource = this.FindResource("UserHistoriesCollectionViewSource") as CollectionViewSource;
                if (collectionViewSource == null)
                    return;
                // PropertyGroupDescription looks up "ItemType" by name on each item at run time,
                // so renaming that model property silently stops the grouping.
                PropertyGroupDescription groupDescription = new PropertyGroupDescription("ItemType");
                collectionViewSource.GroupDescriptions.Add(groupDescription);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.CreateGroupStyle, ex.Message);
            }
        }

        /// <summary>
        /// Shares the width of gAuditResult equally among the current GridView's columns. Example:
        /// 900 px across 6 columns sets each column to 150 px. Nothing changes in tile mode (View
        /// is null) or before layout (ActualWidth is 0). With zero columns the division gives
        /// infinity for a double, but the loop body never runs.
        /// </summary>
        private void CalcGridViewColumnsOnLoad()
        {
            try
            {
                if (lvwUserHistory == null)
                    return;
                double availableWidth = gAuditResult.ActualWidth;
                if (lvwUserHistory.View == null)
                    return;
                if (availableWidth > 0)
                {
                    var gridView = lvwUserHistory.View as GridView;
                    // A View that is not a GridView makes gridView null, and reading Columns then
                    // throws into the catch.
                    double columnWidth = availableWidth / gridView.Columns.Count;
                    for (int i = 0; i < gridView.Columns.Count; i++)
                    {
                        gridView.Columns[i].Width = columnWidth;
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.CalcGridViewColumnsOnLoad, ex.Message);
            }
        }

        /// <summary>
        /// The checked state of the toggle selects grid layout. Unchecked selects tiles, grouped by
        /// item type for SPOToSPO jobs and ungrouped for other jobs.
        /// </summary>
        private void btnChangeMode_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (btnChangeMode.IsChecked.Value)
            {
                DisplayGridView();
            }
            else
            {
                if (IsSiteListMigration())
                {
                    DisplayTileViewWithGrouping();
                }
                else
                {
                    DisplayTileView();
                }
            }
        }

        /// <summary>
        /// Re-splits the grid columns on every size change so they keep filling the available
        /// width.
        /// </summary>
        private void UserControl_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            CalcGridViewColumnsOnLoad();
        }

        /// <summary>
        /// Goes back one step. When a navigation path exists, the view model and its history rows
        /// are cleared and NavigateToPreviousLevel removes the last entry. At the top level the
        /// page is left: a new ProjectHistoriesView is bound to the main view model's project
        /// history view model, given its category and last filter, and navigated to in the main
        /// frame. Nothing happens when that project history view model is null.
        /// </summary>
        private void btnBackToJobs_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                if (detailViewModel != null && detailViewModel.SiteInfoItems != null && detailViewModel.SiteInfoItems.Count != 0)
                {
                    detailViewModel.Clear();
                    detailViewModel.UserHistoryItems.Clear();
                    NavigateToPreviousLevel();
                }
                else
                {
                    // The main page is reached through the application's main window, and
                    // mWindow's content is expected to be MainPage.
                    var mainWindow = Application.Current.MainWindow as DockitMigrator.MainWindow;
                    var mainPage = mainWindow.mWindow.Content as MainPage;
                    if (mainPage._mainViewModel.ProjectHistoryVModel != null && mainPage._mainViewModel.ProjectHistoryVModel != null)
                    {
                        ProjectHistoriesView histView = new ProjectHistoriesView();
                        var projectHistViewModel = mainPage._mainViewModel.ProjectHistoryVModel;
                        histView.DataContext = null;
                        histView.DataContext = projectHistViewModel;
                        // The category and the saved filter value are restored before navigation,
                        // so the history list reopens as it was filtered.
                        histView._jobCategory = projectHistViewModel.JobCategory;
                        histView.NavigateToHistoryView(projectHistViewModel._filterValue);
                        mainPage.fMainDock.Navigate(histView);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.btnBackToJobs_Click, ex.Message);
            }
        }

        /// <summary>
        /// Handles a click on one entry of the navigation path, whose Border.Tag holds that entry.
        /// The path is cut back to end at the clicked entry and replaced with a new collection. A
        /// Site entry reloads that site's children under the subsite summary. A List entry is
        /// rebuilt into a UsersHistoryModel and reopened through DisplaySPOView.
        /// </summary>
        private void lstSiteInfo_MouseLeftButtonDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            Border border = sender as Border;
            if (border != null)
            {
                var selectedLinkItem = border.Tag as SPOListInformationModel;
                if (selectedLinkItem != null)
                {
                    var context = this.DataContext as UsersHistoryViewModel;
                    if (context != null)
                    {
                        context.Clear();
                        context.SelectedSiteInfo = null;
                        context.SelectedSiteInfo = selectedLinkItem;
                        List<SPOListInformationModel> tmpList = new List<SPOListInformationModel>();
                        // Example: with path [A, B, C, D], clicking B (index 1) keeps [A, B], and
                        // clicking A (index 0) keeps [A] through the else branch. An entry not
                        // found in the path gives -1, the loop does not run, and the path becomes
                        // empty.
                        var name = context.SiteInfoItems.IndexOf(selectedLinkItem);
                        if (name != 0)
                        {
                            for (int i = 0; i <= name; i++)
                            {
                                tmpList.Add(context.SiteInfoItems[i]);
                            }
                        }
                        else
                        {
                            tmpList.Add(context.SiteInfoItems.FirstOrDefault());
                        }

                        // A new collection is assigned instead of changing the existing one in
                        // place.
                        context.SiteInfoItems = new System.Collections.ObjectModel.ObservableCollection<SPOListInformationModel>(tmpList);
                        if (selectedLinkItem.Type == AuditLogType.Site)
                        {
                            this.ChangeSPOSubsiteSummaryView(context);
                            // The subsite record is matched on the entry's WebId, compared as a
                            // string with case ignored. If none matches, null is passed on to
                            // GetSiteChildrenInfo.
                            var currentSiteItem = context._subSitesInfos.FirstOrDefault(t => string.Equals(t.TargetWebId, selectedLinkItem.WebId.ToString(), StringComparison.InvariantCultureIgnoreCase));

                            context.GetSiteChildrenInfo(currentSiteItem);
                        }
                        else if (selectedLinkItem.Type == AuditLogType.List)
                        {
                            // The List entry's fields are copied into a history row shape because
                            // DisplaySPOView takes a UsersHistoryModel.
                            context.Clear();
                            Pelvera.DocKIT.UX.Model.UsersHistoryModel usersHistoryModel = new Model.UsersHistoryModel();
                            usersHistoryModel.Url = selectedLinkItem.WebUrl;
                            usersHistoryModel.ServerRelativeUrl = selectedLinkItem.ListUrl;
                            usersHistoryModel.UserName = selectedLinkItem.ListTitle;
                            usersHistoryModel.WebID = selectedLinkItem.WebId;
                            usersHistoryModel.ListID = selectedLinkItem.ListId;
                            usersHistoryModel.SourceConcatenatedUrl = selectedLinkItem.SourceConcatenatedUrl;
                            usersHistoryModel.SourceListBaseType = selectedLinkItem.SourceListBaseType;

                            context.ViewCategory = SPOItemClassification.Library;

                            DisplaySPOView(context._jobName, selectedLinkItem.ListTitle, context, usersHistoryModel);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Removes the last path entry and redisplays the level that becomes current. An empty
        /// path, whether at the start or after the removal, shows the overall summary and reloads
        /// top-level items. Example: [SiteA, ListX] drops ListX, switches to the subsite summary
        /// and reloads SiteA's children. [SiteA] drops SiteA and returns to the top level.
        /// </summary>
        private void btnViewTopLevel_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                var context = this.DataContext as UsersHistoryViewModel;
                if (context != null)
                {
                    context.Clear();
                    context.UserHistoryItems.Clear();
                    if (context.SiteInfoItems.Count == 0)
                    {
                        this.ChangeSPOTotalSummaryView(context);
                        context.LoadTopLevelItems();
                    }
                    else
                    {
                        // The type of the removed entry is captured before removal because it
                        // decides whether the summary must change back from list to site layout.
                        var targetType = context.SiteInfoItems.LastOrDefault().Type;
                        context.SiteInfoItems.Remove(context.SiteInfoItems.LastOrDefault());
                        if (context.SiteInfoItems.Count == 0)
                        {
                            this.ChangeSPOTotalSummaryView(context);
                            context.LoadTopLevelItems();
                        }
                        else
                        {
                            // The layout is switched only when leaving a list. Going from one site
                            // to its parent site keeps the site layout already shown.
                            if (targetType == AuditLogType.List)
                            {
                                ChangeSPOSubsiteSummaryView(context);
                            }
                            var currentSiteItem = context._subSitesInfos.FirstOrDefault(t => string.Equals(t.TargetWebId, context.SiteInfoItems.LastOrDefault().WebId.ToString(), StringComparison.InvariantCultureIgnoreCase));
                            context.GetSiteChildrenInfo(currentSiteItem);
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.btnViewTopLevel_Click, ex.Message);
            }
        }

        /// <summary>
        /// Same one-level removal as the top-level button, without its empty-path case. The only
        /// caller in this page checks that SiteInfoItems is non-empty first. On an empty path the
        /// first LastOrDefault is null and the exception is logged.
        /// </summary>
        private void NavigateToPreviousLevel()
        {
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                // The type is read before the entry is removed, as in btnViewTopLevel_Click.
                var targetType = (from s in detailViewModel.SiteInfoItems select s).LastOrDefault().Type;
                detailViewModel.SiteInfoItems.Remove(detailViewModel.SiteInfoItems.LastOrDefault());
                if (detailViewModel.SiteInfoItems.Count == 0)
                {
                    this.ChangeSPOTotalSummaryView(detailViewModel);
                    detailViewModel.LoadTopLevelItems();
                }
                else
                {
                    if (targetType == AuditLogType.List)
                    {
                        ChangeSPOSubsiteSummaryView(detailViewModel);
                    }
                    // After the removal, the new last entry is the site whose children are
                    // reloaded. It is matched to its subsite record by WebId, with case ignored.
                    var currentSiteItem = detailViewModel._subSitesInfos.FirstOrDefault(t => string.Equals(t.TargetWebId, (from s in detailViewModel.SiteInfoItems select s).LastOrDefault().WebId.ToString(), StringComparison.InvariantCultureIgnoreCase));

                    detailViewModel.GetSiteChildrenInfo(currentSiteItem);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.NavigateToPreviousLevel, ex.Message);
            }
        }

        /// <summary>
        /// Reloads the current navigation level without removing any entry. Both Site and List
        /// entries select the subsite summary. Children are then loaded for the subsite whose WebId
        /// matches the last entry, and for a list entry that is the web containing the list. At
        /// least one path entry is expected, because the first read dereferences the last entry.
        /// </summary>
        public void SiteContents()
        {
            try
            {
                var context = this.DataContext as UsersHistoryViewModel;
                // The type is read before Clear so that it reflects the path as it was when the
                // method was called.
                var lastSiteItem = context.SiteInfoItems.LastOrDefault().Type;
                context.Clear();
                context.UserHistoryItems.Clear();
                if (context.SiteInfoItems.Count == 0)
                {
                    this.ChangeSPOTotalSummaryView(context);
                    context.LoadTopLevelItems();
                }
                else
                {

                    if (lastSiteItem == AuditLogType.List)
                    {
                        ChangeSPOSubsiteSummaryView(context);
                    }
                    else if (lastSiteItem == AuditLogType.Site)
                    {
                        ChangeSPOSubsiteSummaryView(context);
                    }
                    // A missing subsite record passes null to GetSiteChildrenInfo.
                    var currentSiteItem = context._subSitesInfos.FirstOrDefault(t => string.Equals(t.TargetWebId, context.SiteInfoItems.LastOrDefault().WebId.ToString(), StringComparison.InvariantCultureIgnoreCase));
                    context.GetSiteChildrenInfo(currentSiteItem);
                }

            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.SiteContents, ex.Message);
            }
        }

        /// <summary>
        /// Reopens the list at the end of the navigation path. A UsersHistoryModel is rebuilt from
        /// that entry and shown through DisplaySPOView, with itemContext.UserName as the display
        /// name. Passing isLibraryMode true forces library mode whatever base type the entry
        /// stored, and false keeps the stored base type.
        /// </summary>
        public void ListContents(ProjectHistoryDetailsViewModel itemContext, bool isLibraryMode)
        {
            try
            {
                var context = this.DataContext as UsersHistoryViewModel;
                var lastSiteItem = context.SiteInfoItems.LastOrDefault().Type;
                context.Clear();
                context.UserHistoryItems.Clear();
                var lastItem = context.SiteInfoItems.LastOrDefault();
                UsersHistoryModel usersHistoryModel = new UsersHistoryModel();
                usersHistoryModel.WebID = lastItem.WebId;
                usersHistoryModel.ListID = lastItem.ListId;
                usersHistoryModel.Type = UserType.SPO;
                usersHistoryModel.Url = lastItem.WebUrl;
                usersHistoryModel.ServerRelativeUrl = lastItem.ListUrl;
                usersHistoryModel.UserName = lastItem.ListTitle;
                // UserName ends as the entry's WebTitle, because this assignment comes after the
                // ListTitle one.
                usersHistoryModel.UserName = lastItem.WebTitle;
                usersHistoryModel.SourceConcatenatedUrl = lastItem.SourceConcatenatedUrl;
                usersHistoryModel.SourceListBaseType = lastItem.SourceListBaseType;
                // Overwriting SourceListBaseType with SPListType.Library makes the check in
                // DisplaySPOView select library mode.
                if (isLibraryMode)
                {
                    usersHistoryModel.SourceListBaseType = SPListType.Library;
                }
                DisplaySPOView(context._jobName, itemContext.UserName, context, usersHistoryModel);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.ListContents, ex.Message);
            }
        }

        /// <summary>
        /// Opens the full-page audit-log view for the currently selected path entry.
        /// </summary>
        private void btnViewLog_ExpandedSPOSummaryView_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            SPOMoreAuditLogs();
        }

        /// <summary>
        /// Shows or hides the right panel. Any state other than Collapsed, including Hidden,
        /// collapses it.
        /// </summary>
        private void btnExpandRightPanel_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (gRightPanelContainer.Visibility == System.Windows.Visibility.Collapsed)
            {
                gRightPanelContainer.Visibility = System.Windows.Visibility.Visible;
            }
            else
            {
                gRightPanelContainer.Visibility = System.Windows.Visibility.Collapsed;
            }
        }

        /// <summary>
        /// A row's View button carries its history model in Tag. A missing tag or a tag of another
        /// type is ignored.
        /// </summary>
        private void btnView_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            var button = sender as Button;
            if (button != null && button.Tag != null)
            {
                UsersHistoryModel currentModel = button.Tag as UsersHistoryModel;
                if (currentModel != null)
                {
                    TryToGetHistoryDetailView(currentModel);
                }
            }
        }

        /// <summary>
        /// Same three-way handling as TryToGetLogView, but for the model passed in instead of the
        /// list selection. It still needs lvwUserHistory and a UsersHistoryViewModel DataContext,
        /// and _jobSettings must be set for list items.
        /// </summary>
        public void TryToGetHistoryDetailView(UsersHistoryModel currentModel)
        {
            try
            {
                if (lvwUserHistory != null)
                {
                    Pelvera.DocKIT.UX.ViewModel.UsersHistoryViewModel detailViewModel = this.DataContext as UsersHistoryViewModel;
                    if (detailViewModel != null)
                    {
                        var model = currentModel;
                        if (model != null)
                        {
                            // SPOToSPO lists become a List path entry and open in DisplaySPOView,
                            // and lists of other job types go to the ViewLog command.
                            if (model.ItemType == ItemType.List && detailViewModel._jobSettings.MigrationJobType == JobType.SPOToSPO)
                            {
                                detailViewModel.Clear();
                                SPOListInformationModel spoListInformationModel = new SPOListInformationModel();
                                spoListInformationModel.WebId = model.WebID;
                                spoListInformationModel.ListId = model.ListID;
                                spoListInformationModel.Type = AuditLogType.List;
                                spoListInformationModel.WebUrl = model.Url;
                                spoListInformationModel.ListUrl = model.ServerRelativeUrl;
                                spoListInformationModel.ListTitle = model.UserName;
                                spoListInformationModel.WebTitle = model.UserName;
                                spoListInformationModel.SourceConcatenatedUrl = model.SourceConcatenatedUrl;
                                spoListInformationModel.SourceListBaseType = model.SourceListBaseType;

                                detailViewModel.SelectedSiteInfo = spoListInformationModel;
                                detailViewModel.SiteInfoItems.Add(spoListInformationModel);
                                detailViewModel.ViewCategory = SPOItemClassification.Library;
                                DisplaySPOView(detailViewModel._jobName, model.UserName, detailViewModel, model);
                            }
                            else if (model.ItemType == ItemType.List)
                            {
                                detailViewModel.ViewLog.Execute(model);
                            }
                            else
                            {
                                ChangeSPOSubsiteSummaryView(detailViewModel);
                                // For non-list items, the subsite summary is shown before looking
                                // up a subsite record whose TargetWebId matches the model's WebID,
                                // with case ignored.
                                var suebSiteItem = detailViewModel._subSitesInfos.FirstOrDefault(t => string.Equals(t.TargetWebId, model.WebID.ToString(), StringComparison.InvariantCultureIgnoreCase));
                                if (suebSiteItem != null)
                                {
                                    detailViewModel.Clear();
                                    detailViewModel.SelectedSiteInfo = null;
                                    var currentSubSiteAllLists = detailViewModel._allListInfos.FirstOrDefault(t => t.WebId == new Guid(suebSiteItem.TargetWebId));
                                    SPOListInformationModel tmpSPO = new SPOListInformationModel();
                                    tmpSPO.Type = AuditLogType.Site;
                                    tmpSPO.WebUrl = currentSubSiteAllLists.WebUrl;
                                    tmpSPO.WebTitle = currentSubSiteAllLists.WebTitle;
                                    tmpSPO.WebId = currentSubSiteAllLists.WebId;
                                    tmpSPO.SourceWebUrl = currentSubSiteAllLists.SourceWebUrl;
                                    detailViewModel.SelectedSiteInfo = null;
                                    detailViewModel.SelectedSiteInfo = tmpSPO;

                                    detailViewModel.SiteInfoItems.Add(tmpSPO);
                                    detailViewModel.ViewCategory = SPOItemClassification.Site;
                                    detailViewModel.GetSiteChildrenInfo(suebSiteItem);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.TryToGetLogView, ex.Message);
            }
        }

        /// <summary>
        /// Opens the project details recorded in the job's time-stamp folder. OpenExportedFolder is
        /// async void and handles its own failures, so this catch only covers the synchronous work
        /// before that call returns.
        /// </summary>
        private void btnOpenExportContainer_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            Pelvera.DocKIT.UX.ViewModel.UsersHistoryViewModel context = this.DataContext as Pelvera.DocKIT.UX.ViewModel.UsersHistoryViewModel;
            try
            {
                if (context != null)
                {
                    string folderLocation = context.TimeStampLogFolderPath;
                    OpenExportedFolder(folderLocation);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.btnOpenExportContainer_Click, ex.Message);
            }
        }

        /// <summary>
        /// Reads the saved ProjectSettings from the project folder inside filePath and shows them
        /// in a ProjectDetailsView in the main page's central container. The await resumes on the
        /// captured WPF context, so the UI changes after it run on the UI thread. Because the
        /// method is async void, callers cannot await it, and deserialization errors end in this
        /// catch.
        /// </summary>
        private async void OpenExportedFolder(string filePath)
        {
            try
            {
                // The settings path is filePath, then the project folder name, then the settings
                // file name, both taken from localized resources.
                var projSettings = await Core.XmlSerializationManager<ProjectSettings>.DeserializeAsync(System.IO.Path.Combine(filePath, MultilingualResources.UserHistoryView_projectFileD, MultilingualResources.UserHistoryView_settingFiles));

                var mainWindow = Application.Current.MainWindow as DockitMigrator.MainWindow;
                var mainPage = mainWindow.mWindow.Content as MainPage;
                mainPage.pMainView.Visibility = Visibility.Visible;
                mainPage.imgdockitLogo.Visibility = Visibility.Visible;
                mainPage.imgdockitLogo.Text = MultilingualResources.UserHistoryView_ProjectHistoryView_imgdockitLogo_Text;

                if (mainPage.brdMainContainer.Children.Count > 0)
                {
                    mainPage.brdMainContainer.Children.Clear();
                }
                ProjectDetailsView projectDetail = new ProjectDetailsView();

                projectDetail.ChangeExpStyle(false);
                ProjectDetailsViewModel pDetailViewModel = new ProjectDetailsViewModel();

                projectDetail.DataContext = null;
                pDetailViewModel._projectSettings = null;
                pDetailViewModel._projectSettings = projSettings;
                // Only a blank or whitespace-only description is replaced with the localized
                // message. A description with text is kept as stored, untrimmed.
                if (pDetailViewModel._projectSettings.Description.Trim().Equals(string.Empty))
                    pDetailViewModel._projectSettings.Description = MultilingualResources.UserHistoryView_OpenExportJobFolder_Message;
                // Jobs other than SPOToSPO switch the details view to its Office 365 layout before
                // the SharePoint elements are shown.
                if (projSettings.MigrationJobType != JobType.SPOToSPO)
                    projectDetail.Office365View();

                projectDetail.DisplaySharePointElements(projSettings);
                projectDetail.DataContext = pDetailViewModel;
                #region set project folder path
                // The project folder path uses the same folder name as the settings read above, so
                // the details view model works against the folder those settings came from.
                pDetailViewModel._projectFolderPath = System.IO.Path.Combine(filePath, MultilingualResources.UserHistoryView_projectFileD);
                #endregion

                mainPage.brdMainContainer.Children.Insert(0, projectDetail);
                // Threshold settings are bound after the view is in the container and has its
                // DataContext.
                pDetailViewModel.BindThresholdSettings();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.OpenExportedFolder, ex.Message);
            }
        }

        /// <summary>
        /// Returns to the top level from any depth. The view model is cleared, the overall summary
        /// is shown, the path is replaced with an empty collection, and the top-level items are
        /// reloaded.
        /// </summary>
        private void btnRefreshCurrentSite_Click(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            var detailViewModel = this.DataContext as UsersHistoryViewModel;
            if (detailViewModel != null)
            {
                detailViewModel.Clear();
                this.ChangeSPOTotalSummaryView(detailViewModel);
                // Assigning a new empty collection discards every path entry at once instead of
                // removing them one by one.
                detailViewModel.SiteInfoItems = new System.Collections.ObjectModel.ObservableCollection<SPOListInformationModel>();
                detailViewModel.LoadTopLevelItems();
            }
        }

        /// <summary>
        /// The scroll button belongs to the navigation path, which exists only in SPOToSPO jobs, so
        /// other jobs skip the check.
        /// </summary>
        private void UserHistory_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (IsSiteListMigration())
            {
                ChangeScrollButtons();
            }
        }

        /// <summary>
        /// Shows the scroll-right button only when the path list is at least 10 px wider than its
        /// container and has items, then scrolls the last entry into view. Example: a container 600
        /// px wide and a list 620 px wide give 610 &gt;= 600, so the button shows. A list 605 px
        /// wide gives 595, so the button is collapsed.
        /// </summary>
        private void ChangeScrollButtons()
        {
            try
            {
                var viewport = spStackLayoutContainer.ActualWidth;
                if (lbvwSiteContainer.ActualWidth - 10 >= viewport)
                {
                    if (lbvwSiteContainer != null && lbvwSiteContainer.Items.Count > 0)
                    {
                        btnScrollToRight.Visibility = Visibility.Visible;
                        // Scrolling to the last entry keeps the current level in view when the
                        // path is longer than the visible area.
                        lbvwSiteContainer.ScrollIntoView(lbvwSiteContainer.Items[lbvwSiteContainer.Items.Count - 1]);
                    }
                    else
                    {
                        btnScrollToRight.Visibility = System.Windows.Visibility.Collapsed;
                    }
                }
                else
                {
                    btnScrollToRight.Visibility = System.Windows.Visibility.Collapsed;
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.ChangeScrollButtons, ex.Message);
            }
        }

        private void btnScrollToRight_PreviewMouseLeftButtonDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
        }

        /// <summary>
        /// Shows the site-level audit entries whose Action contains the localized site-columns
        /// marker. string.Contains compares ordinally and case-sensitively, so the marker must
        /// match the stored action text exactly. The matches go to the site/list audit grid with
        /// the site-columns header. BindSiteContentTypes, BindSitePermissions, BindSiteFeatures,
        /// BindSiteWebPart, BindSiteWorkFlows and BindSiteUserAlerts follow this same pattern.
        /// </summary>
        public void BindSiteColumns()
        {
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                if (detailViewModel != null)
                {
                    // ToList takes a snapshot, so later changes to _auditLogItems do not change
                    // what the grid shows.
                    var result = detailViewModel._auditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSiteColumns_item_Action)).ToList();
                    BindColumns(result, detailViewModel, MultilingualResources.UserHistoryView_BindSiteColumns_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.BindSiteColumns, ex.Message);
            }
        }

        /// <summary>
        /// Same filtering pattern as BindSiteColumns, using the content-types marker and header.
        /// </summary>
        public void BindSiteContentTypes()
        {
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                if (detailViewModel != null)
                {
                    var result = detailViewModel._auditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSiteContentTypes_item_Action)).ToList();
                    BindColumns(result, detailViewModel, MultilingualResources.UserHistoryView_BindSiteContentTypes_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.BindSiteContentTypes, ex.Message);
            }
        }

        /// <summary>
        /// Same filtering pattern, picking entries whose Action contains the permissions marker.
        /// </summary>
        public void BindSitePermissions()
        {
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                if (detailViewModel != null)
                {
                    var result = detailViewModel._auditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSitePermissions_item_Action)).ToList();
                    BindColumns(result, detailViewModel, MultilingualResources.UserHistoryView_BindSitePermissions_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.BindSitePermissions, ex.Message);
            }
        }

        /// <summary>
        /// Same filtering pattern, picking entries whose Action contains the features marker.
        /// </summary>
        public void BindSiteFeatures()
        {
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                if (detailViewModel != null)
                {
                    var result = detailViewModel._auditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSiteFeatures_item_Action)).ToList();
                    BindColumns(result, detailViewModel, MultilingualResources.UserHistoryView_BindSiteFeatures_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.BindSiteFeatures, ex.Message);
            }
        }

        /// <summary>
        /// Same filtering pattern for web part entries.
        /// </summary>
        public void BindSiteWebPart()
        {
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                if (detailViewModel != null)
                {
                    var result = detailViewModel._auditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSiteWebPart_item_Action)).ToList();
                    BindColumns(result, null, MultilingualResources.UserHistoryView_BindSiteWebPart_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Of365Constants.CurrentClassName, Document.BindSiteWebPart, ex.Message);
            }
        }

        /// <summary>
        /// Same filtering pattern for workflow entries.
        /// </summary>
        public void BindSiteWorkFlows()
        {
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                if (detailViewModel != null)
                {
                    var result = detailViewModel._auditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSiteWorkFlows_item_Action)).ToList();
                    BindColumns(result, null, MultilingualResources.UserHistoryView_BindSiteWorkFlows_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Document.CurrentClassName, Document.BindWorkFlows, ex.Message);
            }
        }

        /// <summary>
        /// Same filtering pattern for user alert entries.
        /// </summary>
        public void BindSiteUserAlerts()
        {
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                if (detailViewModel != null)
                {
                    var result = detailViewModel._auditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSiteUserAlerts_item_Action)).ToList();
                    BindColumns(result, null, MultilingualResources.UserHistoryView_BindSiteUserAlerts_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Of365Constants.CurrentClassName, Document.BindSiteUserAlerts, ex.Message);
            }
        }

        /// <summary>
        /// Shared display step for every audit subset. The main audit grid is hidden,
        /// gSiteListAuditResult is shown, and its content is replaced by a new
        /// SiteOrListAuditLogView. The new view model takes its header from this page's selected
        /// path entry and its header title from the title argument. The filtered entries are loaded
        /// only after the view is in place. SelectedSiteInfo must be set on this page's view model.
        /// </summary>
        private void BindColumns(List<SiteOrListAuditLogModel> filteredItems, UsersHistoryViewModel detailViewModel, string title)
        {
            try
            {
                var currentSiteAuditLogView = (Application.Current.MainWindow as DockitMigrator.MainWindow).mWindow.Content
                    as MainPage;
                var context = this.DataContext as UsersHistoryViewModel;
                this.gAuditResult.Visibility = Visibility.Collapsed;
                this.gSiteListAuditResult.Visibility = Visibility.Visible;
                var timeStampLogView = new SiteOrListAuditLogView();
                var timeStampLogViewModel = new SiteOrListAuditLogViewModel();
                // The header always comes from this page's SelectedSiteInfo, including when the
                // entries come from a list-level ProjectHistoryDetailsViewModel.
                timeStampLogViewModel.Header = context.SelectedSiteInfo.WebTitle;
                timeStampLogViewModel.HeaderTitle = title;
                timeStampLogView.DisplayGridView();
                timeStampLogView.DataContext = timeStampLogViewModel;

                if (gSiteListAuditResult.Children.Count > 0)
                {
                    gSiteListAuditResult.Children.Clear();
                }
                // Clearing the grid first keeps only the newest audit subset on screen.
                this.gSiteListAuditResult.Children.Insert(0, timeStampLogView);
                timeStampLogViewModel.LoadByEntities(filteredItems);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, Document.TryToGetLogView, ex.Message);
            }
        }

        /// <summary>
        /// List-level counterpart of the site methods. It reads AuditLogItems from the given detail
        /// view model and passes the entries whose Action contains the columns marker to the
        /// private three-argument BindColumns. A null context does nothing. The call resolves to
        /// the private overload because it takes three arguments.
        /// </summary>
        public void BindColumns(ProjectHistoryDetailsViewModel context)
        {
            try
            {
                if (context != null)
                {
                    // This overload uses its own columns action marker but the site-columns
                    // header.
                    var result = context.AuditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindColumns_item_Action)).ToList();
                    this.BindColumns(result, null, MultilingualResources.UserHistoryView_BindSiteColumns_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Of365Constants.CurrentClassName, Document.BindColumns, ex.Message);
            }
        }

        /// <summary>
        /// Views are matched with the audit-views marker and shown under the views header.
        /// </summary>
        public void BindViews(ProjectHistoryDetailsViewModel context)
        {
            try
            {
                if (context != null)
                {
                    var result = context.AuditLogItems.Where(t => t.Action.Contains(MultilingualResources.DockitRESTApi_Audit_Views)).ToList();
                    BindColumns(result, null, MultilingualResources.UserHistoryView_BindViews_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Of365Constants.CurrentClassName, Document.BindViews, ex.Message);
            }
        }

        /// <summary>
        /// Content type entries are matched with the list-level content-types marker.
        /// </summary>
        public void BindContentTypes(ProjectHistoryDetailsViewModel context)
        {
            try
            {
                if (context != null)
                {
                    var result = context.AuditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindContentTypes_item_Action)).ToList();
                    BindColumns(result, null, MultilingualResources.UserHistoryView_BindContentTypes_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Of365Constants.CurrentClassName, Document.BindContentTypes, ex.Message);
            }
        }

        /// <summary>
        /// The list-level features view uses the same marker and header as BindSiteFeatures.
        /// </summary>
        public void BindFeatures(ProjectHistoryDetailsViewModel context)
        {
            try
            {
                if (context != null)
                {
                    var result = context.AuditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSiteFeatures_item_Action)).ToList();
                    BindColumns(result, null, MultilingualResources.UserHistoryView_BindSiteFeatures_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Of365Constants.CurrentClassName, Document.BindFeatures, ex.Message);
            }
        }

        /// <summary>
        /// Web part entries use the same marker and header as the site-level method.
        /// </summary>
        public void BindWebPart(ProjectHistoryDetailsViewModel context)
        {
            try
            {
                if (context != null)
                {
                    var result = context.AuditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSiteWebPart_item_Action)).ToList();
                    BindColumns(result, null, MultilingualResources.UserHistoryView_BindSiteWebPart_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Of365Constants.CurrentClassName, Document.BindWebPart, ex.Message);
            }
        }

        /// <summary>
        /// Workflow entries use the same marker and header as the site-level method.
        /// </summary>
        public void BindWorkFlows(ProjectHistoryDetailsViewModel context)
        {
            try
            {
                if (context != null)
                {
                    var result = context.AuditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSiteWorkFlows_item_Action)).ToList();
                    BindColumns(result, null, MultilingualResources.UserHistoryView_BindSiteWorkFlows_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Of365Constants.CurrentClassName, Document.BindWorkFlows, ex.Message);
            }
        }

        /// <summary>
        /// User alert entries use the same marker and header as the site-level method.
        /// </summary>
        public void BindUserAlerts(ProjectHistoryDetailsViewModel context)
        {
            try
            {
                if (context != null)
                {
                    var result = context.AuditLogItems.Where(t => t.Action.Contains(MultilingualResources.UserHistoryView_BindSiteUserAlerts_item_Action)).ToList();
                    BindColumns(result, null, MultilingualResources.UserHistoryView_BindSiteUserAlerts_Header);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Of365Constants.CurrentClassName, Document.BindUserAlerts, ex.Message);
            }
        }

        /// <summary>
        /// Post-migration verification. The job settings are read from the time-stamp folder, a
        /// SharePoint Online claims context is created for the target URL, and the first file
        /// matching the resource pattern is used as the source. If no file matches, sourceFile is
        /// null. Verification starts only when MountAsync reports success. Any failure is caught
        /// and logged.
        /// </summary>
        private async void btnVerifyMigration_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                var detailViewModel = this.DataContext as UsersHistoryViewModel;
                // The settings come from the same project-folder and file-name resources that
                // OpenExportedFolder uses, so both read the same file.
                var projSettings = await Core.XmlSerializationManager<ProjectSettings>.DeserializeAsync(System.IO.Path.Combine(detailViewModel.TimeStampLogFolderPath, MultilingualResources.UserHistoryView_projectFileD, MultilingualResources.UserHistoryView_settingFiles));
                var claimsContext = await SPOnlineClaimsContext.CreateContextAsync(projSettings.Url, true);
                // Directory.GetFiles searches only the top folder, and the order of its results is
                // not guaranteed, so with several matching files the source is whichever is
                // returned first.
                string sourceFile = System.IO.Directory.GetFiles(detailViewModel.TimeStampLogFolderPath, MultilingualResources.UserHistoryView_VerifyMigration_FilePattern).FirstOrDefault();
                var verifier = new FileSystemSourcePostMigrationVerifier(claimsContext, projSettings, sourceFile);
                // CommenceAsync runs only after MountAsync has returned true.
                if (await verifier.MountAsync())
                {
                    await verifier.CommenceAsync();
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Document.CurrentClassName, nameof(btnVerifyMigration_Click), ex.Message);
            }
        }
    }
}
