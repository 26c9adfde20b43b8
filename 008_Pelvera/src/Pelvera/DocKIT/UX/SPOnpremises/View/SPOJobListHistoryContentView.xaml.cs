/*
 * Code-behind for a WPF user control that shows a job's history. A menu switches between an
 * advanced log panel and a list of manifest folders, and visibility flags on the main page's view
 * model decide which history panes are shown. BindLogFile fills a shared collection with the
 * subfolders of a log directory on the UI dispatcher. Double-clicking one of those folders
 * switches to the rich text pane, and GetLogValues loads that folder's first .rtf file into it.
 * The advanced logging part cleans a manifest folder's blob containers and queues, opens the
 * folder, filters a hashing list by search text and two toggles, and rebuilds an audit-log child
 * view inside GridDetails.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Automation.Peers;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;

using DockitMigrator;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.SPOnpremises.View
{
    /// <summary>
    /// Interaction logic for SPOJobListHistoryContentView.xaml
    /// </summary>
    /// 

    public partial class SPOJobListHistoryContentView : UserControl
    {
        #region Properties

        /// <summary>
        /// Created lazily and then reused by BindLogFile, and only read or changed inside
        /// dispatcher callbacks. Because the same instance stays bound as
        /// lstManifestFolders.ItemsSource, clearing and refilling it updates the list without
        /// binding it again.
        /// </summary>
        ObservableCollection<Pelvera.DocKIT.UX.View.ManifestFolder> manifestFolders;

        #endregion

        #region Constructor
        public SPOJobListHistoryContentView()
        {
            InitializeComponent();

        }

        #endregion

        #region Events

        /// <summary>
        /// This method will be calle dwhen the selection changes for the ContentViewMenu list box control
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ContentViewSelectionChanged(object sender, SelectionChangedEventArgs e)
        {

            // SelectedValue is null when nothing is selected; Convert.ToString turns that into an
            // empty string. itemSelected is not used after this; the branch below depends only on
            // SelectedIndex.
            string itemSelected= Convert.ToString(this.ContentViewMenu.SelectedValue).Trim();

            // Index 0 shows the advanced log panel and hides job details. Every other index takes
            // the else branch, including -1 when nothing is selected. The named elements are
            // null-checked, so the handler still works if it is raised before those elements
            // exist.
            if (this.ContentViewMenu.SelectedIndex == 0)
            {

                //Visible Log Reader
                if (this.bdrAzureLog != null)
                { this.bdrAzureLog.Visibility = System.Windows.Visibility.Visible; }

                // This requires the main window to be a MainWindow whose frame hosts a MainPage.
                // Otherwise one of the casts yields null and the next line throws, because nothing
                // in this handler catches the exception.
                MainPage mainPage=((App.Current.MainWindow as MainWindow).mainWindowFrame.Content as MainPage);

                // In this branch the main page's flag is collapsed while the control's own
                // bdrAzureLog border is made visible. The else branch reverses both.
                mainPage._mainViewModel.HistorybdrAzureLogVisibility = System.Windows.Visibility.Collapsed;

                //Collapse Manifest Folders
                mainPage._mainViewModel.HistoryManifestFoldersVisibility = System.Windows.Visibility.Collapsed;

                //Collapse RTB Log
                mainPage._mainViewModel.HistoryRTBVisibility = System.Windows.Visibility.Collapsed;

                //Visible Azure Log UX
                if (this.bdrAdvancedAzureLog != null)
                { this.bdrAdvancedAzureLog.Visibility = System.Windows.Visibility.Visible; }

                //Collapse Job Details
                if (this.brdrJobDetails != null)
                { this.brdrJobDetails.Visibility = System.Windows.Visibility.Collapsed; }


            }
            else
            {
                //Collapse Log Reader
                if (this.bdrAzureLog != null)
                { this.bdrAzureLog.Visibility = System.Windows.Visibility.Collapsed; }

                // This uses the same main-window-to-MainPage path as the index-0 branch and has
                // the same requirement.
                MainPage mainPage = ((App.Current.MainWindow as MainWindow).mainWindowFrame.Content as MainPage);

                mainPage._mainViewModel.HistorybdrAzureLogVisibility = System.Windows.Visibility.Visible;

                //Visible Manifest Folders
                mainPage._mainViewModel.HistoryManifestFoldersVisibility = System.Windows.Visibility.Visible;

                //Collapse RTB Log
                mainPage._mainViewModel.HistoryRTBVisibility = System.Windows.Visibility.Collapsed;
            //Changed the Azure log UX values 
            mainPage._mainViewModel.AddOrUpdateUcrNavigationItem(string.Empty, null, Constants.Log);

                //Collapse Azure Log UX
                if (this.bdrAdvancedAzureLog != null)
                { this.bdrAdvancedAzureLog.Visibility = System.Windows.Visibility.Collapsed; }

                // Job details appear only outside index 0, in place of the advanced log UI
                // collapsed just above.
                if (this.brdrJobDetails != null)
                { this.brdrJobDetails.Visibility = System.Windows.Visibility.Visible; }


            }



        }

        /// <summary>
        /// This method will be called asynchronously to bind the Log History file
        /// </summary>
        /// <param name="filePath"></param>
        /// <returns></returns>
        public async Task BindLogFile(string filePath)
        {
            // filePath must not be null, because Trim is called outside the try. An empty,
            // whitespace-only or missing directory path makes the method return without touching
            // the collection or the list.
            if (filePath.Trim() != String.Empty && Directory.Exists(filePath))
            {
                // Directory work runs on the caller's thread, while every change to the collection
                // is sent to the UI dispatcher. Awaiting each BeginInvoke waits until that
                // delegate has run, so clearing, adding and binding happen in this order.
                try
                {
                    DirectoryInfo folderInfo = new DirectoryInfo(filePath);

                    // The list is cleared first so that binding a second directory replaces the
                    // earlier folders instead of adding to them.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        if (manifestFolders == null)
                        { manifestFolders = new ObservableCollection<ManifestFolder>(); }

                        if (manifestFolders.Count > 0)
                        { manifestFolders.Clear(); }

                    }));

                    // Only immediate subdirectories are listed, and files are ignored. Each folder
                    // is added in its own dispatcher call. If enumeration fails partway, the catch
                    // below logs the error and the folders already added stay in the collection.
                    foreach (DirectoryInfo childFolderInfo in folderInfo.EnumerateDirectories())
                    {
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            // This check repeats the lazy creation, so each dispatched delegate
                            // can run on its own.
                            if (manifestFolders == null)
                            { manifestFolders = new ObservableCollection<ManifestFolder>(); }

                            // Name is the folder's last path segment, and Path is its full path.
                            // The double-click handler later passes Path to GetLogValues.
                            ManifestFolder folder = new ManifestFolder();
                            folder.Name = childFolderInfo.Name;
                            folder.Path = childFolderInfo.FullName;
                            manifestFolders.Add(folder);

                        }));
                    }


                    // ItemsSource is set after all folders have been added. Because it is the same
                    // collection each time, the list shows later Clear and Add calls without being
                    // bound again.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        if (this.lstManifestFolders != null)
                        { this.lstManifestFolders.ItemsSource = manifestFolders; }

                    }));

                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ActiveMigrationLogCategory, "SPOJobListHistoryContentView BindLogFile() throws an exception", "File Location :: Code Behind", ex.Message);
                }
            }
        }


        /// <summary>
        /// This method will be called to load the Log Values for teh selected Folder
        /// </summary>
        /// <param name="path"></param>
        public void GetLogValues(string path)
        {

            // The work is started and not awaited, so the method returns at once and its callers
            // cannot wait for the log to load. Both steps below still run on the UI dispatcher.
            Task.Run(async () =>
            {
                // This is shared by both dispatcher delegates. The second delegate runs only after
                // the first has finished, so it sees the path that the first one found.
                string filePath = string.Empty;

                await Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                {
                    try
                    {
                        DirectoryInfo dirInfo = new DirectoryInfo(path);

                        // This takes the first file whose extension is exactly ".rtf", compared
                        // case-sensitively, so "LOG.RTF" is skipped. If no file matches, filePath
                        // stays empty.
                        foreach (FileInfo file in dirInfo.EnumerateFiles())
                        {
                            if (file.Extension.Equals(".rtf"))
                            {
                                filePath = file.FullName;
                                break;
                            }
                        }

                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ActiveMigrationLogCategory, "SPOJobListHistorylication View ContentView_Loaded() throws an exception", "File Location :: Code Behind", ex.Message);
                    }
                }));



                // When no .rtf file was found, File.Exists on the empty path returns false, so the
                // viewer keeps whatever text it already showed.
                await Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                {
                    try
                    {
                        if (File.Exists(filePath))
                        {

                            // The range covers the whole document, so Load replaces all existing
                            // content.
                            TextRange textRange = new TextRange(rtbLogViewer.Document.ContentStart, rtbLogViewer.Document.ContentEnd);

                            //Open the txtFile
                            FileStream fileStream = new FileStream(filePath, FileMode.OpenOrCreate);

                            //Load the Rich Text
                            textRange.Load(fileStream, DataFormats.Text);

                            //Close the FileStream
                            fileStream.Close();

                            // The stream is closed and disposed only after Load returns. If Load
                            // throws, the catch below logs the error and the stream is left to be
                            // cleaned up elsewhere.
                            fileStream.Dispose();

                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ActiveMigrationLogCategory, "SPOJobListHistoryContentView BindLogFile() throws an exception", "File Location :: Code Behind", ex.Message);
                    }


                }));
            });

        }

        /// <summary>
        /// This method will be called when the manifest folder is selected using double tap.
        /// This is will display the log in the rich text box
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void lstManifestFolders_MouseDoubleClick(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {

            // A double-click with no ManifestFolder selected does nothing.
            ManifestFolder manifestFolder = this.lstManifestFolders.SelectedItem as ManifestFolder;


            if (manifestFolder != null)
            {
                MainPage mainPage = ((App.Current.MainWindow as MainWindow).mainWindowFrame.Content as MainPage);

                // This shows the go-back control and the application-logs navigation item. The
                // flags that follow hide the folder list and show the rich text log pane.
                mainPage._mainViewModel.goBackVisible = Visibility.Visible;

                mainPage._mainViewModel.AddOrUpdateUcrNavigationItem(string.Empty, null, Constants.ActiveMigrationNavOptionAppLogs);

                mainPage._mainViewModel.HistorybdrAzureLogVisibility = System.Windows.Visibility.Visible;

                //Collapse Manifest Folders
                mainPage._mainViewModel.HistoryManifestFoldersVisibility = System.Windows.Visibility.Collapsed;

                //Visible RTB Log
                mainPage._mainViewModel.HistoryRTBVisibility = System.Windows.Visibility.Visible;

                // GetLogValues returns before the file is loaded, so the pane may become visible
                // while it is still empty.
                GetLogValues(manifestFolder.Path);
            }


        }

        /// <summary>
        /// This method will be called to disable the 0,1...,9 button in the Logging page
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void isDigitCheck(object sender, TextCompositionEventArgs e)
        {
            // Setting Handled to true stops the typed text from reaching the control. Only input
            // that FileProperties.IsTextInteger accepts gets through.
            e.Handled = !FileProperties.IsTextInteger(e.Text);
        }


        #endregion

        #region  Advance Logging



        /// <summary>
        /// Will be called when the details button is clicked to navigate to the summary view
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnZoomDetailsView_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MainPage mainPage = ((App.Current.MainWindow as MainWindow).mainWindowFrame.Content as MainPage);


                // Nothing happens unless the main page has a project history view model and this
                // control's DataContext is a ProjectHistoryDetailsViewModel.
                if (mainPage._mainViewModel.ProjectHistoryVModel != null)
                {
                    if (mainPage._mainViewModel.ProjectHistoryVModel != null)
                    {
                        ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;

                        if (projectHistoryDetailsViewModel != null)
                        {

                            // List-level audit migrations, and discovery jobs run at
                            // site-collection level, go back to the project history view filtered
                            // by the view model's saved filter value. Every other job type goes to
                            // the users history view.
                            if (projectHistoryDetailsViewModel.JobType == JobType.ListLevelAuditMigration || (projectHistoryDetailsViewModel.JobType == JobType.DiscoveryJob && projectHistoryDetailsViewModel.JobUserType == JobUserType.SiteCollection))
                            {
                                ProjectHistoriesView projectHistoryView = new ProjectHistoriesView();
                                var viewModel = mainPage._mainViewModel.ProjectHistoryVModel;
                                // The view model is taken from the main page, not from this
                                // control.
                                projectHistoryView.DataContext = null;
                                projectHistoryView.DataContext = viewModel;
                                projectHistoryView._jobCategory = viewModel.JobCategory;
                                projectHistoryView.NavigateToHistoryView(viewModel._filterValue);
                                mainPage.mainContentFrame.Navigate(projectHistoryView);
                            }
                            else
                            {
                                UsersHistoryView usersHistoryView = new UsersHistoryView();
                                var usersViewModel = mainPage._mainViewModel.UsersHistoryViewModel;

                                // These are the default settings for the users summary: the
                                // navigation grid is hidden, the header shows the user-profile
                                // summary title, and the grid height is sized to its content.
                                usersHistoryView.NavigationGrid.Visibility = System.Windows.Visibility.Collapsed;
                                usersHistoryView.FilterHeaderLabel.Text = Constants.UserprofileSummaryTitle;
                                usersHistoryView.NavigationHeaderLabel.Text = Constants.BackToProjectSummaryHistoryTitle;
                                usersHistoryView.dgSummaryGrid.Height = GridLength.Auto;
                                usersHistoryView.DataContext = null;
                                usersHistoryView.DataContext = usersViewModel;

                                // Node-store operations replace those defaults. The navigation
                                // grid is shown, the summary panel and its commands are hidden,
                                // and the star height makes the grid fill the remaining space.
                                if (usersViewModel._jobSettings != null && usersViewModel._jobSettings.MigrationJobType == JobType.SPONodeStoreOperation)
                                {

                                    usersHistoryView.NavigationGrid.Visibility = System.Windows.Visibility.Visible;
                                    usersHistoryView.FilterHeaderLabel.Text = string.Empty;
                                    usersHistoryView.NavigationHeaderLabel.Text = Constants.BackToSPSummaryHistoryTitle;
                                    usersHistoryView.GrdSummaryView.Visibility = System.Windows.Visibility.Collapsed;
                                    usersHistoryView.cmdChangeSummary.Visibility = System.Windows.Visibility.Collapsed;
                                    usersHistoryView.cmdSummaryStackPanel.Visibility = System.Windows.Visibility.Collapsed;
                                    usersHistoryView.dgSummaryGrid.Height = new GridLength(1, GridUnitType.Star);

                                    
                                    // This switches to the grid view, then sets up grouping, then
                                    // binds the summary to the users view model, in that order,
                                    // before navigating.
                                    usersHistoryView.DisplayGridView();
                                    usersHistoryView.CreateGroupStyle();
                                    usersHistoryView.ChangeSPOSummaryView(usersViewModel);
                                   }

                                mainPage.mainContentFrame.Navigate(usersHistoryView);
                            }
                        }


                    }

                }
            }
            catch (Exception ex)
            {
                // Any failure while building or navigating is logged with a new GUID, and the
                // current page stays as it is.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Constants.ActiveMigrationLogCategory, "SPOJobListHistoryContentView btnZoomDetailsView_Click() throws an exception", ex.Message);
            }
        }

        /// <summary>
        /// This method will be called when the advance logging is clicked to hide the details
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCloseLogOnClick(object sender, RoutedEventArgs e)
        {
            // This only hides the advanced log panel and does not touch the manifest data.
            this.expandalLogHashing.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        ///This method will be called to clean the blob container and queues of the manifest folder
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnMoreDetails_Click(object sender, RoutedEventArgs e)
        {
            // The main page is read here on the UI thread, before Task.Run, and the captured
            // reference is used later inside the dispatcher callback.
            MainPage mainWindow = ((App.Current.MainWindow as MainWindow).mainWindowFrame.Content as MainPage);

            ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;

            if (projectHistoryDetailsViewModel != null)
            {
                // The loading indicator is shown before the background work starts. Both result
                // branches below hide it again.
                projectHistoryDetailsViewModel.LoadingVisibility = System.Windows.Visibility.Visible;

                Task.Run(async () =>
                {
                    // This stays false unless the cleanup call reports success. A path outside the
                    // manifest root, a null path or any exception therefore all lead to the
                    // failure branch.
                    var isBlobDeleted = false;

                    try
                    {
                        string blobFolderName = projectHistoryDetailsViewModel.MainFestFolderPath;
                        // Only paths that contain ManifestFilesRootPath are cleaned. Every
                        // occurrence of ManifestFilesScanRootPath is removed from the path to
                        // produce the folder name passed to the cleanup call.
                        if (blobFolderName.Contains(Constants.ManifestFilesRootPath))
                        {
                            blobFolderName = blobFolderName.Replace(Constants.ManifestFilesScanRootPath, string.Empty);

                            isBlobDeleted = await DeleteBlobContainerQueues.CleanBlobContainerAndQueuesAsync(blobFolderName);
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ActiveMigrationLogCategory, "SPOJobListHistoryContentView btnMoreDetails_Click() throws an exception", ex.Message);
                    }

                    // Control and view-model updates are sent back to the UI dispatcher, because
                    // this code runs on a thread-pool thread.
                    await Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                    {
                        // On success the advanced log panel is collapsed and one alert message is
                        // shown. Otherwise the panel stays visible and a different alert is shown.
                        if (isBlobDeleted)
                        {
                            expandalLogHashing.Visibility = System.Windows.Visibility.Collapsed;
                            if (mainWindow._mainViewModel != null)
                            {
                                mainWindow._mainViewModel.PopMessage = Constants.LogfileNoExitAlert;
                                mainWindow._mainViewModel.DisplayPopupMessage();
                            }
                        }
                        else
                        {
                            expandalLogHashing.Visibility = Visibility.Visible;
                            if (mainWindow._mainViewModel != null)
                            {
                                mainWindow._mainViewModel.PopMessage = Constants.LogfileDeletedAlert;
                                mainWindow._mainViewModel.DisplayPopupMessage();
                            }


                        }

                        projectHistoryDetailsViewModel.LoadingVisibility = System.Windows.Visibility.Collapsed;

                    }));
                });
            }
        }

        /// <summary>
        /// This method will be called when the Advance logging is selected to Open the manifest folder path
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnExploreLogOnClick(object sender, RoutedEventArgs e)
        {

            ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;


            try
            {
                if (projectHistoryDetailsViewModel != null)
                {
                    string manifestFolderPath = projectHistoryDetailsViewModel.MainFestFolderPath;

                    // The path is shortened in the same way as in btnMoreDetails_Click. Paths
                    // outside the manifest root are passed to Process.Start unchanged.
                    if (manifestFolderPath.Contains(Constants.ManifestFilesRootPath))
                    {
                        manifestFolderPath = manifestFolderPath.Replace(Constants.ManifestFilesScanRootPath, string.Empty);
                    }
                    Process.Start(manifestFolderPath);

                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ActiveMigrationLogCategory, "SPOJobListHistoryJobHistoryContentView btnExploreLogOnClick() throws an exception", ex.Message);


                // On failure the error is logged and the start is tried again with the unmodified
                // MainFestFolderPath. This retry is inside the catch block, so an exception from
                // it leaves the handler.
                if (projectHistoryDetailsViewModel != null)
                {
                    //Open through core path 
                    Process.Start(projectHistoryDetailsViewModel.MainFestFolderPath);
                }

            }


        }

        /// <summary>
        /// This method will be called when the Details button is selected to dispaly the Details view
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnHashingDetails_Click(object sender, RoutedEventArgs e)
        {
            // This swaps the details grid for the hashing grid and then runs the filter again, so
            // the list matches the current search text and toggles.
            this.GridDetails.Visibility = Visibility.Collapsed;
            this.GridSourceTargetHash.Visibility = Visibility.Visible;
            this.CollectionViewSourceRefresh();
        }
        /// <summary>
        /// This method will be called to display the content in the gridView
        /// </summary>
        public void DisplayGridView()
        {
            try
            {
                // FindResource throws when a key is missing, and the catch logs it. If a resource
                // has the wrong type, the as cast assigns null.
                this.HashingListView.Style = this.FindResource("gridViewStyle") as Style;
                this.HashingListView.View = this.FindResource("gridViewItemTemplate") as GridView;

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ActiveMigrationLogCategory, "SPOJobListHistoryas View  DisplayGridView() throws an exception", ex.Message);
            }
        }

        /// <summary>
        /// This method willbe called to filter the gridView
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void GridViewFilter(object sender, System.Windows.Data.FilterEventArgs e)
        {
            try
            {
                // Filtering uses a case-insensitive substring match on Source and excludes rows
                // whose trimmed SourceIndex equals JobActionConstants.Unique. Any exception, such
                // as a null item or Source, rejects the row.
                ProjectHistoryDetailModel item = e.Item as ProjectHistoryDetailModel;

                // A missing text box or null text becomes an empty search, and IndexOf matches an
                // empty string at position 0, so the search then accepts every row.
                string txtSearch = string.Empty;

                if (this.SearchTextBox == null || (this.SearchTextBox != null && this.SearchTextBox.Text == null))
                {
                    txtSearch = string.Empty;
                }
                else
                {
                    txtSearch = this.SearchTextBox.Text;
                }

                Int32 objectCount = 0;
                // If ActionResult is not a number, objectCount stays 0. For example, "12" gives
                // 12, "-3" gives -3 and "n/a" gives 0.
                Int32.TryParse(item.ActionResult, out objectCount);
                // When both toggles are checked, the count is ignored and every row that matches
                // and is not Unique is accepted. IsChecked.Value throws on an indeterminate
                // toggle, and the catch then rejects the row.
                if (this.toggleShowAll.IsChecked.Value)
                {
                    if (this.toggleShowStatus.IsChecked.Value)
                    {
                        e.Accepted = item.Source.IndexOf(txtSearch, StringComparison.OrdinalIgnoreCase) >= 0 && item.SourceIndex.Trim() != JobActionConstants.Unique;
                        return;
                    }

                }


                // With only Show All checked, a row must also have a count above zero. Rows with a
                // count of 0 or less fail the objectCount >= 1 test. For example, a count of 5
                // with search "doc" on Source "MyDocs" is accepted.
                if (this.toggleShowAll.IsChecked.Value)
                {

                    if (objectCount > 0)
                    {
                        e.Accepted = item.Source.IndexOf(txtSearch, StringComparison.OrdinalIgnoreCase) >= 0 && item.SourceIndex.Trim() != JobActionConstants.Unique;
                    }
                    else
                    {
                        e.Accepted = item.Source.IndexOf(txtSearch, StringComparison.OrdinalIgnoreCase) >= 0 && item.SourceIndex.Trim() != JobActionConstants.Unique && objectCount >= 1;
                    }
                }
                else if (this.toggleShowStatus.IsChecked.Value)
                {
                    e.Accepted = item.Source.IndexOf(txtSearch, StringComparison.OrdinalIgnoreCase) >= 0 && item.SourceIndex.Trim() != JobActionConstants.Unique && objectCount < 0;
                }
                else
                { e.Accepted = false; }



            }
            catch (Exception ex)
            {
                e.Accepted = false;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ActiveMigrationLogCategory, "SPOJobListHistoryas View GridViewFilter() throws an exception", ex.Message);

            }
        }
        /// <summary>
        /// This method will be called when the text in the text box changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SearchTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Every change to the search text refreshes the view, which runs GridViewFilter again
            // for every item.
            this.CollectionViewSourceRefresh();

        }
        /// <summary>
        /// This method will be called to refresh the collection
        /// </summary>
        public void CollectionViewSourceRefresh()
        {
            try
            {


                // FindResource throws if the key is missing, and the catch logs it. A resource
                // that is not a CollectionViewSource, or a view that has not been created yet,
                // makes the method return without doing anything.
                CollectionViewSource hashingCollection = this.FindResource("ucCollectionViewSource") as CollectionViewSource;

                if (hashingCollection == null)
                { return; }
                ICollectionView collectionView = hashingCollection.View;

                if (collectionView != null)
                {
                    collectionView.Refresh();
                }




            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Constants.ActiveMigrationLogCategory, "SPOJobListHistoryation View CollectionViewSourceRefresh() throws an exception", ex.Message);
            }
        }

        /// <summary>
        /// This method will be called when the back button is clicked to navigate back to the oject level summarydisplayer
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnBackToObjDisplayer_Click(object sender, RoutedEventArgs e)
        {

            BackToObjectDisplayer();

        }
        /// <summary>
        /// This method is used for Navigation to the object level displayer
        /// </summary>
        private void BackToObjectDisplayer()
        {
            try
            {
                // This builds a new audit-log view and view model each time and puts them into
                // GridDetails as its only child. It then loads objects for the current site's web
                // and list IDs from the history path, and finally calls the synchronous Load.
                ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;

                SiteOrListAuditLogView objectView = new SiteOrListAuditLogView();
                SiteOrListAuditLogViewModel objectModel = new SiteOrListAuditLogViewModel();
                objectView.DisplayGridView();
                objectView.DataContext = objectModel;

                // Clearing before inserting at index 0 means repeated calls never stack child
                // views.
                if (this.GridDetails.Children.Count > 0)
                {
                    this.GridDetails.Children.Clear();
                }

                this.GridDetails.Children.Insert(0, objectView);

                SPOListInformationModel modelObject = new SPOListInformationModel();
                // If DataContext is not a ProjectHistoryDetailsViewModel, this line throws after
                // the new view has already been inserted. The catch logs the error and the empty
                // view stays visible.
                modelObject.WebId = projectHistoryDetailsViewModel.CurrentSiteInfo.WebID;
                modelObject.ListId = projectHistoryDetailsViewModel.CurrentSiteInfo.ListID; 

                objectModel.LoadObjects(modelObject, projectHistoryDetailsViewModel._historyPath);
                objectModel.Load();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "SPOJobListHistoryContentView", "SPOJobListHistoryation View TryGetAuditListLog() throws an exception", ex.Message);
            }

        }

        /// <summary>
        /// The method is async void, so callers cannot await it or see its errors. It returns at
        /// the first await, and the try block logs all failures. The setup matches
        /// BackToObjectDisplayer, but here the objects are loaded asynchronously.
        /// </summary>
        public async void TryGetAuditListLog()
        {
            try
            {
                ProjectHistoryDetailsViewModel projectHistoryDetailsViewModel = this.DataContext as ProjectHistoryDetailsViewModel;

                SiteOrListAuditLogView objectView = new SiteOrListAuditLogView();
                SiteOrListAuditLogViewModel objectModel = new SiteOrListAuditLogViewModel();
                objectView.DisplayGridView();
                objectView.DataContext = objectModel;

                if (this.GridDetails.Children.Count > 0)
                {
                    this.GridDetails.Children.Clear();
                }

                this.GridDetails.Children.Insert(0, objectView);

                SPOListInformationModel modelObject = new SPOListInformationModel();
                modelObject.WebId = projectHistoryDetailsViewModel.CurrentSiteInfo.WebID;
                modelObject.ListId = projectHistoryDetailsViewModel.CurrentSiteInfo.ListID;
                objectModel.LoadObjects(modelObject, projectHistoryDetailsViewModel._historyPath);

                // This must finish before the audit items are copied, because the copy takes a
                // snapshot of objectModel.AuditLogItems at that moment.
                await objectModel.LoadAsync();

                // The details view model gets its own new collection, so later changes to the
                // child model's list are not seen through it. The replication values are bound
                // after it is assigned.
                projectHistoryDetailsViewModel.AuditLogItems = new ObservableCollection<SiteOrListAuditLogModel>(objectModel.AuditLogItems);
                await projectHistoryDetailsViewModel.BindReplicationAuditValues();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "SPOJobListHistoryContentView", "SPOJobListHistoryation View TryGetAuditListLog() throws an exception", ex.Message);
            }
        }



        /// <summary>
        /// This method will be called when the Navigate back button is clicked to navigate back to the summary displayer
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnNavigateToSummaryOfView_Click(object sender, RoutedEventArgs e)
        {
            // This reverses btnHashingDetails_Click and then rebuilds the audit-log child view
            // from scratch.
            GridDetails.Visibility = Visibility.Visible;
            GridSourceTargetHash.Visibility = Visibility.Collapsed;
            BackToObjectDisplayer();
        }

        #endregion



    }
}
