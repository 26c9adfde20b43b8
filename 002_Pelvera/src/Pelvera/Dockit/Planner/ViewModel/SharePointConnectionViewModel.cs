using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using Pelvera.Dockit.Planner.Core.SharePoint;
using SPUIManagement.Wizards.Views;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;

namespace Pelvera.Dockit.Planner.ViewModel
{
    /// <summary>
    /// State of one planner run: the source and target connections, the run's figures and the
    /// results shown by the report. The connection pages fill it, the explorer reports into it.
    /// </summary>
    public class SharePointConnectionViewModel : ViewModelBase
    {
        /// <summary>The context connected last: the source's, then the target's.</summary>
        public SPClaimsContext _spContext;
        public SPWebCache _sourcerWebCache;
        public SPWebCache _targetWebCache;

        private string _spSourceSiteConnectionUrl;
        private string _spTargetSiteConnectionUrl;
        private SPClaimsContext _sourceContext;
        private SPClaimsContext _targetContext;
        private string _sourceSharePoint;
        private string _targetSharePoint;
        private string _sourceErrorMsg;
        private string _targetErrorMsg;
        private DateTime _startTime;
        private DateTime _endTime;
        private bool _validationCompleted;
        private string _selectedTab;
        private ObservableCollection<ValidationReport> _preValidationResults = new ObservableCollection<ValidationReport>();
        private string _totalRows;
        private string _taskName;
        private string _totalListsCount;
        private string _totalItemsCount;
        private string _totalErrors;
        private string _spTotalFileSize;
        private bool _taskHistoryShown;

        public string SPSourceSiteConnectionUrl { get { return _spSourceSiteConnectionUrl; } set { _spSourceSiteConnectionUrl = value; OnPropertyChanged(); } }
        public string SPTargetSiteConnectionUrl { get { return _spTargetSiteConnectionUrl; } set { _spTargetSiteConnectionUrl = value; OnPropertyChanged(); } }
        public SPClaimsContext SourceContext { get { return _sourceContext; } set { _sourceContext = value; OnPropertyChanged(); } }
        public SPClaimsContext TargetContext { get { return _targetContext; } set { _targetContext = value; OnPropertyChanged(); } }
        public SPWebCache SourceWebCache { get { return _sourcerWebCache; } }
        public string SourceSharePoint { get { return _sourceSharePoint; } set { _sourceSharePoint = value; OnPropertyChanged(); } }
        public string TargetSharePoint { get { return _targetSharePoint; } set { _targetSharePoint = value; OnPropertyChanged(); } }
        public string SourceErrorMsg { get { return _sourceErrorMsg; } set { _sourceErrorMsg = value; OnPropertyChanged(); } }
        public string TargetErrorMsg { get { return _targetErrorMsg; } set { _targetErrorMsg = value; OnPropertyChanged(); } }
        public DateTime StartTime { get { return _startTime; } set { _startTime = value; OnPropertyChanged(); } }
        public DateTime EndTime { get { return _endTime; } set { _endTime = value; OnPropertyChanged(); } }
        public bool ValidationCompleted { get { return _validationCompleted; } set { _validationCompleted = value; OnPropertyChanged(); } }
        public string SelectedTab { get { return _selectedTab; } set { _selectedTab = value; OnPropertyChanged(); } }
        public ObservableCollection<ValidationReport> PreValidationResults { get { return _preValidationResults; } set { _preValidationResults = value; OnPropertyChanged(); } }
        public string TotalRows { get { return _totalRows; } set { _totalRows = value; OnPropertyChanged(); } }
        public string TaskName { get { return _taskName; } set { _taskName = value; OnPropertyChanged(); } }
        public string TotalListsCount { get { return _totalListsCount; } set { _totalListsCount = value; OnPropertyChanged(); } }
        public string TotalItemsCount { get { return _totalItemsCount; } set { _totalItemsCount = value; OnPropertyChanged(); } }
        public string TotalErrors { get { return _totalErrors; } set { _totalErrors = value; OnPropertyChanged(); } }
        public string SPTotalFileSize { get { return _spTotalFileSize; } set { _spTotalFileSize = value; OnPropertyChanged(); } }
        public bool _TaskHistoryShown { get { return _taskHistoryShown; } set { _taskHistoryShown = value; OnPropertyChanged(); } }

        /// <summary>
        /// The web of a connected context, with its site's users and groups, which the checks
        /// compare: a context made from sign-in cookies has read neither yet.
        /// </summary>
        public static async Task<SPWebCache> LoadWebAsync(SPClaimsContext context)
        {
            SPWebCache web = context.Web ?? await context.GetWebAsync(context.BaseAddress.AbsoluteUri);
            await context.GetSiteUsersAsync();
            return web;
        }

        /// <summary>
        /// The validators' status callback: copies the run's running figures for the progress page.
        /// </summary>
        internal Task ReportStatusAsync(SharePointStatisticsReport report)
        {
            TotalListsCount = report.TotalLists;
            TotalItemsCount = report.TotalListItems.ToString();
            TotalErrors = report.TotalErrors.ToString();
            SPTotalFileSize = report.TotalSize.ToString();
            return Task.CompletedTask;
        }
    }
}
