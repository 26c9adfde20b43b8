using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.SQLite;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The history of one run of a project: its sites, sub-sites and lists as the run's history
    /// database in its time-stamped folder records them, with each list's statistics file.
    /// </summary>
    public partial class UsersHistoryViewModel : ViewModelBase
    {
        public ProjectSettings _jobSettings;
        public string _jobName;
        public string _jobHistoryTimeStampFolderPath;
        public List<SubSiteInfo> _subSitesInfos = new List<SubSiteInfo>();
        public List<SPOListInformationModel> _allListInfos = new List<SPOListInformationModel>();
        private List<SPOListInformationModel> _allSiteInfoItems = new List<SPOListInformationModel>();
        private readonly List<UsersHistoryModel> _allUserHistoryItems = new List<UsersHistoryModel>();
        private SQLiteConnection _connection;

        /// <summary>The audit entries of the site shown, which its summary tabs filter by action.</summary>
        public List<SiteOrListAuditLogModel> _auditLogItems = new List<SiteOrListAuditLogModel>();

        /// <summary>The list or library opened from the grid.</summary>
        public ProjectHistoryDetailsViewModel historyDetailViewModel;

        private string _loadingMsg;
        private double _percentageCompleted;
        private long _processedSiteCount;
        private int _activityLogGenerationVisibility = (int)Visibility.Visible;
        private SPOListInformationModel _selectedSiteInfo;
        private ObservableCollection<SPOListInformationModel> _siteInfoItems = new ObservableCollection<SPOListInformationModel>();

        public UsersHistoryViewModel(ProjectSettings jobSettings, string jobHistoryTimeStampFolderPath)
        {
            _jobSettings = jobSettings;
            _jobName = jobSettings == null ? string.Empty : jobSettings.Name;
            _jobHistoryTimeStampFolderPath = jobHistoryTimeStampFolderPath;
        }

        /// <summary>The run's time-stamped history folder.</summary>
        public string TimeStampLogFolderPath
        {
            get { return _jobHistoryTimeStampFolderPath; }
        }

        /// <summary>Opens the history folder of a row, where its list's statistics and logs are.</summary>
        public ICommand ViewLog
        {
            get
            {
                return new RelayCommand(item =>
                {
                    var row = item as UsersHistoryModel;
                    if (row != null && Directory.Exists(row.FilePath))
                    {
                        Process.Start(row.FilePath);
                    }
                });
            }
        }

        /// <summary>The rows the history grid shows for the current level.</summary>
        public ObservableCollection<UsersHistoryModel> UserHistoryItems { get; } = new ObservableCollection<UsersHistoryModel>();

        /// <summary>The breadcrumb: the sites and list opened from the top level down.</summary>
        public ObservableCollection<SPOListInformationModel> SiteInfoItems
        {
            get { return _siteInfoItems; }
            set { _siteInfoItems = value; OnPropertyChanged(); }
        }

        public SPOListInformationModel SelectedSiteInfo
        {
            get { return _selectedSiteInfo; }
            set { _selectedSiteInfo = value; OnPropertyChanged(); }
        }

        /// <summary>Which level the grid shows: the top level, a site's children or a library.</summary>
        public SPOItemClassification ViewCategory { get; set; }

        public string LoadingMsg
        {
            get { return _loadingMsg; }
            set { _loadingMsg = value; OnPropertyChanged(); }
        }

        public double PercentageCompleted
        {
            get { return _percentageCompleted; }
            set { _percentageCompleted = value; OnPropertyChanged(); }
        }

        public long ProcessedSiteCount
        {
            get { return _processedSiteCount; }
            set { _processedSiteCount = value; OnPropertyChanged(); }
        }

        public Visibility ActivityLogGenerationVisibility
        {
            get { return (Visibility)_activityLogGenerationVisibility; }
            set { _activityLogGenerationVisibility = (int)value; OnPropertyChanged(); }
        }

        /// <summary>The run's overall statistics, as saved beside its list statistics.</summary>
        public SiteMigrationStatistics MigrationStatistics { get; private set; }

        /// <summary>The user profile rows the run recorded, each table only where the run kept one.</summary>
        public DataTable UserProfiles { get; private set; } = new DataTable();
        public DataTable ProfileProperties { get; private set; } = new DataTable();
        public DataTable ProfileMappings { get; private set; } = new DataTable();
        public DataTable ProfileSummary { get; private set; } = new DataTable();

        /// <summary>Empties the grid before another level is shown.</summary>
        public void Clear()
        {
            UserHistoryItems.Clear();
        }

        /// <summary>Shows the sites directly below the run's top site, with their lists.</summary>
        public async Task LoadTopLevelItems()
        {
            ViewCategory = SPOItemClassification.Root;
            var webIds = new HashSet<string>(_subSitesInfos.Select(s => s.TargetWebId), StringComparer.InvariantCultureIgnoreCase);
            foreach (var top in _subSitesInfos.Where(s => string.IsNullOrWhiteSpace(s.ParentWebId) || !webIds.Contains(s.ParentWebId)).ToList())
            {
                await RetrieveHistoryAsync(top);
            }
        }

        /// <summary>Shows the sub-sites and lists of one site of the run.</summary>
        public Task GetSiteChildrenInfo(SubSiteInfo siteInfo)
        {
            ViewCategory = SPOItemClassification.Site;
            return RetrieveHistoryAsync(siteInfo);
        }

        private Task BindReplicationAuditValues(SubSiteInfo siteInfo)
        {
            return BindReplicationAuditValues(new SPOListInformationModel { WebId = new Guid(siteInfo.TargetWebId), WebUrl = siteInfo.TargetWebUrl, WebTitle = siteInfo.WebTitle });
        }

        /// <summary>
        /// The totals of one list of the run, from the statistics file in its history folder; null
        /// when the run wrote none. A list whose run recorded errors gives its error count.
        /// </summary>
        private async Task<ProjectHistoryDetailsViewModel> GetProjectHistoryDetailsAsync(string filePath, string jobName, string listName, UsersHistoryModel item)
        {
            string statisticsPath = Path.Combine(filePath, CommonAppSettings.BackUpDetailsFile);
            if (!File.Exists(statisticsPath))
            {
                return null;
            }
            ListMigrationStatistics statistics = await XmlSerializationManager<ListMigrationStatistics>.DeserializeAsync(statisticsPath);
            if (statistics == null)
            {
                return null;
            }
            if (statistics.StartTime != DateTime.MinValue)
            {
                item.StartTime = $"{statistics.StartTime.ToUniversalTime().ToShortDateString()} (UTC) {statistics.StartTime.ToUniversalTime().ToShortTimeString()}";
            }
            if (statistics.EndTime != DateTime.MinValue)
            {
                item.EndTime = $"{statistics.EndTime.ToUniversalTime().ToShortDateString()} (UTC) {statistics.EndTime.ToUniversalTime().ToShortTimeString()}";
            }
            return new ProjectHistoryDetailsViewModel
            {
                _historyPath = filePath,
                TotalErrors = statistics.TotalErrors,
                TotalFilesIgnored = statistics.TotalWarnings,
                ErrorsCount = statistics.TotalErrors.ToString()
            };
        }

        /// <summary>
        /// Gives each list row of the site the status its statistics file gives, where the run
        /// wrote one: with errors, or completed.
        /// </summary>
        private async Task BindListHistoryValuesAsync(SPOListInformationModel siteInfo)
        {
            foreach (var row in _allUserHistoryItems.Where(r => r.WebID == siteInfo.WebId && r.ItemType == ItemType.List).ToList())
            {
                var details = await GetProjectHistoryDetailsAsync(row.FilePath, _jobName, row.UserName, row);
                if (details != null)
                {
                    row.Status = details.TotalErrors > 0 ? AzureMigrationProcessHistoryStatus.LIST_COMPLETED_WITH_ERRORS : AzureMigrationProcessHistoryStatus.SITE_COMPLETED;
                }
            }
        }

        /// <summary>The totals of the run over all its lists, as one site's statistics.</summary>
        private SiteMigrationStatistics GetMigrationStatisticsCollection(List<ListMigrationStatistics> lists)
        {
            var first = lists.FirstOrDefault();
            return new SiteMigrationStatistics
            {
                Project = _jobName,
                Url = first == null ? string.Empty : first.Url,
                StartTime = lists.Count == 0 ? DateTime.MinValue : lists.Min(l => l.StartTime),
                EndTime = lists.Count == 0 ? DateTime.MinValue : lists.Max(l => l.EndTime),
                TotalLists = lists.Count,
                TotalItems = lists.Sum(l => l.TotalItems),
                TotalFiles = lists.Sum(l => l.TotalFiles),
                TotalListItems = lists.Sum(l => l.TotalListItems),
                TotalFolders = lists.Sum(l => l.TotalFolders),
                TotalErrors = lists.Sum(l => l.TotalErrors),
                TotalWarnings = lists.Sum(l => l.TotalWarnings),
                TotalSize = lists.Sum(l => l.TotalSize)
            };
        }

        /// <summary>Reads the run's overall statistics where they were saved.</summary>
        private async Task LoadListMigrationStatistics()
        {
            string path = Path.Combine(_jobHistoryTimeStampFolderPath, Product.ListJobHistoryFolderName, Product.MigrationStatisticsXMLFileName);
            if (File.Exists(path))
            {
                MigrationStatistics = await XmlSerializationManager<SiteMigrationStatistics>.DeserializeAsync(path);
            }
        }

        private async Task LoadUserProfiles() { UserProfiles = await LoadTableAsync("UserProfiles"); }

        private async Task LoadProfileProperties() { ProfileProperties = await LoadTableAsync("ProfileProperties"); }

        private async Task LoadProfileMappings() { ProfileMappings = await LoadTableAsync("ProfileMappings"); }

        private async Task LoadProfileSummary() { ProfileSummary = await LoadTableAsync("ProfileSummary"); }

        /// <summary>All rows of one table of the run's database; an empty table where the run kept none.</summary>
        private async Task<DataTable> LoadTableAsync(string name)
        {
            var table = new DataTable(name);
            if (_connection == null)
            {
                return table;
            }
            using (var exists = new SQLiteCommand(CoreConstants.QUERY_TABLE_EXISTS, _connection))
            {
                exists.Parameters.AddWithValue("@Name", name);
                if (Convert.ToInt64(await exists.ExecuteScalarAsync()) == 0)
                {
                    return table;
                }
            }
            using (var select = new SQLiteCommand("SELECT * FROM [" + name + "]", _connection))
            using (var reader = await select.ExecuteReaderAsync())
            {
                table.Load(reader);
            }
            return table;
        }
    }
}
