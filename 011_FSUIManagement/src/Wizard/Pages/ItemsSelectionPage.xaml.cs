/*
 * Hosts the wizard page where a user picks file-share source items and a SharePoint target, and
 * turns that selection into the task's ItemsToImport rows. Page_Loaded builds a MainViewModel and
 * an Explorer with a file-share source pane. In new tasks it also builds a SharePoint target pane
 * from the navigation page's existing context; in edit mode it reloads saved rows and shows a
 * connection panel instead. DoLoadExplorer swaps that panel for a target pane once a target
 * context exists. Page_Loaded installs its view model as Home's MainViewModel, which Validate and
 * Save then read, so it must run before either.
 */
using System;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using DockitMigrator;
using Pelvera.DMS;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.Dockit.Importing;
using DMSHome.Pages;
using Home = DMSHome.Pages.Home;
using FSUIManagement.NavigatePage;
using Pelvera.DocKIT.Core.Settings;
using System.Collections.ObjectModel;
namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// Interaction logic for ItemsSelectionPage.xaml
    /// </summary>
    public partial class ItemsSelectionPage : Page
    {
        /// <summary>
        /// Each long traversal label is paired with a short code; Save accepts either form and
        /// stores only the short code.
        /// </summary>
        private const string HierarchyOnly = "Hierarchy Only";
        private const string HO = "HO";
        private const string HierarchyWithContent = "Hierarchy with Content";
        private const string HWC = "HWC";
        private const string HierarchyWithLatestContent = "Hierarchy with Latest Version Content";
        private const string HLVC = "HLVC";
        private const string ContentOnly = "Content Only";
        private const string CO = "CO";
        /// <summary>
        /// Save falls back to this code when the traversal option matches none of the labels or
        /// codes, including an empty option.
        /// </summary>
        private const string DefaultTraversalOption = HWC;
        private const string Yes = "Yes";
        private const string No = "No";

        NavigationPages _navigationPage = new NavigationPages();
        Explorer ucrExplorer = new Explorer();
        bool _isEditMode;
        ProjectSettings _settings = new ProjectSettings();
        MainViewModel _mainViewModel = new MainViewModel();
        SPConnectionPanelViewModel _connectionViewModel = new SPConnectionPanelViewModel();

        /// <summary>
        /// The navigation page is kept as the owner of TaskSettings and the SharePoint context that
        /// every method here reads and writes.
        /// </summary>
        public ItemsSelectionPage(NavigationPages navigationPage, bool isEditMode)
        {

            _navigationPage = navigationPage;
            _isEditMode = isEditMode;
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {            
            // In edit mode Back is disabled, so the user cannot return to earlier wizard pages
            // from here.
            if (_isEditMode)
            {
                _navigationPage.Back_Button.IsEnabled = false;
            }
            else if (!_isEditMode)
            {
                _navigationPage.Back_Button.IsEnabled = true;
            }
            // This local settings object, not the _settings field, ends up as
            // _mainViewModel._settings; the field only feeds the connection panel view model and a
            // temporary assignment below.
            ProjectSettings settings = new ProjectSettings();
            _mainViewModel.NavigationPage = _navigationPage;
            settings.Name = _navigationPage.TaskSettings.TaskName;
            settings.Url = _navigationPage.TaskSettings.Site.URL;
            settings.profileManager.SourceAuthenticationMode = _navigationPage.TaskSettings.Site.Authentication;
            settings.profileManager.TargetAuthenticationMode = _navigationPage.TaskSettings.Site.Authentication;
            settings.profileManager.SourceProfileName = _navigationPage.TaskSettings.Site.DomainUserName;
            settings.profileManager.TargetProfileName = _navigationPage.TaskSettings.Site.DomainUserName;
            // The connection panel view model is kept in a field because DoLoadExplorer later
            // reads the target context it produces.
            _connectionViewModel = new SPConnectionPanelViewModel(_settings);
            _mainViewModel.DockitTaskSettings = _navigationPage.TaskSettings;
            _mainViewModel._settings = _settings;
            _mainViewModel.SPConnectionViewModel = _connectionViewModel;
            ucrExplorer._explorerViewModel.NavVisibility = Visibility.Collapsed;
            FileShareExplorer sourceView = new FileShareExplorer();
            ucrExplorer._explorerViewModel.SourceSiteName = _navigationPage.TaskSettings.Site.Title;
            ucrExplorer._explorerViewModel.SourceUrl = _navigationPage.TaskSettings.Site.URL;
            ucrExplorer._explorerViewModel.SiteName = _navigationPage.TaskSettings.Site.Title;
            ucrExplorer._explorerViewModel.Url = _navigationPage.TaskSettings.Site.URL;
            ucrExplorer._explorerViewModel.GrdOneDrivePermissionVisibility = Visibility.Collapsed;
            sourceView._mainViewModel = _mainViewModel;
            // The source view must have _mainViewModel before Load, so the file-share pane works
            // on the same view model as the rest of the page.
            sourceView.Load();
            
            // GridSource is cleared before insertion, so a second Page_Loaded replaces the source
            // view instead of stacking another one.
            if (ucrExplorer.GridSource.Children.Count > 0)
            {
                ucrExplorer.GridSource.Children.Clear();
            }
            ucrExplorer.GridSource.Children.Insert(0, sourceView);
            if (_isEditMode)
            {               
                _mainViewModel.ImportItems = new ObservableCollection<ItemsToImportModel>();
                ObservableCollection<ItemsToImportModel> itemsToImports = new ObservableCollection<ItemsToImportModel>();
                // Each saved row becomes one ItemsToImportModel; Convert.ToInt32 throws
                // FormatException if any count column holds empty or non-numeric text, and nothing
                // here catches it.
                foreach (DataRow dr in _navigationPage.TaskSettings.ItemsToImport.ContentTable.Rows)
                {
                    string sourcePath = dr["FilePath"].ToString();
                    string targetPath = dr["TargetPath"].ToString();
                    string createTopLevelFolder = dr["CreateTopLevelFolder"].ToString();
                    string traversalOption = dr["FolderTraversalOption"].ToString();
                    string containingListId = dr["ContainingListID"].ToString();
                    int items = Convert.ToInt32(dr["Items"].ToString());
                    int newItems = Convert.ToInt32(dr["New_Items"].ToString());
                    int updatedItems = Convert.ToInt32(dr["Updated_Items"].ToString());
                    int outsideDateRanges = Convert.ToInt32(dr["Outside_Date_Ranges"].ToString());
                    string containingListIDCustomSite = dr["ContainingListIDCustomSite"].ToString();
                    int addedItemsCount1 = Convert.ToInt32(dr["Added_Items_Count"].ToString());
                    int updatedItemsCount1 = Convert.ToInt32(dr["Updated_Items_Count"].ToString());
                    int totalJonExportCount = Convert.ToInt32(dr["TotalJonExportCount"].ToString());
                    ItemsToImportModel itemImportModel = new ItemsToImportModel();
                    itemImportModel.FilePath = sourcePath;
                    itemImportModel.TargetPath = targetPath;
                    // Only the exact text "Yes" turns on CreateTopLevelFolder; any other value,
                    // including "yes", gives false.
                    itemImportModel.CreateTopLevelFolder = createTopLevelFolder == "Yes" ? true : false;
                    itemImportModel.FolderTraversalOption = traversalOption;
                    // An empty ContainingListID leaves Guid.Empty; a non-empty value that is not a
                    // valid GUID makes the Guid constructor throw.
                    Guid targetListID = Guid.Empty;
                    if (!string.IsNullOrEmpty(containingListId))
                        targetListID = new Guid(containingListId);
                    itemImportModel.ContainingListID = targetListID; 
                    itemImportModel.TargetItemCategory = SharePointItemCategory.ListPath;
                    // Rows without a traversal option are treated as single files, and any other
                    // value as folders.
                    if (traversalOption == string.Empty)
                    {
                        itemImportModel.SourceItemCategory = SharePointItemCategory.File;
                    }
                    else
                    {
                        itemImportModel.SourceItemCategory = SharePointItemCategory.Folder;
                    }                   
                    itemsToImports.Add(itemImportModel);
                }

                _mainViewModel.ImportItems = itemsToImports;
               
                // In edit mode no target context is built yet, so the target grid shows the
                // connection panel; DoLoadExplorer replaces it after a connection succeeds.
                ucrExplorer.GridConnectionPanel.Visibility = Visibility.Visible;
                ucrExplorer.AzureView.Visibility = Visibility.Collapsed;
                if (ucrExplorer.GridSP.Children.Count > 0)
                {
                    ucrExplorer.GridSP.Children.Clear();
                }
                ucrExplorer.GridSP.Children.Insert(0, ucrExplorer.GridConnectionPanel);
            }
            else
            {
                SharePointExplorerViewModel viewModel = new SharePointExplorerViewModel();
                SharePointExplorer targetView = new SharePointExplorer();
                viewModel._spContextContainer = new SPContextContainer();
                // The new target view reuses the SharePoint context already held by the navigation
                // page, so no new sign-in happens here.
                viewModel._spContextContainer._spContext = _navigationPage._spOnlineClaimsContext._spContext;
                targetView._mainViewModel = _mainViewModel;
                // The target view is linked to the source view's file-share view model, so the
                // target pane can work with the source selection.
                targetView._sourceViewModel = sourceView._fileShareVM;
                targetView.DataContext = viewModel;
                ucrExplorer._explorerViewModel.NavVisibility = Visibility.Collapsed;
                if (ucrExplorer.GridSP.Children.Count > 0)
                {
                    ucrExplorer.GridSP.Children.Clear();
                }
                ucrExplorer.GridSP.Children.Insert(0, targetView);

                targetView.Load(_navigationPage._spOnlineClaimsContext._context, SharePointExplorerCategory.Site, true);
            }
            // These assignments come after both branches and overwrite _mainViewModel._settings
            // with the local settings built above.
            _mainViewModel.TabHeader = settings.Name;
            _mainViewModel._settings = settings;
            _mainViewModel.ExplorerView = ucrExplorer;
            _mainViewModel.ExplorerViewModel = ucrExplorer._explorerViewModel;
            _mainViewModel.ItemsSelectionPage = this;
            (((App.Current.MainWindow as MainWindow).Navigation.Content as Home).MainViewModel) = _mainViewModel;
            MFrame.Content = ucrExplorer;
        }

        /// <summary>
        /// Method to load explorer view after target connection is connected
        /// </summary>
        public void DoLoadExplorer()
        {
            try
            {
                // Nothing happens until the connection panel has produced a target context, so
                // calling this earlier is a no-op.
                if (_connectionViewModel._spConnectionViewModel._sptargetContext != null)
                {
                    // The new target context is copied onto the navigation page so that Load
                    // below, and later pages, use the connected target.
                    _navigationPage._spOnlineClaimsContext._context = _connectionViewModel._spConnectionViewModel._sptargetContext;                
                    ucrExplorer._explorerViewModel.NavVisibility = Visibility.Collapsed;
                    ucrExplorer.GridSPOConnectionPanel.Visibility = Visibility.Collapsed;
                    ucrExplorer.GridConnectionPanel.Visibility = Visibility.Collapsed;
                    SharePointExplorer targetView = new SharePointExplorer();
                    // The view model comes from Home, which after Page_Loaded is this page's
                    // _mainViewModel, so the target pane adds items to the same ImportItems list.
                    targetView._mainViewModel = (((App.Current.MainWindow as MainWindow).Navigation.Content as Home).MainViewModel);
                    SharePointExplorerViewModel viewModel = new SharePointExplorerViewModel();
                    viewModel._spContextContainer = new SPContextContainer();
                    viewModel._spContextContainer._spContext = _navigationPage._spOnlineClaimsContext._spContext;
                    targetView.DataContext = viewModel;
                    if (ucrExplorer.GridSP.Children.Count > 0)
                    {
                        ucrExplorer.GridSP.Children.Clear();
                    }
                    ucrExplorer.GridSP.Children.Insert(0, targetView);
                    targetView.Load(_navigationPage._spOnlineClaimsContext._context, SharePointExplorerCategory.Site, true);
                    _mainViewModel.ExplorerView = ucrExplorer;
                    _mainViewModel.ExplorerViewModel = ucrExplorer._explorerViewModel;
                    _mainViewModel.ItemsSelectionPage = this;
                    _mainViewModel._settings.MigrationJobType = JobType.SharePointMigration;
                    (((App.Current.MainWindow as MainWindow).Navigation.Content as Home).MainViewModel) = _mainViewModel;
                }
            }
            catch (Exception ex)
            {
                // Any failure while building or loading the target view is shown to the user in a
                // message box rather than thrown.
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Returns false and moves the explorer's tab focus when no items are selected; the count
        /// is read through Home, so Page_Loaded must have installed this page's view model first.
        /// </summary>
        public bool Validate()
        {
            if (((App.Current.MainWindow as MainWindow).Navigation.Content as Home).MainViewModel.ImportItems.Count == 0)
            {
                { this.ucrExplorer.SetTabIndex(); return false; }
            }
            return true;
        }

        /// <summary>
        /// Writes one ItemsToImport row per selected item, in place of the rows held before, and
        /// writes the file named by TaskSettingsCSVFile. Failures are swallowed, so the caller
        /// cannot tell whether anything was written.
        /// </summary>
        public void Save()
        {
            try
            {
                // The existing rows are cleared first, so after Save the table holds only the
                // current selection.
                _navigationPage.TaskSettings.ItemsToImport.ContentTable.Rows.Clear();
                foreach (ItemsToImportModel importmodel in ((App.Current.MainWindow as MainWindow).Navigation.Content as Home).MainViewModel.ImportItems)
                {
                    long itemsCount = 0;                    
                    string traversalOption = string.Empty;
                    // Labels and short codes map to the same code; for example, "Content Only" and
                    // "CO" both store "CO", while an empty option from a file row stores "HWC".
                    if (importmodel.FolderTraversalOption == HierarchyOnly || importmodel.FolderTraversalOption == HO)
                    {
                        traversalOption = HO;
                    }
                    else if (importmodel.FolderTraversalOption == HierarchyWithContent || importmodel.FolderTraversalOption == HWC)
                    {
                        traversalOption = HWC;
                    }
                    else if (importmodel.FolderTraversalOption == HierarchyWithLatestContent || importmodel.FolderTraversalOption == HLVC)
                    {
                        traversalOption = HLVC;
                    }
                    else if (importmodel.FolderTraversalOption == ContentOnly || importmodel.FolderTraversalOption == CO)
                    {
                        traversalOption = CO;
                    }                  
                    else
                    {
                        traversalOption = DefaultTraversalOption;
                    }
                    // Besides the paths and traversal code, each row is written with a literal
                    // true and "Yes" or "No" for CreateTopLevelFolder; itemsCount is passed by
                    // reference for Add to update.
                    _navigationPage.TaskSettings.ItemsToImport.Add(
                           null, importmodel.FilePath, importmodel.TargetPath, true,
                           importmodel.CreateTopLevelFolder ? Yes : No, traversalOption, "", ref itemsCount, "", "", "", null);
                }
                // The content file name is set from TaskSettingsCSVFile before Save, so the rows
                // are written to the task's settings file.
                _navigationPage.TaskSettings.ContentFileName = _navigationPage.TaskSettings.TaskSettingsCSVFile;
                _navigationPage.TaskSettings.ItemsToImport.ContentFileName = _navigationPage.TaskSettings.ContentFileName;
                _navigationPage.TaskSettings.ItemsToImport.Save();

            }
            catch (Exception ex)
            {

            }
        }
        /// <summary>
        /// Writes the rows already in ItemsToImport to TaskSettingsCSVFile without rebuilding them
        /// from the selection, and unlike Save it lets exceptions reach the caller.
        /// </summary>
        public void SaveSettings()
        {
            _navigationPage.TaskSettings.ItemsToImport.ContentFileName = _navigationPage.TaskSettings.TaskSettingsCSVFile;
            _navigationPage.TaskSettings.ItemsToImport.Save();
        }        
    }
}
