using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Threading;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The main view model's members that its own partial files and the screens read and set:
    /// the panels' visibilities, the connected site, the menus, the child view models and the
    /// saving steps of a finished job.
    /// </summary>
    public partial class MainViewModel
    {
        private Visibility _bcVisiblity = Visibility.Collapsed, _spListViewVisiblity = Visibility.Collapsed, _spArrows = Visibility.Collapsed,
            _spSplitterVisibility = Visibility.Collapsed, _bdrFileSystemVisiblitiy = Visibility.Collapsed, _azureUploadIconVisiblity = Visibility.Collapsed,
            _bdrFSStatusVisiblity = Visibility.Collapsed, _bdrSPStatusVisiblity = Visibility.Collapsed, _ucrSharePoint = Visibility.Collapsed,
            _userAccountVisible = Visibility.Collapsed, _menuComboVisible = Visibility.Collapsed, _goBackVisible = Visibility.Collapsed;
        private bool _listManagerTabVisibility;
        private double _fsColumnDefinition;
        private string _spItemType, _windowTitle, _btnNewProjectContent;
        private double _btnNewProjectIconAngle;

        public Visibility BCVisiblity { get => _bcVisiblity; set { _bcVisiblity = value; OnPropertyChanged(); } }
        public Visibility SPListViewVisiblity { get => _spListViewVisiblity; set { _spListViewVisiblity = value; OnPropertyChanged(); } }
        public Visibility SPArrows { get => _spArrows; set { _spArrows = value; OnPropertyChanged(); } }
        public Visibility SPSplitterVisibility { get => _spSplitterVisibility; set { _spSplitterVisibility = value; OnPropertyChanged(); } }
        public Visibility BDRFileSystemVisiblitiy { get => _bdrFileSystemVisiblitiy; set { _bdrFileSystemVisiblitiy = value; OnPropertyChanged(); } }
        public Visibility AzureUploadIconVisiblity { get => _azureUploadIconVisiblity; set { _azureUploadIconVisiblity = value; OnPropertyChanged(); } }
        public Visibility BDRFSStatusVisiblity { get => _bdrFSStatusVisiblity; set { _bdrFSStatusVisiblity = value; OnPropertyChanged(); } }
        public Visibility bdrSPStatusVisiblity { get => _bdrSPStatusVisiblity; set { _bdrSPStatusVisiblity = value; OnPropertyChanged(); } }
        public Visibility ucrSharePoint { get => _ucrSharePoint; set { _ucrSharePoint = value; OnPropertyChanged(); } }
        public Visibility userAccountVisible { get => _userAccountVisible; set { _userAccountVisible = value; OnPropertyChanged(); } }
        public Visibility menuComboVisible { get => _menuComboVisible; set { _menuComboVisible = value; OnPropertyChanged(); } }
        public Visibility goBackVisible { get => _goBackVisible; set { _goBackVisible = value; OnPropertyChanged(); } }
        public bool ListManagerTabVisibility { get => _listManagerTabVisibility; set { _listManagerTabVisibility = value; OnPropertyChanged(); } }
        public double FSColumnDefinition { get => _fsColumnDefinition; set { _fsColumnDefinition = value; OnPropertyChanged(); } }
        public string SPItemType { get => _spItemType; set { _spItemType = value; OnPropertyChanged(); } }
        public string windowTitle { get => _windowTitle; set { _windowTitle = value; OnPropertyChanged(); } }
        public string btnNewProjectContent { get => _btnNewProjectContent; set { _btnNewProjectContent = value; OnPropertyChanged(); } }
        public double btnNewProjectIconAngle { get => _btnNewProjectIconAngle; set { _btnNewProjectIconAngle = value; OnPropertyChanged(); } }

        public string spUser { get; set; }
        public string spEmail { get; set; }
        public string SPSiteConnectionUrl { get; set; }
        public string SPListUrl { get; set; }
        public string EndOfSPPath { get; set; }
        public bool IsSPConnected { get; set; }
        public bool IsSPOConnected { get; set; }
        /// <summary>Whether the open project has changes not saved yet, and whether its metadata file gave columns.</summary>
        public bool IsEdited { get; set; }
        public bool IsMetadataColumns { get; set; }

        /// <summary>The recent source and target sites, read from the projects folder.</summary>
        public RecentSiteUrl RecentSiteUrl { get; set; }
        public ObservableCollection<SPListModel> SPListcollection { get; set; } = new ObservableCollection<SPListModel>();
        public ObservableCollection<MainViewModelMenu> MenuCollection { get; set; } = new ObservableCollection<MainViewModelMenu>();
        public ObservableCollection<MainViewModelMenu> LeftMenuItems { get; set; } = new ObservableCollection<MainViewModelMenu>();
        public ObservableCollection<MainViewModelMenu> userAccountItems { get; set; } = new ObservableCollection<MainViewModelMenu>();
        public ObservableCollection<TimeZoneMapping> WebTimeZoneItems { get; set; } = new ObservableCollection<TimeZoneMapping>();
        public ObservableCollection<TimeZoneInfo> SystemTimeZones { get; set; } = new ObservableCollection<TimeZoneInfo>();
        /// <summary>The time zone applied to dates, and the site it was read from.</summary>
        public TimeZoneInfo SelectedTimeZone { get; set; }
        public string SelectedTimeZoneWebUrl { get; set; }
        public string SelectedTimeZoneWebTitle { get; set; }
        public string SelectedTimeZoneDescription { get; set; }
        public List<SourceCache> SourceCacheItems { get; set; } = new List<SourceCache>();

        public PermissionMappingViewModel PermissionMappingVM { get; set; }
        public RenamingRulesViewModel RenamingRulesViewModel { get; set; }
        public MetadataListViewModel MetadataListViewModel { get; set; }
        public ColumnMappingViewModel ColumnMappingViewModel { get; set; }
        public MigrationPageViewModel PageViewModel { get; set; } = new MigrationPageViewModel();

        private DashBoardViewModel dashBoardVModel = new DashBoardViewModel();
        public DashBoardViewModel DashBoardVModel { get => dashBoardVModel; set { dashBoardVModel = value; OnPropertyChanged(); } }

        /// <summary>The explorer view of the connected project.</summary>
        public View.Explorer ExplorerView { get; set; }

        /// <summary>The dispatcher of the window the screens run on.</summary>
        public Dispatcher Dispatcher => Application.Current.Dispatcher;

        /// <summary>Writes the project's settings, which hold its site and list template choices.</summary>
        public Task SaveSiteListTemplatesAsync()
        {
            return _settings != null ? SaveProject() : Task.CompletedTask;
        }

        /// <summary>Creates the project's folder under the projects folder.</summary>
        public void CreateProjectFolder(string projectName)
        {
            if (!string.IsNullOrWhiteSpace(projectName))
                Directory.CreateDirectory(Path.Combine(Product.ProjectsFolderPath, projectName));
        }

        /// <summary>Tells the user the job has finished.</summary>
        private void ShowJobCompletionEmailStatus()
        {
            StatusText = "Job completed";
            StatusBarVisiblity = Visibility.Visible;
        }

        /// <summary>Shows the jobs tab with the finished job's activity.</summary>
        private void DisplayActivityView()
        {
            ShowMainTab(2);
        }

        private static void ShowMainTab(int index)
        {
            if ((Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is View.MainPage page)
                page.MainTabControl.SelectedIndex = index;
        }

        private string _validationErrorMsg;

        /// <summary>The validation message the page shows for a few seconds.</summary>
        public string ValidationErrorMsg { get => _validationErrorMsg; set { _validationErrorMsg = value; OnPropertyChanged(); } }

        /// <summary>Shows a message in the page's error panel in place of its home panel.</summary>
        public void DisplayErrorDetailsView(string message)
        {
            if ((Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is View.MainPage page)
            {
                page.HomePanel.Visibility = Visibility.Collapsed;
                page.ErrorContainer.Children.Clear();
                page.ErrorContainer.Children.Add(new System.Windows.Controls.TextBlock { Text = message, TextWrapping = TextWrapping.Wrap });
                page.ErrorPanel.Visibility = Visibility.Visible;
            }
        }

        /// <summary>Shows the dashboard of the saved projects with their runs read again.</summary>
        public void DisplayDashBoardView()
        {
            DashBoardVModel.EnumerateJobs();
            dashBoardVisiblity = Visibility.Visible;
            ShowMainTab(0);
        }

        /// <summary>Gives the screens back their controls once a job has stopped.</summary>
        private void ResetProgressIndicatorProperties()
        {
            IsEnabled = true;
            StatusBarVisiblity = Visibility.Collapsed;
        }

        /// <summary>Offers the recent target sites in the URL box.</summary>
        private void SetUrlComboItemSource()
        {
            recentAutocompleteItems = RecentSiteUrl?.RecentSites.Select(s => s.SiteUrl).ToList() ?? new List<string>();
        }

        /// <summary>Shows the SharePoint panels once the site has answered.</summary>
        private void SetPropertiesOnUserSPQueryResult()
        {
            BCVisiblity = Visibility.Visible;
            SPListViewVisiblity = Visibility.Visible;
        }

        /// <summary>Opens a saved project's panels with its own name.</summary>
        private void InitializeDefaultPanelValues()
        {
            TabHeader = _settings?.Name;
            SPListViewVisiblity = Visibility.Visible;
        }

        private void ClearCollecction()
        {
            SPListcollection.Clear();
            WebTimeZoneItems.Clear();
            SourceCacheItems.Clear();
        }
    }

    /// <summary>A menu entry of the main page: its name, image and the signed-in user it shows.</summary>
    public class MainViewModelMenu : SPUIManagement.Wizards.Views.ViewModelBase
    {
        private bool _isVisible = true, _isSelected;

        public MainViewModelMenu() { }

        public MainViewModelMenu(string metroMenuName, string imagePath)
        {
            MetroMenuName = metroMenuName;
            ImagePath = imagePath;
        }

        public string MetroMenuName { get; set; }
        public string ImagePath { get; set; }
        public string userName { get; set; }
        public string userEmail { get; set; }
        public bool IsVisible { get => _isVisible; set { _isVisible = value; OnPropertyChanged(); } }
        public bool IsSelected { get => _isSelected; set { _isSelected = value; OnPropertyChanged(); } }
    }

    /// <summary>The running upload's figures and the columns chosen for it.</summary>
    public class MigrationPageViewModel : SPUIManagement.Wizards.Views.ViewModelBase
    {
        private long _migratedItems;
        private string _spListItemRecord;

        public long MigratedItems { get => _migratedItems; set { _migratedItems = value; OnPropertyChanged(); } }
        public string SPListItemRecord { get => _spListItemRecord; set { _spListItemRecord = value; OnPropertyChanged(); } }
        public ObservableCollection<ColumnMappingModel> SelectedColumnsCollection { get; } = new ObservableCollection<ColumnMappingModel>();
    }
}
