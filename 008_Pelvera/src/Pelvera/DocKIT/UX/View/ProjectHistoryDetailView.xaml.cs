/*
 * Code-behind for a page that shows one finished job in detail, working against a
 * ProjectHistoryDetailsViewModel in DataContext and against the _mainViewModel of the MainPage
 * hosted in the main window's scStack. The replication source combo switches between a
 * documents-and-logs layout and a site-audit layout. BindLogFile lists the subfolders of a
 * directory into manifestFolders; a double click on one then calls GetLogValues, which loads that
 * folder's log file into the rich text box. The result grid is filtered by search text and the
 * failed and warning checkboxes, and every change refreshes the CollectionViewSource. Other
 * handlers navigate back to the history list, delete Azure blob containers and queues, show the
 * stored project settings, load site or list audit logs and run a post-migration verification
 * against the target site.
 */
namespace Pelvera.DocKIT.UX.View
{
    using System;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Threading.Tasks;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;
    using System.Windows.Documents;
    using System.Windows.Input;
    using DockitMigrator;
    using Logging = Pelvera.DocKIT.Core.Logging;
    using Pelvera.DocKIT.Core;
    using Pelvera.DocKIT.Core.Azure;
    using Pelvera.DocKIT.Core.Settings;
    using Pelvera.DocKIT.Core.SharePoint;
    using Pelvera.DocKIT.Core.Utilities;
    using Pelvera.DocKIT.UX.Model;
    using Pelvera.DocKIT.UX.ViewModel;
    using Pelvera.DocKIT.Utilities.RequestManagement;
    using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;

    /// <summary>
    /// Interaction logic for ProjectHistoryDetailView.xaml
    /// </summary>
    public partial class ProjectHistoryDetailView : Page
    {
        /// <summary>
        /// Collection behind _manifestFolderList. BindLogFile creates it lazily, clears it and
        /// refills it on each call, and touches it only inside dispatcher callbacks because it is
        /// bound to a UI list.
        /// </summary>
        private ObservableCollection<ManifestFolder> manifestFolders;

        /// <summary>
        /// The constructor does not set DataContext. The handlers below cast it to
        /// ProjectHistoryDetailsViewModel and either skip their work or fail into their catch
        /// blocks when it is something else.
        /// </summary>
        public ProjectHistoryDetailView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Switches the visible tabs for the selected view
        /// </summary>
        private void _cmbReplicationSource_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            String selectedValue = _cmbReplicationSource.SelectedValue.ToString().Trim();
            // Every handler reaches the shared view model through scStack.Content cast to
            // MainPage, so it depends on the main window hosting a MainPage at that moment.
            MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
            // Index 0 shows the documents and logs tabs and hides the Azure log border, the
            // manifest folder list and the rich text box. Any other index hides those two tabs,
            // shows the site audit tab, shows the Azure log border and the folder list, and
            // registers a navigation entry under Labelconstants.SiteOrListAudit.
            if (_cmbReplicationSource.SelectedIndex == 0)
            {
                // SelectionChanged can fire while the XAML is still loading, before later named
                // elements are assigned, so each tab is null-checked before use.
                if (_tabDocuments != null)
                {
                    _tabDocuments.Visibility = Visibility.Visible;
                }

                (mainWindow.scStack.Content as MainPage)._mainViewModel.HistorybdrAzureLogVisibility = Visibility.Collapsed;
                (mainWindow.scStack.Content as MainPage)._mainViewModel.HistoryManifestFoldersVisibility = Visibility.Collapsed;
                (mainWindow.scStack.Content as MainPage)._mainViewModel.HistoryRTBVisibility = Visibility.Collapsed;

                if (_tabLogs != null)
                {
                    _tabLogs.Visibility = Visibility.Visible;
                }

                if (_tabSiteAuditLogs != null)
                {
                    _tabSiteAuditLogs.Visibility = Visibility.Collapsed;
                }
            }
            else
            {
                if (_tabDocuments != null)
                {
                    _tabDocuments.Visibility = Visibility.Collapsed;
                }

                (mainWindow.scStack.Content as MainPage)._mainViewModel.HistorybdrAzureLogVisibility = Visibility.Visible;
                (mainWindow.scStack.Content as MainPage)._mainViewModel.HistoryManifestFoldersVisibility = Visibility.Visible;
                (mainWindow.scStack.Content as MainPage)._mainViewModel.HistoryRTBVisibility = Visibility.Collapsed;
                (mainWindow.scStack.Content as MainPage)._mainViewModel.AddOrUpdateUcrNavigationItem(string.Empty, null, Labelconstants.SiteOrListAudit);

                if (_tabLogs != null)
                {
                    _tabLogs.Visibility = Visibility.Collapsed;
                }

                if (_tabSiteAuditLogs != null)
                {
                    _tabSiteAuditLogs.Visibility = Visibility.Visible;
                }
            }
        }

        /// <summary>
        /// Lists the manifest folders under the given path.
        /// </summary>
        public async Task BindLogFile(string filePath)
        {
            // A blank path or a directory that does not exist does nothing, which leaves the
            // previous list and ItemsSource as they were.
            if (filePath.Trim() != string.Empty && Directory.Exists(filePath))
            {
                try
                {
                    DirectoryInfo directoryInfo = new DirectoryInfo(filePath);
                    // Awaiting the DispatcherOperation waits until the callback has run, so the
                    // clear finishes before any item is added. WPF requires a bound
                    // ObservableCollection to be changed on the UI thread.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() => 
                        {
                            if (manifestFolders == null)
                            {
                                manifestFolders = new ObservableCollection<ManifestFolder>();
                            }

                            if (manifestFolders.Count > 0)
                            {
                                manifestFolders.Clear();
                            }
                        }));

                    // Only immediate subfolders are listed, not nested ones. Each folder is added
                    // in its own awaited dispatcher call, which keeps enumeration order. For
                    // example, a path holding folders A and B yields two items named A and B, each
                    // with its full path.
                    foreach (var directory in directoryInfo.EnumerateDirectories())
                    {
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            if (manifestFolders == null)
                            {
                                manifestFolders = new ObservableCollection<ManifestFolder>();
                            }

                            // Path is the value the double-click handler later passes to
                            // GetLogValues.
                            ManifestFolder manifestFolder = new ManifestFolder();
                            manifestFolder.Name = directory.Name;
                            manifestFolder.Path = directory.FullName;
                            manifestFolders.Add(manifestFolder);
                        }));
                    }

                    // ItemsSource is assigned only after the loop completes, and after the first
                    // call it is the same collection instance each time.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        if (_manifestFolderList != null)
                        {
                            _manifestFolderList.ItemsSource = this.manifestFolders;
                        }
                    }));
                }
                catch (Exception ex)
                {
                    // Enumeration errors such as denied access are logged with an empty Guid and
                    // swallowed. Items added before the error stay in the collection.
                    Logging.LogService.ActiveLogWriter.WriteError(
                        Guid.Empty,
                        Labelconstants.Dockit,
                        Labelconstants.ErrorWhileReadingAzureLog,
                        new string[] { Labelconstants.ErrorWhileFetchingAzure, ex.Message });
                }
            }
        }

        /// <summary>
        /// Read Azure log file path and fetched content of file.
        /// </summary>
        public void GetLogValues(string path)
        {
            // The work runs through Task.Run and no task is returned, so the caller gets control
            // back at once, cannot await the load, and sees failures only in the log.
            Task.Run(async () =>
            {
                // Shared by both dispatcher callbacks. If no file matches it stays empty,
                // File.Exists then returns false, and the rich text box keeps its old content.
                String filePath = string.Empty;
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        try
                        {
                            DirectoryInfo directoryInfo = new DirectoryInfo(path);
                            foreach (var file in directoryInfo.EnumerateFiles())
                            {
                                // string.Equals compares ordinally and case-sensitively, so only
                                // an extension spelled exactly ".Log" matches. The first match in
                                // enumeration order wins.
                                if (file.Extension.Equals(".Log"))
                                {
                                    filePath = file.FullName;
                                    break;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Labelconstants.Dockit, Labelconstants.ErrorWhileFindingAzureLog, new string[] { Labelconstants.ErrorWhileFetchingAzure, ex.Message });
                        }
                    }));

                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    try
                    {
                        if (File.Exists(filePath))
                        {
                            // The range spans the whole document, so Load replaces all existing
                            // content with the file read as plain text.
                            TextRange range = new TextRange(_richTextBox.Document.ContentStart, _richTextBox.Document.ContentEnd);

                            // The file's existence was checked just above. Any error while opening
                            // or loading is caught and logged below.
                            FileStream fStream = new FileStream(filePath, FileMode.OpenOrCreate);
                            range.Load(fStream, DataFormats.Text);
                            fStream.Close();
                            fStream.Dispose();
                        }
                    }
                    catch (Exception ex)
                    {
                        Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Labelconstants.Dockit, Labelconstants.ErrorWhileReadingAzureLog, new string[] { Labelconstants.ErrorWhileFetchingAzure, ex.Message });
                    }
                }));
            });
        }

        /// <summary>
        /// Handle double click event
        /// </summary>
        private void _manifestFolderList_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // SelectedItem is null when the double click lands on empty space, and then nothing
            // happens.
            ManifestFolder manifestFolder = _manifestFolderList.SelectedItem as ManifestFolder;
            if (manifestFolder != null)
            {
                // Puts the main view model into log-reading mode: the back button is shown, a
                // navigation entry under Labelconstants.MigrationLog is added, the folder list is
                // hidden, and the Azure log border and rich text box are shown.
                MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
                (mainWindow.scStack.Content as MainPage)._mainViewModel.goBackVisible = System.Windows.Visibility.Visible;
                (mainWindow.scStack.Content as MainPage)._mainViewModel.AddOrUpdateUcrNavigationItem(string.Empty, null, Labelconstants.MigrationLog);
                (mainWindow.scStack.Content as MainPage)._mainViewModel.HistorybdrAzureLogVisibility = Visibility.Visible;
                (mainWindow.scStack.Content as MainPage)._mainViewModel.HistoryManifestFoldersVisibility = Visibility.Collapsed;
                (mainWindow.scStack.Content as MainPage)._mainViewModel.HistoryRTBVisibility = Visibility.Visible;

                // This returns before the file is read, and the text appears once the background
                // task's dispatcher calls run.
                GetLogValues(manifestFolder.Path);
            }
        }

        /// <summary>
        /// Handle InTextComposition
        /// </summary>
        private void _txtNumberSite_PreviewTextInput(object sender, TextCompositionEventArgs ve)
        {
            // Setting Handled in PreviewTextInput stops the typed text from reaching the box
            // whenever FileProperties.IsTextInteger rejects it.
            ve.Handled = !FileProperties.IsTextInteger(ve.Text);
        }

        /// <summary>
        /// This method will redirect main page to HistoryView page.
        /// Based on user job type, it will redirct corresponding History view page.
        /// </summary>
        private void Button_HistoryViewClick(object sender, RoutedEventArgs e)
        {
            try
            {
                MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
                // Navigation happens only when the main view model already holds a
                // ProjectHistoryVModel; otherwise the click does nothing.
                if ((mainWindow.scStack.Content as MainPage)._mainViewModel.ProjectHistoryVModel != null ||
                    (mainWindow.scStack.Content as MainPage)._mainViewModel.ProjectHistoryVModel != null)
                {
                    ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;
                    if (projectHistoryDetailsViewModel != null)
                    {
                        // Migration jobs, and OneDrive jobs whose user type is Migration, return
                        // to the project histories list. Every other job type goes to the users
                        // history view.
                        if (projectHistoryDetailsViewModel.JobType == JobType.Migration || (projectHistoryDetailsViewModel.JobType == JobType.OneDrive && projectHistoryDetailsViewModel.JobUserType == JobUserType.Migration))
                        {
                            // A new view is built on each click, but it is bound to the view model
                            // kept on the main view model, so that model's job category and filter
                            // value carry over.
                            ProjectHistoriesView projectHistoriesView = new ProjectHistoriesView();
                            ProjectHistoriesViewModel projectHistoriesViewModel = (mainWindow.scStack.Content as MainPage)._mainViewModel.ProjectHistoryVModel;
                            projectHistoriesView.DataContext = null;
                            projectHistoriesView.DataContext = projectHistoriesViewModel;
                            // The job category is copied before NavigateToHistoryView runs, and
                            // the stored _filterValue is passed to it.
                            projectHistoriesView._jobCategory = projectHistoriesViewModel.JobCategory;
                            projectHistoriesView.NavigateToHistoryView(projectHistoriesViewModel._filterValue);
                            (mainWindow.scStack.Content as MainPage)._mainFrame.Navigate(projectHistoriesView);
                        }
                        else
                        {
                            // The view starts in the OneDrive layout: Azure stores hidden, the
                            // user results message, the OneDrive label and an auto-height second
                            // row.
                            UsersHistoryView usersHistoryView = new UsersHistoryView();
                            UsersHistoryViewModel usersHistoryViewModel = (mainWindow.scStack.Content as MainPage)._mainViewModel.UsersHistoryViewModel;
                            usersHistoryView.Grid_AzureStores.Visibility = Visibility.Collapsed;
                            usersHistoryView.TextBlock_ResultText.Text = Labelconstants.UserResultsContainerMessage;
                            usersHistoryView.label.Text = Labelconstants.OneDriveGridViewContainerMessage;
                            usersHistoryView.GridViewRow2.Height = GridLength.Auto;
                            usersHistoryView.DataContext = null;
                            usersHistoryView.DataContext = usersHistoryViewModel;
                            // Replication jobs switch to the grid layout. Azure stores are shown,
                            // the result text is cleared, the OneDrive, SPO and Azure File tabs
                            // are hidden and the second row takes star height, and then the grid,
                            // group style and SPO summary are set up in that order. A null
                            // _jobSettings falls through to the OneDrive view.
                            if (usersHistoryViewModel._jobSettings != null && usersHistoryViewModel._jobSettings.MigrationJobType == JobType.Replication)
                            {
                                usersHistoryView.Grid_AzureStores.Visibility = Visibility.Visible;
                                usersHistoryView.TextBlock_ResultText.Text = string.Empty;
                                usersHistoryView.label.Text = Labelconstants.ReplicationGridViewContainerMessage;
                                usersHistoryView.tabOneDrive.Visibility = Visibility.Collapsed;
                                usersHistoryView.tabSPO.Visibility = Visibility.Collapsed;
                                usersHistoryView.tabAzureFile.Visibility = Visibility.Collapsed;
                                usersHistoryView.GridViewRow2.Height = new GridLength(1, GridUnitType.Star);
                                usersHistoryView.DisplayGridView();
                                usersHistoryView.CreateGroupStyle();
                                usersHistoryView.ChangeSPOSummaryView(usersHistoryViewModel);
                            }
                            else
                            {
                                usersHistoryView.DisplayOneDriveView();
                            }

                            (mainWindow.scStack.Content as MainPage)._mainFrame.Navigate(usersHistoryView);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure is logged with a fresh Guid and the user stays on this page.
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Labelconstants.Dockit, Labelconstants.ErrorWhileNavigatingToHistoryView, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Hides the error panel that DeleteAzure_Click shows when the deletion reports failure.
        /// </summary>
        private void CloseErrorButton_Click(object sender, RoutedEventArgs e)
        {
            _empty_sitelibrary.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Handle delete events
        /// </summary>
        private void DeleteAzure_Click(object sender, RoutedEventArgs e)
        {
            // Application.MainWindow checks thread access, so it is read here on the UI thread and
            // captured for the later dispatcher callback.
            MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
            ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;
            if (projectHistoryDetailsViewModel != null)
            {
                // The loading indicator is turned on before the background work starts and is
                // turned off in the dispatcher callback, in both the success and failure branches.
                projectHistoryDetailsViewModel.LoadingVisibility = Visibility.Visible;
                Task.Run(async () =>
                    {
                        String histroyPath = projectHistoryDetailsViewModel.MainFestFolderPath;
                        bool isBlobDeleted = false;
                        // Cleanup runs only when the path contains Labelconstants.Backslash.
                        // Before that, every occurrence of Labelconstants.Document is removed from
                        // the path. Otherwise isBlobDeleted stays false and the failure branch
                        // runs.
                        if (histroyPath.Contains(Labelconstants.Backslash))
                        {
                            histroyPath = histroyPath.Replace(Labelconstants.Document, string.Empty);
                            isBlobDeleted = await DeleteBlobContainerQueues.CleanBlobContainerAndQueuesAsync(histroyPath);
                        }

                        // The result is shown on the UI thread because it changes named controls
                        // and the main view model.
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                // On success the error panel is hidden and the containers-deleted
                                // message pops up. On failure the panel is shown and the migration
                                // jobs error message pops up. Each popup is shown only if the main
                                // view model exists.
                                if (isBlobDeleted)
                                {
                                    _empty_sitelibrary.Visibility = Visibility.Collapsed;
                                    if ((mainWindow.scStack.Content as MainPage)._mainViewModel != null)
                                    {
                                        (mainWindow.scStack.Content as MainPage)._mainViewModel.PopMessage = Labelconstants.AzureContainersDeletedMessage;
                                        (mainWindow.scStack.Content as MainPage)._mainViewModel.DisplayPopupMessage();
                                    }
                                }
                                else
                                {
                                    _empty_sitelibrary.Visibility = Visibility.Visible;
                                    if ((mainWindow.scStack.Content as MainPage)._mainViewModel != null)
                                    {
                                        (mainWindow.scStack.Content as MainPage)._mainViewModel.PopMessage = Labelconstants.MigrationJobsErrorMessage;
                                        (mainWindow.scStack.Content as MainPage)._mainViewModel.DisplayPopupMessage();
                                    }
                                }

                                projectHistoryDetailsViewModel.LoadingVisibility = Visibility.Collapsed;
                            }));
                    });
            }
        }

        /// <summary>
        /// Handle Export Site result action
        /// </summary>
        private void ExportSiteResult_Click(object sender, RoutedEventArgs e)
        {
            // DataContext is read outside the try block so the catch block can still use the model
            // to retry.
            ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;
            try
            {
                if (projectHistoryDetailsViewModel != null)
                {
                    String histroyPath = projectHistoryDetailsViewModel.MainFestFolderPath;
                    // The same path trimming as the delete handler: Labelconstants.Document is
                    // removed only when Labelconstants.Backslash appears in the path.
                    if (histroyPath.Contains(Labelconstants.Backslash))
                    {
                        histroyPath = histroyPath.Replace(Labelconstants.Document, string.Empty);
                    }

                    // Process.Start hands the folder path to the shell, which opens it in the
                    // default handler.
                    Process.Start(histroyPath);
                }
            }
            catch (Exception ex)
            {
                // On failure the error is logged, and the open is retried with the untrimmed
                // MainFestFolderPath.
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Labelconstants.Dockit, Labelconstants.ProjectHistoryDetailViewXaml, new string[] { ex.Message });
                if (projectHistoryDetailsViewModel != null)
                {
                    Process.Start(projectHistoryDetailsViewModel.MainFestFolderPath);
                }
            }
        }

        /// <summary>
        /// Shows the logs and refreshes them for the selected filters
        /// </summary>
        private void TabLogs_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // Switches from the audit container to the log grid, then re-runs the filter so the
            // grid reflects the current search text and checkboxes.
            _siteAuditLogGridConatiner.Visibility = Visibility.Collapsed;
            _logGridContainer.Visibility = Visibility.Visible;

            CollectionViewSourceRefresh();
        }

        /// <summary>
        /// Displays the item container grid style of list view items.
        /// </summary>
        public void DisplayGridView()
        {
            try
            {
                // FindResource throws when a key is missing, and the catch logs that. The as-casts
                // leave null when the resource has another type.
                _siteDisplay.Style = this.FindResource(ResourceTokenName.ComboBoxItemStyle) as Style;
                _siteDisplay.View = this.FindResource(ResourceTokenName.GridViewStyle) as GridView;
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Labelconstants.Dockit, Labelconstants.ErrorWhileDisplayingGridView, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Filters based on Source and ActionResult
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">FilterEventArgs</param>
        private void ProjectHistoryDetailException_CollectionViewSource_Filter(object sender, System.Windows.Data.FilterEventArgs e)
        {
            try
            {
                // An item that is not a ProjectHistoryDetailModel becomes null, the next member
                // access throws, and the catch rejects the item.
                ProjectHistoryDetailModel item = e.Item as ProjectHistoryDetailModel;
                String filterValue = string.Empty;
                // A missing box or null text gives an empty filter, and IndexOf with an empty
                // string returns 0, so every Source matches.
                if (_txtSearch == null || (_txtSearch != null && _txtSearch.Text == null))
                {
                    filterValue = string.Empty;
                }
                else
                {
                    filterValue = _txtSearch.Text;
                }

                int itemFieldValue = 0;
                // A non-numeric ActionResult parses to 0. For example, "-2" counts as failed and
                // "3" as a warning, while "0" or text passes only when both boxes are checked.
                int.TryParse(item.ActionResult, out itemFieldValue);
                // Every accepted row must contain the search text in Source, ignoring case, and
                // must have a trimmed SourceIndex different from Labelconstants.RootSourceIndex. A
                // null IsChecked makes .Value throw InvalidOperationException, which rejects the
                // item in the catch.
                if (_chkFailedItem.IsChecked.Value && _chkWarningItem.IsChecked.Value)
                {
                    // With both boxes checked, the result code is ignored entirely, so rows with
                    // result 0 are shown too.
                    e.Accepted = item.Source.IndexOf(filterValue, StringComparison.OrdinalIgnoreCase) >= 0 && item.SourceIndex.Trim() != Labelconstants.RootSourceIndex;
                }
                else if (_chkWarningItem.IsChecked.Value)
                {
                    e.Accepted = item.Source.IndexOf(filterValue, StringComparison.OrdinalIgnoreCase) >= 0 && item.SourceIndex.Trim() != Labelconstants.RootSourceIndex && itemFieldValue > 0;
                }
                else if (_chkFailedItem.IsChecked.Value)
                {
                    e.Accepted = item.Source.IndexOf(filterValue, StringComparison.OrdinalIgnoreCase) >= 0 && item.SourceIndex.Trim() != Labelconstants.RootSourceIndex && itemFieldValue < 0;
                }
                else
                {
                    // With neither box checked, every row is hidden.
                    e.Accepted = false;
                }
            }
            catch (Exception ex)
            {
                // The failure is logged once for each rejected item, so a systematic error writes
                // one entry per row.
                e.Accepted = false;
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Labelconstants.Dockit, Labelconstants.ProjectHistoryDetailException, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Txt_SearchSiteTextChanged
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">TextChangedEventArgs</param>
        private void Txt_SearchSiteTextChanged(object sender, TextChangedEventArgs e)
        {
            // Each keystroke re-runs the Filter handler over every item.
            CollectionViewSourceRefresh();
        }

        /// <summary>
        /// Refreshes the collection view source.
        /// </summary>
        public void CollectionViewSourceRefresh()
        {
            try
            {
                // The key must name a CollectionViewSource in this page's resources. A missing key
                // makes FindResource throw, which is logged below.
                CollectionViewSource collection = this.FindResource(Labelconstants.ProjectHistoryDetailCollection) as CollectionViewSource;
                if (collection == null)
                {
                    return;
                }

                ICollectionView dataView = collection.View;
                // View stays null until the source has a collection to wrap, and in that case
                // nothing is refreshed.
                if (dataView != null)
                {
                    dataView.Refresh();
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Labelconstants.Dockit, Labelconstants.ErrorWhileRefreshingCollection, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// SiteAuditLogs_Click
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">RoutedEventArgs</param>
        private void SiteAuditLogs_Click(object sender, RoutedEventArgs e)
        {
            this.ProjectHistoryAuditLogList();
        }

        /// <summary>
        /// Loads the site or list audit log view.
        /// </summary>
        private void ProjectHistoryAuditLogList()
        {
            try
            {
                // Each call builds a new audit view and view model and replaces anything already
                // hosted, so the container holds at most one audit view. A null DataContext or
                // CurrentSiteInfo throws, and the error is logged.
                ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;
                SiteOrListAuditLogView siteOrListAuditLogView = new SiteOrListAuditLogView();
                SiteOrListAuditLogViewModel siteOrListAuditLogViewModel = new SiteOrListAuditLogViewModel();
                siteOrListAuditLogView.DisplayGridView();
                siteOrListAuditLogView.DataContext = siteOrListAuditLogViewModel;
                if (_siteAuditLogGridConatiner.Children.Count > 0)
                {
                    _siteAuditLogGridConatiner.Children.Clear();
                }

                _siteAuditLogGridConatiner.Children.Insert(0, siteOrListAuditLogView);
                SPOListInformationModel spoListInformationModel = new SPOListInformationModel();
                // The web and list ids come from the job's current site, and LoadObjects receives
                // them together with the history path before Load runs.
                spoListInformationModel.WebId = projectHistoryDetailsViewModel.CurrentSiteInfo.WebID;
                spoListInformationModel.ListId = projectHistoryDetailsViewModel.CurrentSiteInfo.ListID;
                siteOrListAuditLogViewModel.LoadObjects(spoListInformationModel, projectHistoryDetailsViewModel._historyPath);
                siteOrListAuditLogViewModel.Load();
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Labelconstants.AuditLogCategory, Labelconstants.ErrorWhileLoadingAuditLog, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Try to get Audit log list and group by header
        /// </summary>
        public async void TryGetAuditListLog()
        {
            // As an async void method, callers cannot await it, and every failure, including a
            // null DataContext, ends in the catch.
            try
            {
                ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;
                SiteOrListAuditLogView siteOrListAuditLogView = new SiteOrListAuditLogView();
                SiteOrListAuditLogViewModel siteOrListAuditLogViewModel = new SiteOrListAuditLogViewModel();
                siteOrListAuditLogView.DisplayGridView();
                siteOrListAuditLogView.DataContext = siteOrListAuditLogViewModel;
                if (_siteAuditLogGridConatiner.Children.Count > 0)
                {
                    _siteAuditLogGridConatiner.Children.Clear();
                }

                _siteAuditLogGridConatiner.Children.Insert(0, siteOrListAuditLogView);
                SPOListInformationModel spoListInformationModel = new SPOListInformationModel();
                spoListInformationModel.WebId = projectHistoryDetailsViewModel.CurrentSiteInfo.WebID;
                spoListInformationModel.ListId = projectHistoryDetailsViewModel.CurrentSiteInfo.ListID;
                siteOrListAuditLogViewModel.LoadObjects(spoListInformationModel, projectHistoryDetailsViewModel._historyPath);
                // The audit view model is loaded first, and only then are its items copied to the
                // details view model and the replication audit values bound.
                await siteOrListAuditLogViewModel.LoadAsync();
                // The new ObservableCollection is a separate collection object from the audit view
                // model's list, although both hold the same item instances.
                projectHistoryDetailsViewModel.AuditLogItems = new ObservableCollection<SiteOrListAuditLogModel>(siteOrListAuditLogViewModel.AuditLogItems);
                await projectHistoryDetailsViewModel.BindReplicationAuditValues();
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Labelconstants.AuditLogCategory, Labelconstants.ErrorWhileLoadingAuditLog, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Shows the site audit logs
        /// </summary>
        private void BackLogs_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // The reverse of TabLogs_Click. It also rebuilds the audit view on each click.
            _logGridContainer.Visibility = Visibility.Collapsed;
            _siteAuditLogGridConatiner.Visibility = Visibility.Visible;
            this.ProjectHistoryAuditLogList();
        }

        /// <summary>
        /// Handles Open log file location actions
        /// </summary>
        private void OpenLogFileLocation(object sender, System.Windows.RoutedEventArgs e)
        {
            ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;
            try
            {
                if (projectHistoryDetailsViewModel != null)
                {
                    String histroyPath = projectHistoryDetailsViewModel._historyPath;
                    DirectoryInfo directoryInfo = new DirectoryInfo(histroyPath);
                    // For OneDrive user jobs the parent folder is used; for example, a history
                    // path of C:\H\Job\User1 opens C:\H\Job.
                    if (projectHistoryDetailsViewModel.JobType == JobType.OneDrive && projectHistoryDetailsViewModel.JobUserType == JobUserType.User)
                    {
                        histroyPath = directoryInfo.Parent.FullName;
                    }
                    else if (histroyPath.EndsWith(Labelconstants.Backslash))
                    {
                        histroyPath = histroyPath.Replace(Labelconstants.Document, string.Empty);
                    }

                    // OpenPath is async void, so this returns at its first await and any later
                    // error is logged inside OpenPath.
                    OpenPath(histroyPath);
                }
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Labelconstants.Dockit, Labelconstants.ErrorWhileOpeningLogFileLocation, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Loads the project details stored in the given history folder.
        /// </summary>
        private async void OpenPath(string filePath)
        {
            try
            {
                // Reads the job's ProjectSettings from the Labelconstants.Credentials subfolder of
                // the given path. A missing or malformed file throws and is logged.
                ProjectSettings projectSettings = await XmlSerializationManager<ProjectSettings>.DeserializeAsync(Path.Combine(filePath, Labelconstants.Credentials, Labelconstants.projectsettingsxml));
                // The main page's details border and header are shown, and any existing details
                // view is removed, so only one project details view is hosted.
                MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
                (mainWindow.scStack.Content as MainPage)._bdrDetails.Visibility = Visibility.Visible;
                (mainWindow.scStack.Content as MainPage)._txtDetailsHeader.Visibility = Visibility.Visible;
                (mainWindow.scStack.Content as MainPage)._txtDetailsHeader.Text = Labelconstants.ProjectDetails;
                if ((mainWindow.scStack.Content as MainPage)._grdDetailsContainer.Children.Count > 0)
                {
                    (mainWindow.scStack.Content as MainPage)._grdDetailsContainer.Children.Clear();
                }

                ProjectDetailsView projectDetailsView = new ProjectDetailsView();
                // ChangeExpStyle(false) is applied before the view is bound or shown.
                projectDetailsView.ChangeExpStyle(false);
                ProjectDetailsViewModel projectDetailsViewModel = new ProjectDetailsViewModel();
                projectDetailsView.DataContext = null;
                projectDetailsViewModel._projectSettings = null;
                projectDetailsViewModel._projectSettings = projectSettings;
                // A blank or whitespace description is replaced with Labelconstants.NoDescription.
                // A null description throws here and goes to the catch.
                if (projectDetailsViewModel._projectSettings.Description.Trim().Equals(string.Empty))
                {
                    projectDetailsViewModel._projectSettings.Description = Labelconstants.NoDescription;
                }

                // SharePoint elements are always set up, while the Office 365 view is applied only
                // for jobs that are not replication.
                projectDetailsView.DisplaySharePointElements(projectSettings);
                if (projectSettings.MigrationJobType != JobType.Replication)
                {
                    projectDetailsView.Office365View();
                }

                projectDetailsView.DataContext = projectDetailsViewModel;
                // The folder path recorded on the view model is the same Credentials folder the
                // settings were read from.
                projectDetailsViewModel._projectFolderPath = Path.Combine(filePath, Labelconstants.Credentials);
                (mainWindow.scStack.Content as MainPage)._grdDetailsContainer.Children.Insert(0, projectDetailsView);
                // Threshold settings are bound after the view has been inserted and its folder
                // path set.
                projectDetailsViewModel.BindThresholdSettings();
            }
            catch (Exception ex)
            {
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Labelconstants.Dockit, Labelconstants.ErrorWhileLoadingProjectDetails, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Connects to the target site and runs the post-migration verification
        /// </summary>
        private async void LoadCredential_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;
                // Any failure here, including a null DataContext or missing settings file, is caught
                // and logged.
                var jobSettings = await XmlSerializationManager<ProjectSettings>.DeserializeAsync(Path.Combine(projectHistoryDetailsViewModel._historyPath, Labelconstants.Credentials, Labelconstants.projectsettingsxml));
                // This stays null unless cookies are obtained below, and in that case the verifier
                // is built with a null context.
                SPOnlineClaimsContext _targetContext = null;
                ICredentials targetCredentials = default(ICredentials);
                CookieContainer targetCookies = default(CookieContainer);

                // Product.Project is shared state, so after this line any code that reads it sees
                // this job's settings.
                Product.Project = jobSettings;
                // In SharedCookie mode the first GetCookiesAsync call passes false. It is repeated
                // with true when the result is null or holds at most one cookie; for example, a
                // container with a single cookie triggers the second call.
                if (Product.Project.profileManager.TargetAuthenticationMode == SPAuthenticationMode.SharedCookie)
                {
                    targetCookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.Url, false);

                    if (targetCookies == null || targetCookies.Count <= 1)
                    {
                        targetCookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.Url, true);
                    }
                }
                else if (string.IsNullOrWhiteSpace(Product.Project.profileManager.TargetProfileName) && Product.Project.profileManager.TargetAuthenticationMode != SPAuthenticationMode.SharedCookie)
                {
                    // The dialog is built, given a callback and shown on the dispatcher. The callback
                    // fills the credentials and cookies only when Result is true.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        // The dialog's URL text is set to the timeout error label.
                        CredentialDialog dialog = new CredentialDialog(Product.Project.Url, Product.Project.MigrationJobType, Product.Project.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, Product.Project.profileManager.TargetProfileName, true);
                        dialog.URLText = Labelconstants.TimeoutError;
                        dialog.OnSuccess = () =>
                        {
                            // The callback writes into the handler's captured locals, and only
                            // when the dialog reports success.
                            if (dialog.Result)
                            {
                                targetCredentials = dialog.Credentials;
                                targetCookies = dialog.Cookies;
                            }

                            dialog.Close();
                            return Task.FromResult(true);
                        };
                        // ShowDialog blocks until the dialog closes, so by the time the awaited
                        // dispatcher call completes, the callback has already set the credentials
                        // and cookies or left them empty.
                        dialog.ShowDialog();
                    }));
                }
                else
                {
                    // Browser mode derives cookies from the stored profile's user name and password.
                    // Other modes use the network credential alone, leaving the cookies null.
                    if (Product.Project.profileManager.TargetAuthenticationMode == SPAuthenticationMode.Browser)
                    {
                        // The stored profile is looked up by its trimmed name, and its credential
                        // is cast to NetworkCredential so MsOnlineClaimsHelper can use its user
                        // name and password.
                        targetCredentials = ProfileManagerBase.GetNetworkCredential(Product.Project.profileManager.TargetProfileName.Trim());
                        var createCred = ((NetworkCredential)targetCredentials);
                        var msOnlineClaimsHelper = new MsOnlineClaimsHelper(
                           Product.Project.Url,
                           createCred.UserName,
                           createCred.Password);
                        targetCookies = msOnlineClaimsHelper.CookieContainer;
                    }
                    else
                    {
                        targetCredentials = ProfileManagerBase.GetNetworkCredential(Product.Project.profileManager.TargetProfileName.Trim());
                    }
                }

                // A client context is created only when cookies exist, so any mode that produced
                // no cookies reaches the verifier with a null context.
                if (targetCookies != null)
                {
                    _targetContext = await SPOnlineClaimsContext.CreateContextAsync(Product.Project.Url, targetCookies);
                }

                // Takes the first file in the history folder that matches
                // Labelconstants.LogFileSearchPattern, or null if none exists.
                String logFile = Directory.GetFiles(projectHistoryDetailsViewModel._historyPath, Labelconstants.LogFileSearchPattern).FirstOrDefault();
                // CommenceAsync runs only after MountAsync reports true, and the using block
                // disposes the verifier whether or not verification ran.
                using (var mounter = new FileSystemSourcePostMigrationVerifier(_targetContext, jobSettings, logFile))
                {
                    if (await mounter.MountAsync())
                    {
                        await mounter.CommenceAsync();
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure in the sequence, whether in credentials, context creation or
                // verification, is logged under this handler's name.
                Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Labelconstants.Dockit, nameof(LoadCredential_Click), new string[] { ex.Message });
            }
        }
    }
}
