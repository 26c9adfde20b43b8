using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The wizard's shared state that the screens read and set on the main view model: the open
    /// project's settings, the explorer, the project's login state and the status bar.
    /// </summary>
    public partial class MainViewModel : ViewModelBase
    {
        public enum ProjectState { BeforeLogin, LoggedOn, EditMode }

        public enum SiteUserType { TENANTADMIN, PERSONAL, OTHER }

        /// <summary>The open project's settings.</summary>
        public ProjectSettings _settings;

        private ProjectState _projectLoginState = ProjectState.BeforeLogin;
        private string _statusText = string.Empty;
        private Visibility _statusBarVisiblity = Visibility.Collapsed;
        private string _tabHeader;
        private bool _isEnabled = true;
        private Visibility _elapsedTimeVisible = Visibility.Collapsed;
        private Visibility _spConnectionVisiblity = Visibility.Visible;
        private Visibility _dashBoardVisiblity = Visibility.Visible;
        private string _jobCategoryText;
        private string _popMessage;
        private string _timeZonevalidationErrorMsg;
        private Visibility _historyRTBVisibility, _historybdrAzureLogVisibility, _historyManifestFoldersVisibility;

        public ExplorerViewModel ExplorerViewModel { get; set; }
        public ContentControl DeskTopMigrationContentControl { get; set; }
        public SiteUserType UserType { get; set; } = SiteUserType.OTHER;
        public string SPSiteName { get; set; }
        public List<OneDriveUsersModel> OneDriveUsers { get; set; }
        public bool IsNewJob { get; set; }
        public ProjectHistoriesViewModel ProjectHistoryVModel { get; set; }
        public ThresholdSettingsViewModel ThresholdSettingsViewModel { get; set; }
        public bool IsScheduled { get; set; }
        public List<string> recentAutocompleteItems { get; set; } = new List<string>();

        public ProjectState ProjectLoginState { get => _projectLoginState; set { _projectLoginState = value; OnPropertyChanged(); } }
        public string StatusText { get => _statusText; set { _statusText = value; OnPropertyChanged(); } }
        public Visibility StatusBarVisiblity { get => _statusBarVisiblity; set { _statusBarVisiblity = value; OnPropertyChanged(); } }
        public string TabHeader { get => _tabHeader; set { _tabHeader = value; OnPropertyChanged(); } }
        public bool IsEnabled { get => _isEnabled; set { _isEnabled = value; OnPropertyChanged(); } }
        public Visibility ElapsedTimeVisible { get => _elapsedTimeVisible; set { _elapsedTimeVisible = value; OnPropertyChanged(); } }
        public Visibility SPConnectionVisiblity { get => _spConnectionVisiblity; set { _spConnectionVisiblity = value; OnPropertyChanged(); } }
        public Visibility dashBoardVisiblity { get => _dashBoardVisiblity; set { _dashBoardVisiblity = value; OnPropertyChanged(); } }
        public string JobCategoryText { get => _jobCategoryText; set { _jobCategoryText = value; OnPropertyChanged(); } }
        public string PopMessage { get => _popMessage; set { _popMessage = value; OnPropertyChanged(); } }
        public string TimeZonevalidationErrorMsg { get => _timeZonevalidationErrorMsg; set { _timeZonevalidationErrorMsg = value; OnPropertyChanged(); } }
        public Visibility HistoryRTBVisibility { get => _historyRTBVisibility; set { _historyRTBVisibility = value; OnPropertyChanged(); } }
        public Visibility HistorybdrAzureLogVisibility { get => _historybdrAzureLogVisibility; set { _historybdrAzureLogVisibility = value; OnPropertyChanged(); } }
        /// <summary>Writes the open project's settings to its folder under the projects folder.</summary>
        public Task SaveProject()
        {
            return _settings.SaveAsync();
        }

        public Visibility HistoryManifestFoldersVisibility { get => _historyManifestFoldersVisibility; set { _historyManifestFoldersVisibility = value; OnPropertyChanged(); } }
    }
}
