/*
 * Code-behind for the items-to-import list. Its handlers fill the main page's ItemsToAddPanel with
 * one sub-view at a time: a batch-mode view built from a chosen XML or JSON file, or a folder,
 * list or site settings view chosen from the job type and the item's category. Each opener reaches
 * the main page through the application's main window, shows AddingItemsToSPBorder, clears the
 * panel and inserts its view at index 0. ShowSettingsPath makes sure a SharePoint context exists
 * for the source URL, then counts webs, lists and items recursively. It writes the result both to
 * the clicked TextBlock and to the item's Contains property.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using DockitMigrator;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.BatchMode.View;
using Pelvera.DocKIT.UX.BatchMode.ViewModel;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.DocKIT.Core.Utilities;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for SourceItemsToImport.xaml
    /// </summary>
    public partial class ItemsToImportView : UserControl
    {
        public ItemsToImportView()
        {
            InitializeComponent();
        }

        private void OnListViewSizeChanged(object sender, SizeChangedEventArgs e)
        {
        }

        /// <summary>
        /// Resets the list's layout for a traverser category and shows the add-button panel. Site
        /// gets one item container style and every other category gets the other. If
        /// TryFindResource finds nothing, the `as Style` cast yields null and the items fall back
        /// to the default container style. Exceptions are logged and not rethrown.
        /// </summary>
        public void ChangeView(TraverserCategory category)
        {
            try
            {
                // With View cleared the ListView no longer uses column-based layout and renders
                // items through the item container style set below.
                this.listView.View = null;
                this.listView.Style = null;
                this.addButtonPanel.Visibility = Visibility.Visible;
                if (category == TraverserCategory.Site)
                {
                    this.listView.ItemContainerStyle = this.TryFindResource(GenericConstants.LISTVIEWITEMSOURCEITEMSTYLE) as Style;
                }
                else
                {
                    this.listView.ItemContainerStyle = this.TryFindResource(GenericConstants.LISTVIEWITEMSOURCEITEMSTYLE1) as Style;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, GenericConstants.EmptyString, GenericConstants.MigrationOptions, ex.Message);
            }
        }

        /// <summary>
        /// Only clears the View. The item container style and the add-button panel visibility set
        /// by ChangeView stay as they were.
        /// </summary>
        public void ChangeNewFolderView()
        {
            try
            {                
                this.listView.View = null;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, GenericConstants.EmptyString, GenericConstants.MigrationOptions, ex.Message);
            }
        }

        private void OnListViewSelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        /// <summary>
        /// Builds and shows the batch-mode view for a batch file. The method is async void, so
        /// nothing awaits it. The try/catch is the only place its exceptions, including those after
        /// the await, are handled and logged.
        /// </summary>
        private async void OpenTraversalWindow(string filePath)
        {
            try
            {
                // If the frame holds a page other than MainPage, the cast yields null and the next
                // member access throws. That exception is caught and logged below.
                MainPage mainPage = (Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage;
                // Expects the first child of the explorer content to be a FileShareExplorer. The
                // file share list view model also supplies the MainViewModel handed to the batch
                // view model.
                FileShareListViewModel fileShareListViewModel = ((mainPage._mainViewModel.ExplorerView.ExporerContent.Children[0] as FileShareExplorer).ListView.DataContext as FileShareListViewModel);
                // Fallback used when no SharePoint explorer is loaded yet. In that case its
                // context and item list are what the batch view model receives.
                SharePointExplorerListViewModel sharePointExplorerListViewModel = new SharePointExplorerListViewModel();
                if (fileShareListViewModel.MainViewModel.ExplorerView != null)
                {
                    SharePointExplorer sharePointExplorer = fileShareListViewModel.MainViewModel.ExplorerView.SharePointExplorerContent.Children[0] as SharePointExplorer;
                    if (sharePointExplorer != null)
                    {
                        sharePointExplorerListViewModel = (sharePointExplorer).SharePointExplorerList.DataContext as SharePointExplorerListViewModel;
                    }
                    // Short-circuit evaluation means ConnectWithEditModeAsync is awaited only when
                    // no SharePoint explorer was found. A false result leaves the panel untouched.
                    if (sharePointExplorer != null || await mainPage._mainViewModel.ExplorerView.ConnectWithEditModeAsync())
                    {
                        mainPage.AddingItemsToSPBorder.Visibility = Visibility.Visible;
                        // Clearing first keeps the panel holding a single sub-view, because the
                        // new one is inserted at index 0.
                        if (mainPage.ItemsToAddPanel.Children.Count > 0)
                        {
                            mainPage.ItemsToAddPanel.Children.Clear();
                        }
                        var batchModeView =
                            new BatchModeView();
                        BatchModeViewModel batchModeViewModel = new BatchModeViewModel(sharePointExplorerListViewModel._currentOnlineContext);
                        batchModeView.DataContext = batchModeViewModel;
                        // The border is already visible and the panel already cleared at this
                        // point. An invalid file therefore leaves an empty panel showing.
                        if (IsValidFile(filePath))
                        {
                            batchModeViewModel.BatchFileUrl = filePath;
                            batchModeViewModel._mainViewModel = fileShareListViewModel.MainViewModel;
                            // A new list is built from the explorer's SharePointItems, so later
                            // changes to the explorer's collection do not alter the batch model's
                            // list.
                            batchModeViewModel._sharePointUsers = new List<SharePointItemModel>(sharePointExplorerListViewModel.SharePointItems);
                            // Load runs before the view is inserted, with the same context passed
                            // to the constructor.
                            batchModeViewModel.Load(sharePointExplorerListViewModel._currentOnlineContext);
                            mainPage.ItemsToAddPanel.Children.Insert(0, batchModeView);
                        }
                    }
                }
                mainPage = null;
                fileShareListViewModel = null;
                sharePointExplorerListViewModel = null;
            }
            catch (Exception ex)
            {
                // Each failure is logged under a freshly generated Guid, so separate failures
                // cannot be grouped by id.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), GenericConstants.MigrationOptions, GenericConstants.OpenTraversalWindowMethod, ex.Message);
            }

        }

        /// <summary>
        /// A path passes only if it exists, is not a directory, and its extension equals the XML or
        /// the JSON constant, ignoring case. For example, an existing file "jobs.JSON" passes if it
        /// matches the JSON constant, while a folder with the same name fails the directory check.
        /// </summary>
        private bool IsValidFile(string filePath)
        {
            FileSystemInfoCache fileSystemInfo = new FileSystemInfoCache(filePath, FileAttributes.Normal);
            return fileSystemInfo.Exists && 
                !fileSystemInfo.IsDirectory && 
                (string.Equals(fileSystemInfo.Extension,GenericConstants.XMLEXTENSION, StringComparison.InvariantCultureIgnoreCase)
                || string.Equals(fileSystemInfo.Extension, GenericConstants.JSONEXTENSION, StringComparison.InvariantCultureIgnoreCase));
        }

        #region Show Path Control
        /// <summary>
        /// Selects the first tab (index 0) of the explorer tab control. ShowFileShareContent
        /// selects index 1.
        /// </summary>
        private void ShowSPContent(object sender, MouseButtonEventArgs e)
        {
            ((Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage)._mainViewModel.ExplorerView.ExplorerTabControl.SelectedIndex = 0;
        }

        /// <summary>
        /// Lets the user pick a batch file with the batch filter. A cancelled dialog or a path that
        /// no longer exists ends the handler without changes. OpenTraversalWindow repeats the check
        /// and adds the XML/JSON test.
        /// </summary>
        private void ShowSelectionPage(object sender, MouseButtonEventArgs e)
        {
            Microsoft.Win32.OpenFileDialog openFileDialog = new Microsoft.Win32.OpenFileDialog();
            openFileDialog.Filter = GenericConstants.BatchFileFilter;
            string fileName = string.Empty;
            if (openFileDialog.ShowDialog() == true)
            {
                fileName = openFileDialog.FileName;
                if (!new FileSystemInfoCache(fileName, FileAttributes.Normal).Exists)
                {
                    return;
                }
                // Not awaited, because OpenTraversalWindow is async void. The handler returns
                // while the view is still being built.
                OpenTraversalWindow(fileName);
            }
        }

        private void ShowFileShareContent(object sender, MouseButtonEventArgs e)
        {
            ((Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage)._mainViewModel.ExplorerView.ExplorerTabControl.SelectedIndex = 1;
        }
        #endregion

        #region Open SubSettings

        /// <summary>
        /// The clicked button's Tag carries the ItemsToImportModel. For any job type other than
        /// SP2SPO the folder settings view opens. For SP2SPO, List items open the list settings
        /// view and every other category opens the site settings view. A null Tag or a Tag of
        /// another type does nothing. A sender that is not a Button throws and is logged.
        /// </summary>
        private void AddingTraversalOptionsSettings(object sender, RoutedEventArgs e)
        {
            try
            {
                Button button = sender as Button;
                ProjectSettings projectSettings = ((Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage)._mainViewModel._settings;
                if (button.Tag != null)
                {
                    ItemsToImportModel itemToimport = button.Tag as ItemsToImportModel;
                    {
                        if (itemToimport != null)
                        {
                            if (projectSettings.MigrationJobType != JobType.SP2SPO)
                            {
                                AssignFolderViewSettings(itemToimport);
                            }
                            else
                            {
                                if (itemToimport.SourceItemCategory != SharePointItemCategory.List)
                                    AssignSiteViewSettings(itemToimport);
                                else
                                    AssignListViewSettings(itemToimport);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), GenericConstants.MigrationOptions, GenericConstants.AddingTraversalOptionsSettings, ex.Message);
            }
        }

        /// <summary>
        /// Navigate to Assign settings window.
        /// </summary>
        ///<param name="itemstoImportModel">Item to import.</param>
        private void AssignFolderViewSettings(ItemsToImportModel itemstoImportModel)
        {
            // Without a model, the defaults below are used: an empty traversal option and
            // top-level folder creation on.
            try
            {
                //Bind Source UI
                string travesalOption= string.Empty;
                bool createTopLevelFolderOption = true;
                FolderTraversalViewModel folderTraversalViewModel = new FolderTraversalViewModel();
                if (itemstoImportModel != null)
                {
                    // If the fresh view model already holds an item, it is reset to null before
                    // the real item is assigned.
                    if (folderTraversalViewModel.CurrentItemToImportItem != null)
                        folderTraversalViewModel.CurrentItemToImportItem = null;
                    folderTraversalViewModel.CurrentItemToImportItem = itemstoImportModel;
                    // Chained assignment copies the item's traversal option both into the view
                    // model and into the local used by BindUpdatedFolderTraversalOptions.
                    travesalOption = folderTraversalViewModel.TravesalOption = itemstoImportModel.FolderTraversalOption;
                    //Top level
                    createTopLevelFolderOption = folderTraversalViewModel.CreateTopLevelFolderYes = itemstoImportModel.CreateTopLevelFolder;
                }
                MainPage mainPage = (Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage;
                mainPage.AddingItemsToSPBorder.Visibility = Visibility.Visible;
                if (mainPage.ItemsToAddPanel.Children.Count > 0)
                {
                    mainPage.ItemsToAddPanel.Children.Clear();
                }
                FolderTraversalView folderTraversalView = new FolderTraversalView();
                // The checkbox named NonTopLevelFolder takes the CreateTopLevelFolder value
                // directly, so true checks it.
                folderTraversalView.NonTopLevelFolder.IsChecked = createTopLevelFolderOption;
                folderTraversalView.DataContext = null;
                // DataContext is set before the options are bound, and the view is inserted into
                // the panel only after both.
                folderTraversalView.DataContext = folderTraversalViewModel;
                // Receives the locals, so it gets either the item's values or the defaults when
                // the model was null.
                folderTraversalViewModel.BindUpdatedFolderTraversalOptions(travesalOption, createTopLevelFolderOption);
                mainPage.ItemsToAddPanel.Children.Insert(0, folderTraversalView);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, GenericConstants.MigrationOptions, GenericConstants.AssignSettingsMethod, ex.Message);
            }
        }

        /// <summary>
        /// Navigate to Assign settings window.
        /// </summary>
        ///<param name="itemstoImportModel">Item to import.</param>
        private void AssignListViewSettings(ItemsToImportModel itemstoImportModel)
        {
            try
            {
                // Shows list migration settings for an SP2SPO List item. The radio buttons are
                // preset from the item's ListMigrationOption before the view model is attached.
                SPListMigrationSettingsViewModel spListMigrationSettingsViewModel = new SPListMigrationSettingsViewModel();
                ItemsToImportModel itemstoImportModel1 = itemstoImportModel;
                if (itemstoImportModel1 != null)
                {
                    if (spListMigrationSettingsViewModel.CurrentItemToImportItem != null)
                        spListMigrationSettingsViewModel.CurrentItemToImportItem = null;
                    spListMigrationSettingsViewModel.CurrentItemToImportItem = itemstoImportModel1;
                }
                MainPage mainPage = (Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage;
                mainPage.AddingItemsToSPBorder.Visibility = Visibility.Visible;
                if (mainPage.ItemsToAddPanel.Children.Count > 0)
                {
                    mainPage.ItemsToAddPanel.Children.Clear();
                }
                SPListMigrationSettings folderTraversalView = new SPListMigrationSettings();
                // The item is read through the view model. If the model was null and the
                // constructor left no item, this throws after the panel was cleared, and the panel
                // stays empty once the error is logged.
                if (spListMigrationSettingsViewModel.CurrentItemToImportItem.ListMigrationOption.MigrationOption == ListMigrationOption.LeaveAsIs)
                {
                    // LeaveAsIs checks ListOnly. Every other migration option checks
                    // CreateNewLibrary.
                    folderTraversalView.ListOnly.IsChecked = true;
                }
                else
                {
                    folderTraversalView.CreateNewLibrary.IsChecked = true;
                }

                // Only the All traversal option is preset (FrInner). For other values no traversal
                // control is checked here.
                if (spListMigrationSettingsViewModel.CurrentItemToImportItem.ListMigrationOption.TraversalOption == ListTraversalOption.All)
                {
                    folderTraversalView.FrInner.IsChecked = true;
                }
                folderTraversalView.DataContext = null;
                folderTraversalView.DataContext = spListMigrationSettingsViewModel;
                mainPage.ItemsToAddPanel.Children.Insert(0, folderTraversalView);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, GenericConstants.MigrationOptions, GenericConstants.AssignListSettingsMethodName, ex.Message);
            }
        }

        /// <summary>
        /// Navigate to Assign settings window.
        /// </summary>
        ///<param name="itemstoImportModel">Item to import.</param>
        private void AssignSiteViewSettings(ItemsToImportModel itemstoImportModel)
        {
            try
            {
                // Shows site migration settings for SP2SPO items that are not lists. Radio buttons
                // are preset from the item's site and list options, the view model is attached,
                // and templates and web-service availability are loaded before the view is
                // inserted.
                SiteMigrationSettingsViewModel siteMigrationSettingsViewModel = new SiteMigrationSettingsViewModel();
                ItemsToImportModel itemstoImportModel1 = itemstoImportModel;
                if (itemstoImportModel1 != null)
                {
                    if (siteMigrationSettingsViewModel.CurrentItemToImportItem != null)
                        siteMigrationSettingsViewModel.CurrentItemToImportItem = null;
                    siteMigrationSettingsViewModel.CurrentItemToImportItem = itemstoImportModel1;
                }

                MainPage mainPage = (Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage;
                mainPage.AddingItemsToSPBorder.Visibility = Visibility.Visible;
                if (mainPage.ItemsToAddPanel.Children.Count > 0)
                {
                    mainPage.ItemsToAddPanel.Children.Clear();
                }
                SiteMigrationSettings folderTraversalView = new SiteMigrationSettings();
                // Mapping: SiteOnly checks OnlySite, SiteAndList checks SrcAndList plus a list
                // sub-option, and any other site option checks SiteAndCopyList.
                if (siteMigrationSettingsViewModel.CurrentItemToImportItem.SiteMigrationOption.MigrationOption == SiteOption.SiteOnly)
                {
                    folderTraversalView.OnlySite.IsChecked = true;

                }
                else if ((siteMigrationSettingsViewModel.CurrentItemToImportItem.SiteMigrationOption.MigrationOption == SiteOption.SiteAndList))
                {
                    folderTraversalView.SrcAndList.IsChecked = true;
                    // The list sub-option applies only under SiteAndList. LeaveAsIs checks
                    // ListOnlyCheck, DeleteAndCreate checks NewLib and MergeSite checks MerLib.
                    // Any other value leaves all three unchecked.
                    if (siteMigrationSettingsViewModel.CurrentItemToImportItem.ListMigrationOption.MigrationOption == ListMigrationOption.LeaveAsIs)
                    {
                        folderTraversalView.ListOnlyCheck.IsChecked = true;
                    }
                    else if (siteMigrationSettingsViewModel.CurrentItemToImportItem.ListMigrationOption.MigrationOption == ListMigrationOption.DeleteAndCreate)
                    {
                        folderTraversalView.NewLib.IsChecked = true;
                    }
                    else if (siteMigrationSettingsViewModel.CurrentItemToImportItem.ListMigrationOption.MigrationOption == ListMigrationOption.MergeSite)
                    {
                        folderTraversalView.MerLib.IsChecked = true;
                    }
                }
                else
                {
                    folderTraversalView.SiteAndCopyList.IsChecked = true;
                }

                // AllSitesAndSubSites checks FrSite, and every other traversal value checks
                // ExcludeSubsite, so one of the two is always set.
                if (siteMigrationSettingsViewModel.CurrentItemToImportItem.SiteMigrationOption.TraversalOption == SiteTraversalOption.AllSitesAndSubSites)
                {
                    folderTraversalView.FrSite.IsChecked = true;
                }
                else
                {
                    folderTraversalView.ExcludeSubsite.IsChecked = true;
                }

                folderTraversalView.DataContext = null;
                folderTraversalView.DataContext = siteMigrationSettingsViewModel;
                // Both calls run after DataContext is set and before the view is added to the
                // panel.
                siteMigrationSettingsViewModel.LoadTemplates();
                siteMigrationSettingsViewModel.CheckWebServiceAvailableOrNot();
                mainPage.ItemsToAddPanel.Children.Insert(0, folderTraversalView);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, GenericConstants.MigrationOptions, GenericConstants.AssignSitesMethodName, ex.Message);
            }
        }

        /// <summary>
        /// Counts lists and items in this web first, then recurses into every web handed to the
        /// traversor callback. The web passed in is never added to _webCount; only webs reached
        /// through the callback are. If the callback receives two webs, the count rises by two
        /// before their own sub-webs add more.
        /// </summary>
        private async Task<SPWebInformation> GetWebsInList(SPWebInfo webInfo, CancellationToken token, SPWebInformation webInformation)
        {
            async Task TraverseWeb(SPWebInfo web)
            {
                // Interlocked keeps the increment atomic, so callbacks running at the same time
                // cannot lose counts.
                Interlocked.Increment(ref webInformation._webCount);

                webInformation = await GetWebsInList(web, token, webInformation);
            }
            webInformation = await GetListsInWeb(webInfo, token, webInformation);
            await webInfo.GetWebTraversorAsync(TraverseWeb, token);
            return webInformation;
        }
        /// <summary>
        /// Adds this web's non-hidden lists to _listCount and their ItemCount to _listItemCount.
        /// Two visible lists of 10 and 5 items plus a hidden list of 100 add 2 lists and 15 items.
        /// </summary>
        private async Task<SPWebInformation> GetListsInWeb(SPWebInfo webInfo, CancellationToken token, SPWebInformation webInformation)
        {
            // A single 1 ms delay task is created once and returned by every callback. The
            // counting itself runs synchronously inside the callback.
            Task delayTask = Task.Delay(1);

            Task CountList(ISPListInfo listInfo)
            {
                if (!listInfo.Hidden)
                {
                    Interlocked.Increment(ref webInformation._listCount);
                    Interlocked.Add(ref webInformation._listItemCount, listInfo.ItemCount);
                }
                return delayTask;

            }
            await webInfo.GetListTraversorAsync(CountList, token);
            return webInformation;
        }

        /// <summary>
        /// Fills the TextBlock and the item's Contains with a count. Lists are found in the source
        /// cache and report their item count; anything else is treated as a web URL and counted
        /// recursively. Failures are logged, leaving the previous text in place.
        /// </summary>
        private async Task TravesalCount(ItemsToImportModel itemtoimportModel, MainViewModel mainViewModel, TextBlock textBlock, CancellationToken token)
        {
            try
            {
                string sourceUrl = string.Empty;
                if (itemtoimportModel.SourceItemCategory == SharePointItemCategory.List)
                {
                    // Matches the cached entry by URL, ignoring case. FirstOrDefault gives null
                    // when nothing matches, and the WebUrl access that follows then throws into
                    // the catch.
                    var sourceCache = mainViewModel.SourceCacheItems.Where(sourceItem => sourceItem.Url.Equals(itemtoimportModel.FilePath, System.StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                    var web = await SPClaimsContext.CurrentContext.GetWebAsync(sourceCache.WebUrl);
                    var list = await web.GetListAsync(sourceCache.ID);
                    // The list's ItemCount is concatenated with the TravErrorMessage constant. The
                    // same text is stored on the model so it stays with the item.
                    textBlock.Text = list.ItemCount + GenericConstants.TravErrorMessage;
                    itemtoimportModel.Contains = textBlock.Text;
                    sourceCache = null;
                }
                else
                {
                    SPWebInfo web = await SPClaimsContext.CurrentContext.GetWebAsync(itemtoimportModel.FilePath);
                    SPWebInformation webInformation = new SPWebInformation();
                    webInformation = await GetWebsInList(web, token, webInformation);
                    // The format constant receives three arguments in order: web count, list count
                    // and list item count.
                    textBlock.Text = string.Format(GenericConstants.SPWebInformationFormat, webInformation.WebCount, webInformation.ListCount, webInformation.ListItemCount);
                    itemtoimportModel.Contains = textBlock.Text;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), GenericConstants.MigrationOptions, GenericConstants.TravCountMethod, ex.Message);
            }
        }


        /// <summary>
        /// Handles a click on the path TextBlock. The StackPanel in its Tag is shown while counting
        /// and collapsed afterwards. The item comes from the ListViewItem that templates the
        /// TextBlock. The existing context is reused when it points at the source URL; otherwise
        /// credentials or cookies are gathered for the source authentication mode and a new context
        /// is created before counting.
        /// </summary>
        private async void ShowSettingsPath(object sender, MouseButtonEventArgs e)
        {
            try
            {
                // A default CancellationToken cannot be cancelled, so the traversal runs until it
                // finishes or fails.
                CancellationToken cancellationToken = new CancellationToken();
                ItemsToImportViewModel itemstoimportViewModel = this.DataContext as ItemsToImportViewModel;
                ProjectSettings projectSettings = itemstoimportViewModel._projectSettings;
                MainPage mainPage = (Application.Current.MainWindow as MainWindow).MainFrame.Content as MainPage;
                MainViewModel mainViewModel = mainPage._mainViewModel;
                TextBlock textBlock = sender as TextBlock;
                StackPanel stackPanel = textBlock.Tag as StackPanel;
                var listitem = textBlock.TemplatedParent as ListViewItem;
                ItemsToImportModel itemtoimportModel = listitem.Content as ItemsToImportModel;
                string filePath = itemtoimportModel.FilePath;
                stackPanel.Visibility = Visibility.Visible;
                if (!string.IsNullOrEmpty(filePath))
                {
                    // The current context is reused only when its web URL equals the project's
                    // source URL, ignoring case.
                    if (SPClaimsContext.CurrentContext != null
                        && SPClaimsContext.CurrentContext.Web.Url != null
                        && SPClaimsContext.CurrentContext.Web.Url.Equals(projectSettings.SourceUrl, System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        await TravesalCount(itemtoimportModel, mainViewModel, textBlock, cancellationToken);
                    }
                    else
                    {
                        ICredentials sourceCredentials = null;
                        CookieContainer sourceCookies = null;

                        if (projectSettings.profileManager.SourceAuthenticationMode == SPAuthenticationMode.Claims)
                        {
                            // For Claims mode, cookies are requested with false first. If none
                            // come back, or at most one cookie, the call is repeated with true.
                            sourceCookies = await SPOnlineClaimsContext.GetCookiesAsync(projectSettings.SourceUrl, false);

                            if (sourceCookies == null || sourceCookies.Count <= 1)
                            {
                                sourceCookies = await SPOnlineClaimsContext.GetCookiesAsync(projectSettings.SourceUrl, true);
                            }
                        }
                        else
                        {

                            // Without a stored source profile name, the user is asked for
                            // credentials. Awaiting BeginInvoke waits for the action, which
                            // includes the modal ShowDialog, so the values are set before the code
                            // below reads them.
                            if (string.IsNullOrWhiteSpace(projectSettings.profileManager.SourceProfileName.Trim()))
                            {
                                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    CredentialDialog dialog = new CredentialDialog(projectSettings.SourceUrl, projectSettings.MigrationJobType,
                                            projectSettings.profileManager.SourceAuthenticationMode, MigrationEnvironmentTypes.Source,
                                            projectSettings.profileManager.SourceProfileName, true);
                                    dialog.OnSuccess = () =>
                                    {
                                        // Credentials and cookies are copied only when the dialog
                                        // reports success. Otherwise both remain null and the
                                        // credential branch below gets null.
                                        if (dialog.Result)
                                        {
                                            sourceCredentials = dialog.Credentials;
                                            sourceCookies = dialog.Cookies;
                                        }

                                        dialog.Close();

                                        return Task.FromResult(true);
                                    };
                                    dialog.ShowDialog();
                                }));
                            }
                            else
                            {
                                if (projectSettings.profileManager.SourceAuthenticationMode ==
                                    SPAuthenticationMode.Forms)
                                {
                                    // Forms mode builds a credential from the stored profile,
                                    // obtains one cookie with it and puts that cookie in a new
                                    // container.
                                    sourceCredentials = ProfileManagerBase.GetNetworkCredential(
                                        projectSettings.profileManager.SourceProfileName.Trim()
                                    );

                                    Cookie cookie = SPClaimsContext.GetCookie(projectSettings.SourceUrl,
                                        projectSettings.profileManager.SourceAuthenticationMode, sourceCredentials);

                                    sourceCookies = new CookieContainer();

                                    sourceCookies.Add(cookie);
                                }
                                else if (projectSettings.profileManager.SourceAuthenticationMode ==
                                         SPAuthenticationMode.Browser)
                                {
                                    sourceCredentials = ProfileManagerBase.GetNetworkCredential(
                                        projectSettings.profileManager.SourceProfileName.Trim()
                                    );

                                    // Browser mode casts the profile credential to
                                    // NetworkCredential and passes its user name and password to
                                    // MsOnlineClaimsHelper, whose cookie container is used.
                                    var msoCredentials = (NetworkCredential) sourceCredentials;

                                    var msoClaimsHelper =
                                        new MsOnlineClaimsHelper(projectSettings.SourceUrl, msoCredentials.UserName,
                                            msoCredentials.Password);

                                    sourceCookies = msoClaimsHelper.CookieContainer;
                                }
                                else
                                {
                                    // Every other mode keeps the profile credential only, so
                                    // sourceCookies stays null and the credential overload is
                                    // used.
                                    sourceCredentials = ProfileManagerBase.GetNetworkCredential(
                                        projectSettings.profileManager.SourceProfileName.Trim()
                                    );
                                }
                            }
                        }
                        // Cookies take precedence when both are present. In either branch
                        // TravesalCount then works through SPClaimsContext.CurrentContext.
                        if (sourceCookies != null)
                        {
                            var sourceContext =
                                await SPClaimsContext.CreateContextAsync(projectSettings.SourceUrl, sourceCookies);
                            await TravesalCount(itemtoimportModel, mainViewModel, textBlock, cancellationToken);
                        }
                        else
                        {
                            var sourceContext =
                                await SPClaimsContext.CreateContextAsync(projectSettings.SourceUrl, sourceCredentials);
                            await TravesalCount(itemtoimportModel, mainViewModel, textBlock, cancellationToken);
                        }
                    }
                }

                // Also reached when FilePath is empty, in which case the panel is shown and hidden
                // with no count.
                stackPanel.Visibility = Visibility.Collapsed;
                itemstoimportViewModel = null;
                projectSettings = null;
                cancellationToken = new CancellationToken();
                mainPage = null;
                mainViewModel = null;
                textBlock = null;
                stackPanel = null;
                itemtoimportModel = null;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), GenericConstants.MigrationOptions, GenericConstants.RefreshPathMethodName, ex.Message);
            }
        }
        #endregion
    }
}
