/*
 * Runs the settings step of a migration wizard. It shows a grid of tiles, one per settings area,
 * and opening a tile loads the matching sub-page into a frame beside a narrow stack list of the
 * same tiles. The constructor builds every sub-page once, all sharing one NavigationPages object,
 * and LoadItemsView fills both lists from a single list whose order depends on the job type;
 * ChangeColor, Page_Loaded and the index switches all rely on that order. Picking a grid tile
 * selects the same tile in the stack list, whose handler validates the current sub-page, saves
 * every opened sub-page and then navigates the frame. Orange borders mark tiles whose stored task
 * settings differ from their defaults.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using FSUIManagement.ViewModel;
using System.Windows.Media.Animation;
using DockitMigrator;
using FSUIManagement.MigrationSettings;
using FSUIManagement.NavigatePage;
using DMSHome.Pages;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.AllList.Updating.Model;
using SPUIManagement.Wizards.Views;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// Interaction logic for FSMigrationSettingsPage.xaml
    /// </summary>
    public partial class FSMigrationSettingsPage : Page
    {
        #region Fields
        /// <summary>
        /// The sub-page fields are created once in the constructor and reused on every navigation.
        /// Each tile therefore always opens the same instance, and SaveMigrationSettings and
        /// ValidateMigrationSettings act on that same instance.
        /// </summary>
        public DragDrop dragDrop;
        public FileOptionsPage fileOptionsPage;
        public FSFilterPage fsFilterPage;
        private ItemsSelectionPage itemsSelectionPage;
        private PerformanceTunerPage performanceTunerPage;
        public PostMigrationSettingsPage postMigrationSettingsPage;
        private RenamingRules renamingRules;
        public ColumnMapping columnMapping;
        public DomainMapping domainMapping;
        public UserMapping userMapping;
        public PermissionMapping permissionMapping;
        public FileVersionListStatusPage listFileVersionStatus;
        public FileVersionStatusPage FileVersionStatus;
        private bool _isEdited;
        /// <summary>
        /// True only while SettingsListView_SelectionChanged is running. It tells the stack list
        /// handler that the selection was set by code, so that handler skips saving the opened
        /// sub-pages.
        /// </summary>
        private bool _isTriggered;
        private NavigationPages _navigationPage = new NavigationPages();
        private string _jobType = "";
        /// <summary>
        /// Holds the stack index reached after the last passed validation. It starts at -1, which
        /// makes a failed validation fall back to the first tile.
        /// </summary>
        private int _currentSelectedIndex = -1;
        /// <summary>
        /// Starts true, so the first Page_Loaded shows the tile grid. In this class it is only ever
        /// set to false, by the stack list handler once a sub-page is shown.
        /// </summary>
        private bool _isPageLoaded = true;
        #endregion
        #region Constructor
        public FSMigrationSettingsPage(string jobType, NavigationPages naviagtionPage, bool isEditMode)
        {
            // Every comparison in this class checks _jobType against a JobTypes name turned into a
            // string. If the value from JobTypeOf matches none of them, no tile list is built.
            _navigationPage = naviagtionPage;
            _jobType = CommonResources.JobTypeOf(jobType);
            _isEdited = isEditMode;
            // Must run before LoadItemsView, which sets ItemsSource and Visibility on named
            // controls that only exist after InitializeComponent.
            InitializeComponent();
            // A new FSSettingsModel becomes both this page's binding source and Home's
            // MainViewModel.FSModel, so both sides use one object. The casts require the main
            // window to be a MainWindow whose Navigation content is a Home; otherwise an as cast
            // yields null and the assignment throws a NullReferenceException.
            FSSettingsModel settings = new FSSettingsModel();
            this.DataContext = settings;
            ((Application.Current.MainWindow as MainWindow).Navigation.Content as Home).MainViewModel.FSModel = settings;
            // Every sub-page receives the same NavigationPages instance. This class also reads
            // TaskSettings, OpenedPages and CurrentSettingsPage from that instance.
            fsFilterPage = new FSFilterPage(_navigationPage);
            itemsSelectionPage = new ItemsSelectionPage(_navigationPage,isEditMode);
            postMigrationSettingsPage = new PostMigrationSettingsPage(_navigationPage);
            performanceTunerPage = new PerformanceTunerPage(_navigationPage);
            dragDrop = new DragDrop(_navigationPage, true);
            fileOptionsPage = new FileOptionsPage(_navigationPage);
            renamingRules = new RenamingRules(_navigationPage);
            columnMapping = new ColumnMapping(_navigationPage);
            // Column mapping is the only sub-page whose Load is called here, before it is first
            // shown.
            columnMapping.Load();
            domainMapping = new DomainMapping(_navigationPage);
            userMapping = new UserMapping(_navigationPage);
            permissionMapping = new PermissionMapping(_navigationPage);
            listFileVersionStatus = new FileVersionListStatusPage(_navigationPage);
            FileVersionStatus = new FileVersionStatusPage(_navigationPage);
            // Runs last, after every sub-page field is set, and leaves the page on the tile grid.
            LoadItemsView();
        }
        #endregion
        #region Page Load
        /// <summary>
        /// Load the File system migration wizard pages
        /// </summary>
        void LoadItemsView()
        {
            // The template buttons start hidden. Only opening the column, domain, user or
            // permission mapping page shows them.
            ButtonsPanel.Visibility = Visibility.Collapsed;
            if (_jobType == (JobTypes.SharePointOnline.ToString()))
            {
                // SharePoint Online tile order: 0 drag and drop, 1 column mapping, 2 domain
                // mapping, 3 user mapping, 4 permission mapping, 5 file options, 6 filter options,
                // 7 post-migration validation, 8 renaming rules. ChangeColor, Page_Loaded and
                // SettingsListView_SelectionChanged use these indexes, so any reorder must be
                // repeated there.
                List<SettingsStackListViewTitle> items = new List<SettingsStackListViewTitle>();
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.DragDrop, Image = CommonResources.DragDropImageSource, SettingsDescription = CommonResources.DragDropImageDescriptionSource});
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.ColumnMapping, Image = CommonResources.ColumMappingImageSource, SettingsDescription = CommonResources.ColumnMappingImageDescriptionSource, ImageWidth =60, ListImageWidth = 40});
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.DomainMapping, Image = CommonResources.DomainMappingImageSource, SettingsDescription = CommonResources.DomainMappingImageDescriptionSource , ImageWidth = 30, ListImageWidth = 20 });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.UserMapping, Image = CommonResources.UserMappingImageSource, SettingsDescription = CommonResources.UserMappingImageDescriptionSource });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.PermissionMappping, Image = CommonResources.PermissionMappingImageSource, SettingsDescription = CommonResources.PermissionMappingImageDescriptionSource });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.FileOptions, Image = CommonResources.FileOptionsImageSource,SettingsDescription = CommonResources.FileOptionsImageDescriptionSource });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.FilterOptions, Image = CommonResources.FilterOptionImageSource, SettingsDescription = CommonResources.FilterOptionImageDDescriptionSource });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.PostMigrationValidation, Image = CommonResources.PostMigrationValidationImageSource,SettingsDescription= CommonResources.PostMigrationValidationImageDescriptionSource, ImageWidth = 60, ListImageWidth = 40 });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.FileRenamingRules, Image = CommonResources.FileRenamingRulesImageSource ,SettingsDescription = CommonResources.FileRenamingRulesImageDescriptionSource });
                // Both views get the same list instance, so a tile has the same position in the
                // grid and in the stack list.
                SettingsStackListView.ItemsSource = items;
                SettingsListView.ItemsSource = items;
            }
            else if (_jobType == (JobTypes.OneDriveForBusiness.ToString()))
            {
                // OneDrive for Business gets the same nine tiles in the same order, so the same
                // indexes apply. Only some image widths differ, for example ListImageWidth 25 on
                // the file and filter option tiles.
                List<SettingsStackListViewTitle> items = new List<SettingsStackListViewTitle>();
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.DragDrop, Image = CommonResources.DragDropImageSource, SettingsDescription = CommonResources.DragDropImageDescriptionSource , ImageWidth = 60});
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.ColumnMapping, Image = CommonResources.ColumMappingImageSource, SettingsDescription = CommonResources.ColumnMappingImageDescriptionSource, ImageWidth = 60, ListImageWidth = 40});
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.DomainMapping, Image = CommonResources.DomainMappingImageSource ,SettingsDescription = CommonResources.DomainMappingImageDescriptionSource, ImageWidth = 30 , ListImageWidth = 20 });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.UserMapping, Image = CommonResources.UserMappingImageSource, SettingsDescription = CommonResources.UserMappingImageDescriptionSource });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.PermissionMappping, Image = CommonResources.PermissionMappingImageSource, SettingsDescription = CommonResources.PermissionMappingImageDescriptionSource });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.FileOptions, Image = CommonResources.FileOptionsImageSource, SettingsDescription = CommonResources.FileOptionsImageDescriptionSource , ListImageWidth = 25 });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.FilterOptions, Image = CommonResources.FilterOptionImageSource, SettingsDescription = CommonResources.FilterOptionImageDDescriptionSource , ListImageWidth = 25 });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.PostMigrationValidation, Image = CommonResources.PostMigrationValidationImageSource, SettingsDescription = CommonResources.PostMigrationValidationImageDescriptionSource , ImageWidth = 60, ListImageWidth = 40 });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.FileRenamingRules, Image = CommonResources.FileRenamingRulesImageSource, SettingsDescription = CommonResources.FileRenamingRulesImageDescriptionSource });

                SettingsStackListView.ItemsSource = items;
                SettingsListView.ItemsSource = items;
            }
            else if (_jobType == (JobTypes.OnPremises.ToString()) || _jobType == (JobTypes.NTFS.ToString()))
            {
                // OnPremises and NTFS get three tiles: 0 column mapping, 1 filter options, and at
                // 2 a tile specific to the job type. Because only one of ViewListTemplateMapping
                // and ViewItem is ever added, both map to stack index 2 elsewhere.
                List<SettingsStackListViewTitle> items = new List<SettingsStackListViewTitle>();
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.ColumnMapping, Image = CommonResources.ColumMappingImageSource, SettingsDescription = CommonResources.ColumnMappingImageDescriptionSource, ImageWidth = 60, ListImageWidth = 40 });
                items.Add(new SettingsStackListViewTitle { Title = CommonResources.FilterOptions, Image = CommonResources.FilterOptionImageSource, SettingsDescription = CommonResources.FileOptionsDescriptionSharePoint });
                if (_jobType == (JobTypes.OnPremises.ToString()))
                {
                    items.Add(new SettingsStackListViewTitle { Title = CommonResources.ViewListTemplateMapping, Image = CommonResources.FileOptionsImageSource, SettingsDescription = CommonResources.ViewListTemplateMappingDescription , ImageWidth = 40 });
                }
                else
                {
                    items.Add(new SettingsStackListViewTitle { Title = CommonResources.ViewItem, Image = CommonResources.FileOptionsImageSource, SettingsDescription = CommonResources.ViewItemsDescription , ImageWidth = 40 });

                }
                SettingsStackListView.ItemsSource = items;
                SettingsListView.ItemsSource = items;
            }
            // Whatever the job type, the method ends on the grid with the frame and stack list
            // hidden. A job type that matches no branch leaves both ItemsSource values as they
            // were.
            SettingsListView.Visibility = Visibility.Visible;
            SettingsListViewFrame.Visibility = Visibility.Collapsed;
            SettingsStackListView.Visibility = Visibility.Collapsed;
            // Runs after ItemsSource is assigned, because ChangeColor casts the stack list's
            // ItemsSource to the list just built and writes border colours by index.
            ChangeColor();
        }
        /// <summary>
        /// Selection changed event for settings page
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SettingsStackListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Clears any error left by an earlier failed attempt before the new check runs.
            ErrorIndicator.Visibility = Visibility.Collapsed;
            // Validate the sub-page recorded in _navigationPage.CurrentSettingsPage before leaving it. If
            // validation fails, the selection is pushed back and no navigation happens.
            if (ValidateMigrationSettings())
            {
                ErrorIndicator.Visibility = Visibility.Collapsed;
                // When SettingsListView_SelectionChanged made this selection, _isTriggered is true
                // and the opened sub-pages are not saved on this pass.
                if (!_isTriggered)
                {
                    // Each opened sub-page runs its Save before the frame moves to another page,
                    // so values entered on the page being left are stored.
                    SaveMigrationSettings();
                }
                SettingsStackListViewTitle selectedItem = (SettingsStackListViewTitle)SettingsStackListView.SelectedItem;
                // The index is recorded before the null check, so a cleared selection stores -1
                // and a later failed validation falls back to tile 0.
                _currentSelectedIndex = SettingsStackListView.SelectedIndex;
                if (selectedItem == null)
                {
                    // A cleared selection rebuilds the tile lists and returns to the grid instead
                    // of opening a sub-page.
                    LoadItemsView();
                    return;
                }
                // The tile title is the routing key; each case label is a CommonResources
                // constant. A title that matches no case still updates the header and description,
                // but the frame keeps its current page.
                string selectedItemName = (selectedItem.Title);
                HeaderText.Text = selectedItem.Title;
                DescriptionText.Text = selectedItem.SettingsDescription;
                SettingsListViewFrame.Visibility = Visibility.Visible;
                SettingsListView.Visibility = Visibility.Collapsed;

                // In each branch the buttons panel is shown only for the column, domain, user and
                // permission mapping pages. Those are the four page types that the load, save and
                // refresh button handlers act on.
                if (_jobType == (JobTypes.SharePointOnline.ToString()))
                {
                    switch (selectedItemName)
                    {
                        case CommonResources.DragDrop:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(dragDrop);
                            break;
                        case CommonResources.ColumnMapping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(columnMapping);
                            break;
                        case CommonResources.FilterOptions:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(fsFilterPage);
                            break;
                        case CommonResources.DomainMapping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(domainMapping);
                            break;
                        case CommonResources.UserMapping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(userMapping);
                            break;
                        case CommonResources.PermissionMappping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(permissionMapping);
                            break;
                        case CommonResources.FileOptions:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(fileOptionsPage);
                            break;
                        case CommonResources.PostMigrationValidation:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(postMigrationSettingsPage);
                            break;
                        case CommonResources.FileRenamingRules:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(renamingRules);
                            break;
                    }
                    // Records that a sub-page is open. When this page loads again, Page_Loaded
                    // then restores the buttons panel instead of resetting to the grid.
                    IsPageLoaded = false;
                }
                else if (_jobType == (JobTypes.OneDriveForBusiness.ToString()))
                {
                    // Same routing as SharePoint Online, because both job types build the same
                    // nine tiles.
                    switch (selectedItemName)
                    {
                        case CommonResources.DragDrop:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(dragDrop);
                            break;
                        case CommonResources.ColumnMapping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(columnMapping);
                            break;
                        case CommonResources.FilterOptions:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(fsFilterPage);
                            break;
                        case CommonResources.DomainMapping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(domainMapping);
                            break;
                        case CommonResources.UserMapping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(userMapping);
                            break;
                        case CommonResources.PermissionMappping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(permissionMapping);
                            break;
                        case CommonResources.FileOptions:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(fileOptionsPage);
                            break;
                        case CommonResources.PostMigrationValidation:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(postMigrationSettingsPage);
                            break;
                        case CommonResources.FileRenamingRules:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(renamingRules);
                            break;
                    }
                    IsPageLoaded = false;
                }
                else if (_jobType == (JobTypes.OnPremises.ToString()) || _jobType == (JobTypes.NTFS.ToString()))
                {
                    // The third tile is ViewListTemplateMapping for OnPremises or ViewItem for
                    // NTFS. Either case routes by job type: OnPremises goes to
                    // listFileVersionStatus and NTFS to FileVersionStatus.
                    switch (selectedItemName)
                    {
                        case CommonResources.ColumnMapping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(columnMapping);
                            break;
                        case CommonResources.FilterOptions:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(fsFilterPage);
                            break;
                        case CommonResources.DomainMapping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(domainMapping);
                            break;
                        case CommonResources.UserMapping:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(userMapping);
                            break;
                        case CommonResources.ViewListTemplateMapping:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            if (_jobType == (JobTypes.OnPremises.ToString()))
                            {
                                SettingsListViewFrame.Navigate(listFileVersionStatus);
                            }
                            else if (_jobType == (JobTypes.NTFS.ToString()))
                            {
                               SettingsListViewFrame.Navigate(FileVersionStatus);
                            }
                            break;
                        case CommonResources.ViewItem:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            if (_jobType == (JobTypes.OnPremises.ToString()))
                            {
                                SettingsListViewFrame.Navigate(listFileVersionStatus);
                            }
                            else if (_jobType == (JobTypes.NTFS.ToString()))
                            {
                                SettingsListViewFrame.Navigate(FileVersionStatus);
                            }
                            break;
                    }
                    IsPageLoaded = false;
                }
            }
            else
            {
                // On failure the error indicator stays visible and the selection returns to the
                // last index that passed, or to tile 0 if there is none. Assigning SelectedIndex
                // raises SelectionChanged again, so this handler runs once more with the restored
                // tile.
                ErrorIndicator.Visibility = Visibility.Visible;
                if (_currentSelectedIndex != -1)
                {
                    SettingsStackListView.SelectedIndex = _currentSelectedIndex;
                }
                else
                    SettingsStackListView.SelectedIndex = 0;
            }
        }
        #endregion
        #region IsPageLoaded
        /// <summary>
        /// Gets and sets IsPageLoaded properties
        /// </summary>
        public bool IsPageLoaded
        {
            // Read by Page_Loaded: true shows the tile grid, while false keeps the open sub-page
            // and restores its buttons panel.
            get { return _isPageLoaded; }
            set { _isPageLoaded = value; }
        }
        #endregion
        #region tbChangeView_Click
        /// <summary>
        /// To load items view after page changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void tbChangeView_Click(object sender, RoutedEventArgs e)
        {
            // Rebuilds both tile lists, recolours them and shows the grid again, as the
            // constructor does.
            LoadItemsView();
        }
        #endregion
        #region Size Changed
        /// <summary>
        /// To change the items view height and width
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void grdMain_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Recomputes the grid list's size on every resize of the main grid.
            ChangeSize();
        }
        /// <summary>
        /// change size of the items
        /// </summary>
        void ChangeSize()
        {
            // Any exception raised while sizing is caught and ignored, so a resize never stops on
            // an error.
            try
            {
                // The grid list is only resized while tbChangeView is collapsed; otherwise it
                // keeps its last size.
                if (tbChangeView.Visibility == Visibility.Collapsed)
                {
                    // Wide windows give the grid five sixths of the space, so 1200 x 720 gives
                    // 1000 x 600. Below 900 pixels of width the full size is used, so 800 x 600
                    // stays 800 x 600.
                    double width = grdMain.ActualWidth / 1.2;
                    double height = grdMain.ActualHeight / 1.2;
                    if (grdMain.ActualWidth < 900)
                    {
                        width = grdMain.ActualWidth;
                        height = grdMain.ActualHeight;
                    }
                    SettingsListView.Width = width;
                    SettingsListView.Height = height;
                }
            }
            catch (Exception)
            {
            }
        }
        #endregion
        #region SettingsListView_SelectionChanged
        private void SettingsListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Stays set for the whole handler, so the stack list handler raised by the
            // SelectedIndex assignments below does not save the opened sub-pages.
            _isTriggered = true;
            int index = SettingsListView.SelectedIndex;
            // The index is compared with CommonResources.NavigationImageIndex as text. A match
            // keeps the grid shown and opens nothing.
            if (index.ToString() == CommonResources.NavigationImageIndex)
            {
                SettingsListView.Visibility = Visibility.Visible;
                SettingsListViewFrame.Visibility = Visibility.Collapsed;
                SettingsStackListView.Visibility = Visibility.Collapsed;
            }
            else
            {
                // Switches to the split view and finds the tile's stack position by title. Setting
                // the stack index runs the stack list handler, which validates, navigates and, on
                // failure, resets the index.
                string title = ((SettingsStackListViewTitle)SettingsListView.SelectedItem).Title.ToString();
                SettingsListView.Visibility = Visibility.Collapsed;
                SettingsListViewFrame.Visibility = Visibility.Visible;
                SettingsStackListView.Visibility = Visibility.Visible;
                if (_jobType == (JobTypes.SharePointOnline.ToString()))
                {
                    // These indexes follow the SharePoint Online order built in LoadItemsView.
                    switch (title)
                    {
                        case CommonResources.DragDrop:
                            SettingsStackListView.SelectedIndex = 0;
                            break;
                        case CommonResources.ColumnMapping:
                            SettingsStackListView.SelectedIndex = 1;
                            break;
                        case CommonResources.DomainMapping:
                            SettingsStackListView.SelectedIndex = 2;
                            break;
                        case CommonResources.UserMapping:
                            SettingsStackListView.SelectedIndex = 3;
                            break;
                        case CommonResources.PermissionMappping:
                            SettingsStackListView.SelectedIndex = 4;
                            break;
                        case CommonResources.FileOptions:
                            SettingsStackListView.SelectedIndex = 5;
                            break;
                        case CommonResources.FilterOptions:
                            SettingsStackListView.SelectedIndex = 6;
                            break;
                        case CommonResources.PostMigrationValidation:
                            SettingsStackListView.SelectedIndex = 7;
                            break;
                        case CommonResources.FileRenamingRules:
                            SettingsStackListView.SelectedIndex = 8;
                            break;
                        case CommonResources.NavigationText:
                            SettingsStackListView.SelectedIndex = 9;
                            break;
                    }
                }
                else if (_jobType == (JobTypes.OneDriveForBusiness.ToString()))
                {
                    // These indexes follow the OneDrive for Business order, which is the same as
                    // SharePoint Online.
                    switch (title)
                    {
                        case CommonResources.DragDrop:
                            SettingsStackListView.SelectedIndex = 0;
                            break;
                        case CommonResources.ColumnMapping:
                            SettingsStackListView.SelectedIndex = 1;
                            break;
                        case CommonResources.DomainMapping:
                            SettingsStackListView.SelectedIndex = 2;
                            break;
                        case CommonResources.UserMapping:
                            SettingsStackListView.SelectedIndex = 3;
                            break;
                        case CommonResources.PermissionMappping:
                            SettingsStackListView.SelectedIndex = 4;
                            break;
                        case CommonResources.FileOptions:
                            SettingsStackListView.SelectedIndex = 5;
                            break;
                        case CommonResources.FilterOptions:
                            SettingsStackListView.SelectedIndex = 6;
                            break;
                        case CommonResources.PostMigrationValidation:
                            SettingsStackListView.SelectedIndex = 7;
                            break;
                        case CommonResources.FileRenamingRules:
                            SettingsStackListView.SelectedIndex = 8;
                            break;
                        case CommonResources.NavigationText:
                            SettingsStackListView.SelectedIndex = 9;
                            break;
                    }
                }
                else if( _jobType == (JobTypes.OnPremises.ToString()) || _jobType == (JobTypes.NTFS.ToString()))
                {
                    // ViewListTemplateMapping and ViewItem both map to 2 because LoadItemsView
                    // puts exactly one of them there, depending on the job type.
                    switch (title)
                    {
                        case CommonResources.ColumnMapping:
                            SettingsStackListView.SelectedIndex = 0;
                            break;
                        case CommonResources.FilterOptions:
                            SettingsStackListView.SelectedIndex = 1;
                            break;
                        case CommonResources.ViewListTemplateMapping:
                            SettingsStackListView.SelectedIndex = 2;
                            break;
                        case CommonResources.ViewItem:
                            SettingsStackListView.SelectedIndex = 2;
                            break;
                    }
                }
            }
            // Cleared after the selection change has run, so later user clicks on the stack list
            // save as usual.
            _isTriggered = false;
        }
        #endregion
        #region Color change Stack items
        /// <summary>
        /// Gives an orange border to each tile whose task settings differ from their defaults and
        /// resets the others to CommonResources.DefaultColor. The branch is chosen from
        /// TaskSettings.TaskType, not from _jobType, and each branch writes fixed indexes. It
        /// therefore depends on the tile order LoadItemsView built for the same job type.
        /// </summary>
        private void ChangeColor()
        {
            // SharePoint Online and OneDrive for Business run nine checks, one for each tile from
            // 0 to 8.
            if (_navigationPage.TaskSettings != null &&
                (CommonResources.JobTypeOf(_navigationPage.TaskSettings.TaskType) == (JobTypes.SharePointOnline.ToString()) ||
                CommonResources.JobTypeOf(_navigationPage.TaskSettings.TaskType) == (JobTypes.OneDriveForBusiness.ToString())))
            {
                // Tile 0, drag and drop, is marked when a metadata file name is set.
                if (_navigationPage.TaskSettings.MappingMetadata.MetadataFile != string.Empty)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[0].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[0].BorderColor = (Brush)new BrushConverter().
                            ConvertFromString((CommonResources.DefaultColor));
                }
                // Tile 1, column mapping, is marked when at least one mapping row exists.
                if (_navigationPage.TaskSettings.MappingMetadata.MappingColumns.Rows().Count > 0)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[1].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[1].BorderColor = (Brush)new BrushConverter().
                            ConvertFromString((CommonResources.DefaultColor));
                }
                // Tiles 2, 3 and 4 are marked when a domain, user or permissions template name is
                // set, respectively.
                if (_navigationPage.TaskSettings.PermissionsMappingOptions.DomainTemplateName != string.Empty)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[2].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[2].BorderColor = (Brush)new BrushConverter().
                            ConvertFromString((CommonResources.DefaultColor));
                }
                if (_navigationPage.TaskSettings.PermissionsMappingOptions.UserTemplateName != string.Empty)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[3].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[3].BorderColor = (Brush)new BrushConverter().ConvertFromString((CommonResources.DefaultColor));
                }
                if (_navigationPage.TaskSettings.PermissionsMappingOptions.PermissionsTemplateName != string.Empty)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[4].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[4].BorderColor = (Brush)new BrushConverter().ConvertFromString((CommonResources.DefaultColor));
                }
                // Tile 5, file options, is marked when either the folder option or the file option
                // differs from UseExistingSettings.
                if (_navigationPage.TaskSettings.FolderOptions.Option != FolderOptions.ExistingFolderSettingsOption.UseExistingSettings || _navigationPage.TaskSettings.FileOptions.Option != FileOptions.ExistingFileSettingsOptions.UseExistingSettings)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[5].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[5].BorderColor = (Brush)new BrushConverter().
                           ConvertFromString((CommonResources.DefaultColor));
                }
                // Tile 6, filter options, is marked when an import condition applies to files or
                // to folders.
                if (_navigationPage.TaskSettings.Rule.ApplyImportCondition || _navigationPage.TaskSettings.FolderRule.ApplyImportCondition)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[6].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[6].BorderColor = (Brush)new BrushConverter().
                           ConvertFromString((CommonResources.DefaultColor));
                }
                // Tile 7, post-migration validation, is marked for any move option other than
                // Copy.
                if (_navigationPage.TaskSettings.SourceMoveItem.MoveOption != SourceMoveItem.MoveOptions.Copy)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[7].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[7].BorderColor = (Brush)new BrushConverter().ConvertFromString((CommonResources.DefaultColor));
                }
                // Tile 8, renaming rules, is marked when the folder or file character mappings
                // hold any entry.
                if (_navigationPage.TaskSettings.FolderOptions.CharacterMapping.Count() > 0 || _navigationPage.TaskSettings.FileOptions.CharacterMapping.Count() > 0)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[8].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[8].BorderColor = (Brush)new BrushConverter().ConvertFromString((CommonResources.DefaultColor));
                }
            }
            else if (_navigationPage.TaskSettings != null && CommonResources.JobTypeOf(_navigationPage.TaskSettings.TaskType) == (JobTypes.OnPremises.ToString()))
            {
                // OnPremises branch: tile 0 reflects column mapping rows, tile 1 reflects import
                // conditions, and tile 2 reflects a file option other than UseExistingSettings.
                if (_navigationPage.TaskSettings.MappingMetadata.MappingColumns.Rows().Count > 0)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[0].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[0].BorderColor = (Brush)new BrushConverter().
                            ConvertFromString((CommonResources.DefaultColor));
                }
                if (_navigationPage.TaskSettings.Rule.ApplyImportCondition || _navigationPage.TaskSettings.FolderRule.ApplyImportCondition)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[1].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[1].BorderColor = (Brush)new BrushConverter().
                           ConvertFromString((CommonResources.DefaultColor));
                }
                if (_navigationPage.TaskSettings.FileOptions.Option != FileOptions.ExistingFileSettingsOptions.UseExistingSettings)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[2].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[2].BorderColor = (Brush)new BrushConverter().
                           ConvertFromString((CommonResources.DefaultColor));
                }
            }
            else
            {
                // Reached when TaskSettings is null or its task type matches neither earlier
                // branch. This branch reads ListTaskSettings instead and checks the lookup mapping
                // option, the update rule condition and the metadata item action for tiles 0 to 2.
                if (_navigationPage.ListTaskSettings.Lookup.MappingOption == MappingOptions.OneDriveForBusiness)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[0].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[0].BorderColor = (Brush)new BrushConverter().
                               ConvertFromString((CommonResources.DefaultColor));
                }
                if (_navigationPage.ListTaskSettings.UpdateRuleSettings.ApplyImportCondition)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[1].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[1].BorderColor = (Brush)new BrushConverter().
                           ConvertFromString((CommonResources.DefaultColor));
                }
                if (_navigationPage.ListTaskSettings.Metadata.ItemAction != ItemActionOptions.NothingAction)
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[2].BorderColor = Brushes.Orange;
                }
                else
                {
                    ((List<SettingsStackListViewTitle>)SettingsStackListView.ItemsSource)[2].BorderColor = (Brush)new BrushConverter().
                           ConvertFromString((CommonResources.DefaultColor));
                }
            }
        }
        #endregion
        #region Page_Loaded
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // The Back button is enabled on every load, whichever view is restored.
            _navigationPage.Back_Button.IsEnabled = true;
            // Until a sub-page has been opened, the page shows the grid and recolours the tiles,
            // so the borders follow the current TaskSettings each time the page loads.
            if (IsPageLoaded)
            {
                SettingsListView.Visibility = Visibility.Visible;
                SettingsListViewFrame.Visibility = Visibility.Collapsed;
                SettingsStackListView.Visibility = Visibility.Collapsed;
                ChangeColor();
            }
            else
            {
                // A sub-page is still open, so only the buttons panel is restored from the stack
                // index, with the visibility the stack handler gave that tile. For SharePoint
                // Online and OneDrive, indexes 1 to 4 are the mapping tiles; any other index
                // leaves the panel as it is.
                if (_jobType == (JobTypes.SharePointOnline.ToString()) || _jobType == (JobTypes.OneDriveForBusiness.ToString()))
                {
                    switch (SettingsStackListView.SelectedIndex)
                    {
                        case 1:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            break;
                        case 2:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            break;
                        case 3:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            break;
                        case 4:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            break;
                    }
                }
                else if (_jobType == (JobTypes.OnPremises.ToString()) || _jobType == (JobTypes.NTFS.ToString()))
                {
                    // For OnPremises and NTFS only tile 0, column mapping, shows the panel.
                    switch (SettingsStackListView.SelectedIndex)
                    {
                        case 0:
                            ButtonsPanel.Visibility = Visibility.Visible;
                            break;
                        case 1:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            break;
                        case 2:
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            break;
                    }
                }
            }
        }
        #endregion
        #region Mouse Events
        /// <summary>
        /// Hovering over a tile acts on its second child when that child is a Border: the Border
        /// gets the CommonResources.Color background and its height animates to 120 over 200 ms.
        /// </summary>
        private void Grid_MouseEnter(object sender, MouseEventArgs e)
        {
            if (sender != null && sender is Grid)
            {
                Grid grid = sender as Grid;
                // Tiles with fewer than two children, or whose second child is not a Border, are
                // left unchanged.
                if (grid.Children.Count > 1)
                {
                    if (grid.Children[1] is Border)
                    {
                        var border = grid.Children[1] as Border;
                        var bc = new BrushConverter();
                        border.Background = (Brush)bc.ConvertFrom(CommonResources.Color);
                    }

                    if (grid.Children[1] is Border)
                    {
                        Border bdr = (Border)grid.Children[1];
                        if (bdr != null)
                        {
                            // No From value is set, so the animation starts at the Border's
                            // current height. Moving the pointer in or out mid-animation therefore
                            // continues from where the height is.
                            DoubleAnimation doubleanimation = new DoubleAnimation();
                            doubleanimation.To = 120;
                            doubleanimation.Duration = new Duration(TimeSpan.FromMilliseconds(200));

                            Storyboard storyboard = new Storyboard();
                            storyboard.Children.Add(doubleanimation);
                            Storyboard.SetTarget(doubleanimation, bdr);
                            Storyboard.SetTargetProperty(doubleanimation, new PropertyPath(Border.HeightProperty));
                            // A new storyboard is started on every enter and replaces the running
                            // animation on Height.
                            storyboard.Begin(bdr);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Leaving a tile shrinks the same Border to height 0 over 150 ms. The background set on
        /// enter is not reset here.
        /// </summary>
        private void Grid_MouseLeave(object sender, MouseEventArgs e)
        {
            if (sender != null && sender is Grid)
            {
                Grid grid = sender as Grid;
                if (grid.Children.Count > 1)
                {
                    if (grid.Children[1] is Border)
                    {
                        Border bdr = (Border)grid.Children[1];
                        if (bdr != null)
                        {
                            DoubleAnimation doubleanimation = new DoubleAnimation();
                            doubleanimation.To = (0);
                            doubleanimation.Duration = new Duration(TimeSpan.FromMilliseconds(150));

                            Storyboard storyboard = new Storyboard();
                            storyboard.Children.Add(doubleanimation);
                            Storyboard.SetTarget(doubleanimation, bdr);
                            Storyboard.SetTargetProperty(doubleanimation, new PropertyPath(Border.HeightProperty));
                            storyboard.Begin(bdr);
                        }
                    }
                }
            }
        }
        #endregion
        #region Button click event
        /// <summary>
        /// click event for load templates button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnLoadAs_Click(object sender, RoutedEventArgs e)
        {
            // Each button acts on whichever mapping page the frame currently shows. If the frame
            // holds none of these four types, the click does nothing.
            if (SettingsListViewFrame.Content is ColumnMapping)
            {
                (SettingsListViewFrame.Content as ColumnMapping).LoadTemplates();
            }
            if (SettingsListViewFrame.Content is DomainMapping)
            {
                (SettingsListViewFrame.Content as DomainMapping).LoadTemplates();
            }
            if (SettingsListViewFrame.Content is PermissionMapping)
            {
                (SettingsListViewFrame.Content as PermissionMapping).LoadTemplates();
            }
            if (SettingsListViewFrame.Content is UserMapping)
            {
                (SettingsListViewFrame.Content as UserMapping).LoadTemplates();
            }
        }
        /// <summary>
        /// click event for save templates button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnSaveAs_Click(object sender, RoutedEventArgs e)
        {
            // Same dispatch as Load As, calling SaveTemplate on the mapping page currently shown.
            if (SettingsListViewFrame.Content is ColumnMapping)
            {
                (SettingsListViewFrame.Content as ColumnMapping).SaveTemplate();
            }
            if (SettingsListViewFrame.Content is DomainMapping)
            {
                (SettingsListViewFrame.Content as DomainMapping).SaveTemplate();
            }
            if (SettingsListViewFrame.Content is PermissionMapping)
            {
                (SettingsListViewFrame.Content as PermissionMapping).SaveTemplate();
            }
            if (SettingsListViewFrame.Content is UserMapping)
            {
                (SettingsListViewFrame.Content as UserMapping).SaveTemplate();
            }
        }
        /// <summary>
        /// refresh button click event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void RefreshButton_Click(object sender, RoutedEventArgs e)
        {
            // Same dispatch again, calling Refresh on the mapping page currently shown.
            if (SettingsListViewFrame.Content is ColumnMapping)
            {
                (SettingsListViewFrame.Content as ColumnMapping).Refresh();
            }
            if (SettingsListViewFrame.Content is DomainMapping)
            {
                (SettingsListViewFrame.Content as DomainMapping).Refresh();
            }
            if (SettingsListViewFrame.Content is PermissionMapping)
            {
                (SettingsListViewFrame.Content as PermissionMapping).Refresh();
            }
            if (SettingsListViewFrame.Content is UserMapping)
            {
                (SettingsListViewFrame.Content as UserMapping).Refresh();
            }
        }
        #endregion
        #region Save the settings
        /// <summary>
        /// To save the current migration settings: every sub-page opened so far, so a tile the
        /// user left for another keeps its values.
        /// </summary>
        public void SaveMigrationSettings()
        {
            // Saves run in the order of OpenedPages. Page values not in that collection are not
            // saved.
            foreach (SavePage page in _navigationPage.OpenedPages)
            {
                SaveMigrationSettings(page);
            }
        }

        /// <summary>
        /// Calls Save on the stored sub-page for one page value. Column mapping receives the task
        /// type; domain, user and permission mapping receive an empty string.
        /// </summary>
        void SaveMigrationSettings(SavePage page)
        {
            // A page without a case saves nothing.
            switch (page)
            {
                case SavePage.BatchFilePage:
                    // The drag and drop page is saved only for job types other than OnPremises and
                    // NTFS, whose tile lists have no drag and drop tile. This check reads
                    // _navigationPage._taskType, not _jobType.
                    if(CommonResources.JobTypeOf(_navigationPage._taskType) != (JobTypes.OnPremises.ToString()) && CommonResources.JobTypeOf(_navigationPage._taskType) != (JobTypes.NTFS.ToString()))
                    this.dragDrop.Save();
                    break;
                case SavePage.ColumnMapping:
                    this.columnMapping.Save(_navigationPage._taskType);
                    break;
                case SavePage.FilterPage:
                    this.fsFilterPage.Save();
                    break;
                case SavePage.DomainMapping:
                    this.domainMapping.Save("");
                    break;
                case SavePage.UserMapping:
                    this.userMapping.Save("");
                    break;
                case SavePage.PermissionMapping:
                    this.permissionMapping.Save("");
                    break;
                case SavePage.FileOptionsPage:
                    this.fileOptionsPage.Save();
                    break;
                case SavePage.PostMigrationValidationPage:
                    this.postMigrationSettingsPage.Save();
                    break;
                case SavePage.RenamingRulesPage:
                    this.renamingRules.Save();
                    break;
                // The performance tuner page is saved whenever OpenedPages contains it, even
                // though no tile in this class opens it.
                case SavePage.PerformanceTuner:
                    this.performanceTunerPage.Save();
                    break;
                // Only the NTFS status page, FileVersionStatus, is saved; listFileVersionStatus
                // has no case here.
                case SavePage.FileVersionStatusPage:
                    this.FileVersionStatus.Save();
                    break;
            }
        }
        #endregion
        #region Validate the settings
        /// <summary>
        /// Validates the sub-page recorded in CurrentSettingsPage. Until a page opens CurrentSettingsPage holds its first value,
        /// BatchFilePage, which names no page shown, so there is nothing to check yet.
        /// </summary>
        public bool ValidateMigrationSettings()
        {
            // Because || short-circuits, the page's validator runs only when the current page is
            // also in OpenedPages. A false result makes the stack list handler undo the selection
            // change.
            return !_navigationPage.OpenedPages.Contains(_navigationPage.CurrentSettingsPage) || ValidateMigrationSettings(_navigationPage.CurrentSettingsPage);
        }

        /// <summary>
        /// The result defaults to true, so any page without a validating case, such as
        /// ItemVersionStatusPage, lets navigation proceed.
        /// </summary>
        bool ValidateMigrationSettings(SavePage page)
        {
            bool IsValid = true;
            switch (page)
            {
                case SavePage.BatchFilePage:
                    IsValid = dragDrop.Validate();
                    break;
                case SavePage.FilterPage:
                    IsValid = fsFilterPage.Validate();
                    break;
                case SavePage.ColumnMapping:
                    IsValid = columnMapping.Validate();
                    break;
                case SavePage.DomainMapping:
                    IsValid = domainMapping.Validate();
                    break;
                case SavePage.UserMapping:
                    IsValid = userMapping.Validate();
                    break;
                case SavePage.PermissionMapping:
                    IsValid = permissionMapping.Validate();
                    break;
                case SavePage.RenamingRulesPage:
                    IsValid = renamingRules.Validate();
                    break;
                case SavePage.FileOptionsPage:
                    IsValid = fileOptionsPage.Validate();
                    break;
                case SavePage.PerformanceTuner:
                    IsValid = performanceTunerPage.Validate();
                    break;
                case SavePage.PostMigrationValidationPage:
                    // The post-migration page exposes a lower-case validate; its result is used
                    // exactly like the others.
                    IsValid = postMigrationSettingsPage.validate();
                    break;
                case SavePage.FileVersionStatusPage:
                    // Only FileVersionStatus, the NTFS status page, has a validation case;
                    // listFileVersionStatus is never validated here.
                    IsValid = FileVersionStatus.Validate();
                    break;
                case SavePage.ItemVersionStatusPage:
                    break;
            }
            return IsValid;
        }
        #endregion
    }
}
