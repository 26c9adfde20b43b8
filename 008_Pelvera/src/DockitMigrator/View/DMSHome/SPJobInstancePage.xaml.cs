/*
 * Shows one migration job instance. The constructor copies the job's summary into bindable
 * properties, and the page then lists its activity log from SPLogReport.json in the job's
 * ActivityLogPath. Activating a log row through GoToSharePointItemCommand pushes a breadcrumb onto
 * SiteInfoItems, loads rows from the UploadHistory.accdb Access database on a worker thread, and
 * scopes the view to that entry's URL. Counters and per-type totals are not computed while
 * loading: TreeViewData_Filter_1 adds to them as the collection view filters each row, so every
 * refresh goes through ResetCount first, and the totals then feed a site or list summary panel.
 * The breadcrumb, parent and back buttons move the scope up or return to the unscoped list.
 */
namespace DockitMigrator.View.DMSHome
{
    using System;
    using System.Collections.ObjectModel;
    using System.Data;
    using System.Data.OleDb;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Text;
    using System.Threading.Tasks;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Data;
    using System.Windows.Input;
    using System.Xml.Linq;
    using global::DMSHome.Pages;
    using Pelvera.DocKIT.UX.ViewModel;
    using Pelvera.Dockit.AllList;
    using Pelvera.Windows.Application.Logging;
using SPUIManagement.Wizards.Views;

    /// <summary>
    /// Interaction logic for SPJobInstancePage.xaml
    /// </summary>
    public partial class SPJobInstancePage : Page, System.ComponentModel.INotifyPropertyChanged, ILogActions
    {
        #region Private Fields

        /// <summary>
        /// The job row this page was opened for. Its ActivityLogPath is the folder holding
        /// SPLogReport.json and UploadHistory.accdb, and its Status is copied onto every row read
        /// from the report.
        /// </summary>
        private JobInstanceListItem _previousActivityLogItem = null;
        /// <summary>
        /// Outcome tallies written by TreeViewData_Filter_1 while the view filters. ResetCount
        /// zeroes them before every refresh, and ErrorsCount, CompletedCount and IgnoredCount show
        /// them via ToString, so a value of 12 shows as "12".
        /// </summary>
        private double _errorCount = 0;
        private double _completedCount = 0;
        private double _ignoredCount = 0;
        /// <summary>
        /// Per-type totals, one for each SourceItemType code from "1" to "17" in the filter's
        /// switch. They are counted only for rows inside a drill-down scope, and they feed the
        /// SiteSummary or ListSummary panel.
        /// </summary>
        private double _totalWebs = 0;
        private double _totalLists = 0;
        private double _totalFolders = 0;
        private double _totalFiles = 0;
        private double _totalItems = 0;
        private double _totalFileVersions = 0;
        private double _totalAlerts = 0;
        private double _totalAttachments = 0;
        private double _totalColumns = 0;
        private double _totalContentTypes = 0;
        private double _totalFeatures = 0;
        private double _totalGroups = 0;
        private double _totalPermissonLevel = 0;
        private double _totalUsers = 0;
        private double _totalViews = 0;
        private double _totalWebparts = 0;
        private double _totalWorkflow = 0;
        /// <summary>
        /// Type filter flags, set through ILogActions.ApplyFilter. All start true, so every type is
        /// shown until a filter is applied; if all nine are false, the filter accepts every scoped
        /// row.
        /// </summary>
        private bool _dmsIncludeContent = true;
        private bool _dmsIncludePermissions = true;
        private bool _dmsIncludeFeatures = true;
        private bool _dmsIncludeAlerts = true;
        private bool _dmsIncludeWebparts = true;
        private bool _dmsIncludeWorkflows = true;
        private bool _dmsIncludeColumns = true;
        private bool _dmsIncludeContentTypes = true;
        private bool _dmsIncludeViews = true;
        private string _searchString = string.Empty;
        /// <summary>
        /// Current drill-down scope, which is the Source URL of the last breadcrumb. An empty value
        /// means the unscoped list, where the filter accepts every row and counts only outcomes.
        /// </summary>
        private string _previousUrl = string.Empty;
        /// <summary>
        /// Breadcrumb stack of the entries drilled into. The first entry is marked IsRoot, and the
        /// last one defines the scope held in _previousUrl.
        /// </summary>
        private ObservableCollection<SPLogItem> _siteInfoItems = new ObservableCollection<SPLogItem>();
        private Visibility _siteIconVisibility = Visibility.Collapsed;

        /// <summary>
        /// Set in the finally block of FillActivityDataInTreeView, even after a failed load, so the
        /// database is read only once. FillActivityDataInListView clears it, which lets the next
        /// drill-down read the database again.
        /// </summary>
        private bool _isAlreadyLoaded = false;
        /// <summary>
        /// Set for each element while SPLogReport.json is read, so the last element decides: it is
        /// true when that element had no Remarks attribute. While true, no summary panel is built
        /// and SOURCEITEMTYPE is not read from the database.
        /// </summary>
        private bool _oldFormat = false;

        private Visibility _activityLogGenerationVisibility = Visibility.Collapsed;
        public Visibility ActivityLogGenerationVisibility
        {
            get
            {
                return _activityLogGenerationVisibility;
            }
            set
            {
                _activityLogGenerationVisibility = value;
                OnPropertyChanged(nameof(ActivityLogGenerationVisibility));
            }
        }

        private string _loadingMsg = "";
        public string LoadingMsg
        {
            get
            {
                return _loadingMsg;
            }
            set
            {
                _loadingMsg = value;
                OnPropertyChanged(nameof(LoadingMsg));
            }
        }

        #endregion Private Fields

        #region Constructor

        /// <summary>
        /// Copies the job's summary strings into the bound properties. No log data is read here;
        /// that happens when the list is loaded or on drill-down.
        /// </summary>
        public SPJobInstancePage(JobInstanceListItem details)
        {
            InitializeComponent();

            _previousActivityLogItem = details;
            // Bindings in the page's XAML resolve against the page itself, and each setter below
            // raises PropertyChanged so the copied values reach them.
            this.DataContext = this;

            this.JobName = details.JobName;
            this.StartTime = details.StartTime;
            this.EndTime = details.EndTime;
            this.ElapsedTime = details.Elapsed;
            this.JobStatus = details.Status;
            // These values come from the job summary and stay fixed. The ...Count properties below
            // hold the live tallies taken from the log instead.
            this.TotalItems = details.SourceCount;
            this.CompletedItems = details.Completed;
            this.ErrorItems = details.Errors;
            this.IgnoredItems = details.Ignored;
        }

        #endregion Constructor

        #region Properties

        /// <summary>
        /// Live error tally text. FillActivityDataInTreeView first sets it from the database count,
        /// and afterwards it comes from _errorCount after each filter pass.
        /// </summary>
        private string _errorsCount = string.Empty;
        public string ErrorsCount
        {
            get
            {
                return _errorsCount;
            }
            set
            {
                _errorsCount = value;
                OnPropertyChanged(nameof(ErrorsCount));
            }
        }

        /// <summary>
        /// Set only from the WARNING-level count query in FillActivityDataInTreeView.
        /// </summary>
        private string _warningCount = string.Empty;
        public string WarningCount
        {
            get
            {
                return _warningCount;
            }
            set
            {
                _warningCount = value;
                OnPropertyChanged(nameof(WarningCount));
            }
        }

        private string _ignoredCountText = string.Empty;
        public string IgnoredCount
        {
            get
            {
                return _ignoredCountText;
            }
            set
            {
                _ignoredCountText = value;
                OnPropertyChanged(nameof(IgnoredCount));
            }
        }

        private string _completedCountText = string.Empty;
        public string CompletedCount
        {
            get
            {
                return _completedCountText;
            }
            set
            {
                _completedCountText = value;
                OnPropertyChanged(nameof(CompletedCount));
            }
        }

        private string _jobName = string.Empty;
        public string JobName
        {
            get
            {
                return _jobName;
            }
            set
            {
                _jobName = value;
                OnPropertyChanged(nameof(JobName));
            }
        }

        private string _startTime = string.Empty;
        public string StartTime
        {
            get
            {
                return _startTime;
            }
            set
            {
                _startTime = value;
                OnPropertyChanged(nameof(StartTime));
            }
        }

        private string _endTime = string.Empty;
        public string EndTime
        {
            get
            {
                return _endTime;
            }
            set
            {
                _endTime = value;
                OnPropertyChanged(nameof(EndTime));
            }
        }

        private string _jobStatus = string.Empty;
        public string JobStatus
        {
            get
            {
                return _jobStatus;
            }
            set
            {
                _jobStatus = value;
                OnPropertyChanged(nameof(JobStatus));
            }
        }

        private string _elapsedTime = string.Empty;
        public string ElapsedTime
        {
            get
            {
                return _elapsedTime;
            }
            set
            {
                _elapsedTime = value;
                OnPropertyChanged(nameof(ElapsedTime));
            }
        }

        private string _totalItemsText = string.Empty;
        public string TotalItems
        {
            get
            {
                return this._totalItemsText;
            }
            set
            {
                this._totalItemsText = value;
                OnPropertyChanged(nameof(TotalItems));
            }
        }

        private string _totalSize = string.Empty;
        public string TotalSize
        {
            get
            {
                return this._totalSize;
            }
            set
            {
                this._totalSize = value;
                OnPropertyChanged(nameof(TotalSize));
            }
        }

        private string _completedItems = string.Empty;
        public string CompletedItems
        {
            get
            {
                return this._completedItems;
            }
            set
            {
                this._completedItems = value;
                OnPropertyChanged(nameof(CompletedItems));
            }
        }

        private string _completedSize = string.Empty;
        public string CompletedSize
        {
            get
            {
                return this._completedSize;
            }
            set
            {
                this._completedSize = value;
                OnPropertyChanged(nameof(CompletedSize));
            }
        }

        private string _ignoredItems = string.Empty;
        public string IgnoredItems
        {
            get
            {
                return this._ignoredItems;
            }
            set
            {
                this._ignoredItems = value;
                OnPropertyChanged(nameof(IgnoredItems));
            }
        }

        private string _warningItems = string.Empty;
        public string WarningSize
        {
            get
            {
                return this._warningItems;
            }
            set
            {
                this._warningItems = value;
                OnPropertyChanged(nameof(WarningSize));
            }
        }

        private string _errorItems = string.Empty;
        public string ErrorItems
        {
            get
            {
                return this._errorItems;
            }
            set
            {
                this._errorItems = value;
                OnPropertyChanged(nameof(ErrorItems));
            }
        }

        private string _errorSize = string.Empty;
        public string ErrorSize
        {
            get
            {
                return this._errorSize;
            }
            set
            {
                this._errorSize = value;
                OnPropertyChanged(nameof(ErrorSize));
            }
        }

        private ICommand _goToSharePointItemCommand;

        public ICommand GoToSharePointItemCommand
        {
            get
            {
                // The command is created once on first read and then reused. The handler ignores a
                // null parameter, and it ignores a row whose Source matches the current scope
                // (case-insensitively), so clicking the same entry twice does not push a second
                // breadcrumb.
                return _goToSharePointItemCommand ?? (_goToSharePointItemCommand = new RelayCommand(obj =>
                 {
                     if (obj != null && !string.Equals(_previousUrl, (obj as SPActivityLogItem).Source, StringComparison.InvariantCultureIgnoreCase))
                     {
                         try
                         {
                             _previousUrl = (obj as SPActivityLogItem).Source;
                             // The breadcrumb border, up arrow and loading border are shown before
                             // the background load starts.
                             SpInfoBorder.Visibility = Visibility.Visible;
                             UpArrowVisibility = Visibility.Visible;
                             LoadingIndBorder.Visibility = Visibility.Visible;
                             SPLogItem siteItem = new SPLogItem();
                             // SourceBaseURL takes the row's Source, so the rows whose
                             // SourceBaseURL equals this URL are the children shown in the new
                             // scope.
                             siteItem.SourceBaseURL = (obj as SPActivityLogItem).Source;
                             siteItem.EntityName = (obj as SPActivityLogItem).SourceItemName;
                             siteItem.EntityURL = (obj as SPActivityLogItem).Source;
                             siteItem.ParentItemType = (obj as SPActivityLogItem).SourceItemType;
                             // The first breadcrumb becomes the root with its entity hidden, and
                             // later ones are shown. A null collection is replaced first so that
                             // Add below cannot fail.
                             if (SiteInfoItems == null || SiteInfoItems.Count == 0)
                             {
                                 SiteInfoItems = new ObservableCollection<SPLogItem>();
                                 siteItem.EntityVisibility = Visibility.Collapsed;
                                 siteItem.IsRoot = true;
                             }
                             else
                             {
                                 siteItem.EntityVisibility = Visibility.Visible;
                             }
                             SiteInfoItems.Add(siteItem);
                             // The tallies are zeroed before the reload, because the refresh in
                             // the continuation recounts everything.
                             ResetCount();
                             // The database read runs on a worker thread with all four SQL
                             // categories included. If the database was already read, the call
                             // returns at once and the existing rows are only refiltered. The
                             // continuation goes back through Dispatcher.Invoke because it touches
                             // controls.
                             Task.Factory.StartNew(() =>
                             {
                                 FillActivityDataInTreeView(true, true, true, true);
                             }).ContinueWith(a =>
                             {
                                 Dispatcher.Invoke(() =>
                                 {
                                     // FillActivityDataInTreeView sets this flag in its finally
                                     // block, so once it has finished the view is refreshed. The
                                     // filter then reruns with the new _previousUrl and rebuilds
                                     // the tallies that are published next.
                                     if (_isAlreadyLoaded)
                                     {
                                         CollectionViewSourceRefresh();
                                     }
                                     ErrorsCount = _errorCount.ToString();
                                     CompletedCount = _completedCount.ToString();
                                     IgnoredCount = _ignoredCount.ToString();
                                     // SourceItemType "1" is a web and gets the site summary,
                                     // which includes webs, lists and features. Any other type
                                     // gets the list summary, whose ListType is fixed to "Document
                                     // Library". With the old report format no summary is built.
                                     if ((obj as SPActivityLogItem).SourceItemType == "1" && !_oldFormat)
                                     {
                                         SPEntityInfo summaryData = new SPEntityInfo()
                                         {
                                             Alerts = this._totalAlerts,
                                             Attachments = this._totalAttachments,
                                             Columns = this._totalColumns,
                                             ContentTypes = this._totalContentTypes,
                                             Features = this._totalFeatures,
                                             Files = this._totalFiles,
                                             FileVersions = this._totalFileVersions,
                                             Folders = this._totalFolders,
                                             Groups = this._totalGroups,
                                             Items = this._totalItems,
                                             Lists = this._totalLists,
                                             PermissionLevels = this._totalPermissonLevel,
                                             Users = this._totalUsers,
                                             Views = this._totalViews,
                                             Webparts = this._totalWebparts,
                                             Webs = this._totalWebs,
                                             Worflows = this._totalWorkflow,
                                         };

                                         ContentTypeToggleButton.Visibility = Visibility.Visible;
                                         SummaryDataDockPanelBorder.Visibility = Visibility.Visible;
                                         SummaryDataDockPanelBorder.Child = new SiteSummary(summaryData, this);
                                         FirstListSummary.IsChecked = false;
                                     }
                                     else if (!_oldFormat)
                                     {
                                         SPListEntityInfo listEntityInfo = new SPListEntityInfo()
                                         {
                                             Alerts = this._totalAlerts,
                                             Attachments = this._totalAttachments,
                                             Columns = this._totalColumns,
                                             ContentTypes = this._totalContentTypes,
                                             Files = this._totalFiles,
                                             FileVersions = this._totalFileVersions,
                                             Folders = this._totalFolders,
                                             Groups = this._totalGroups,
                                             Items = this._totalItems,
                                             ListType = "Document Library",
                                             PermissionLevels = this._totalPermissonLevel,
                                             Users = this._totalUsers,
                                             Views = this._totalViews,
                                             Webparts = this._totalWebparts,
                                             Worflows = this._totalWorkflow,
                                         };

                                         ContentTypeToggleButton.Visibility = Visibility.Visible;
                                         SummaryDataDockPanelBorder.Visibility = Visibility.Visible;
                                         SummaryDataDockPanelBorder.Child = new ListSummary(listEntityInfo, this);
                                         FirstListSummary.IsChecked = false;
                                     }
                                 });
                             });
                         }
                         catch (Exception ex)
                         {
                             // Only failures in the synchronous part are caught here. Exceptions
                             // thrown inside the task or its continuation are not observed by this
                             // block.
                             ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SPJobActivityLogPage, Constants.WriteToLogAsync, ex.Message);
                         }
                     }
                 }));
            }
        }

        #endregion Properties

        #region Methods

        #region Private Methods

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // The list view's GridView and style come from resources looked up by the keys in
            // Constants. FindResource throws if a key is not found.
            this.TreeViewData.View = this.FindResource(Constants.TreeViewGrid) as GridView;
            TreeViewData.Style = this.FindResource(Constants.DarkThemeListView_Style) as System.Windows.Style;
            // Setting IsChecked to true and then false leaves the toggle unchecked, but it raises
            // the Checked event and then the Unchecked event, which runs whatever handlers the
            // XAML attaches.
            this.ToggleViews.IsChecked = true; this.ToggleViews.IsChecked = false;
        }

        /// <summary>
        /// Reloads the unscoped list from SPLogReport.json. Button_Click runs it on a worker
        /// thread, while the back, parent and breadcrumb handlers call it directly, and every UI
        /// change goes through Dispatcher.Invoke.
        /// </summary>
        private void FillActivityDataInListView()
        {
            try
            {
                this.Dispatcher.Invoke(() =>
                {
                    ResetCount();
                    SPActivityLogItems = new ObservableCollection<SPActivityLogItem>();
                    MessageIcon.Height = new GridLength(5);
                    // Clearing the flag lets the next drill-down read the database again instead
                    // of returning at once.
                    _isAlreadyLoaded = false;
                }, System.Windows.Threading.DispatcherPriority.Background);

                // The report is parsed with XElement.Load, so its content is read as XML, and each
                // child of the root element becomes one row. If the file does not exist, the list
                // stays empty.
                string detailsXmlPath = this._previousActivityLogItem.ActivityLogPath + "\\SPLogReport.json";
                if (File.Exists(detailsXmlPath))
                {
                    foreach (XElement item in XElement.Load(detailsXmlPath).Elements())
                    {
                        var detail = new SPActivityLogItem();
                        // Source, Target and EntityType are read with .Value, so an element that
                        // lacks one of them throws. The catch below logs it, and the rows after
                        // it, as well as the count update at the end, are skipped.
                        string url = item.Attribute("Source").Value;
                        string targetUrl = item.Attribute("Target").Value;
                        string remarks = string.Empty;
                        string entityType = item.Attribute("EntityType").Value;

                        // An element without a Remarks attribute is in the old format. Its
                        // ActionResult becomes "-1" when the job status is NotStarted (ignoring
                        // case) and "1" otherwise, so the filter classifies these rows only by the
                        // job's overall status.
                        if (item.Attribute("Remarks") == null)
                        {
                            _oldFormat = true;
                            // For supporting logs of the old format
                            detail.ActionResult = string.Equals(this._previousActivityLogItem.Status, "NotStarted", StringComparison.InvariantCultureIgnoreCase) ? "-1" : "1";
                            // Old-format types are reduced to two codes: EntityType "Web" maps to
                            // "1", which the filter totals as a web, and anything else maps to
                            // "2", totalled as a list.
                            detail.SourceItemType = entityType == "Web" ? "1" : "2";
                            // The name is the text after the last slash, so "sites/a/Docs" gives
                            // "Docs". If there is no slash, LastIndexOf returns -1, the start
                            // index becomes 0, and the whole URL is kept.
                            detail.SourceItemName = url.Substring(url.LastIndexOf("/") + 1);
                        }
                        else
                        {
                            _oldFormat = false;
                            remarks = item.Attribute("Remarks").Value;
                            detail.SourceItemName = url.Substring(url.LastIndexOf("/") + 1);
                            detail.SourceItemType = entityType;
                        }

                        detail.Source = url;
                        detail.Target = targetUrl;
                        // Every report row carries the job's overall status, not a status of its
                        // own.
                        detail.Status = this._previousActivityLogItem.Status;
                        detail.Remarks = remarks;

                        // Each row is added on the UI thread at Background priority, with one
                        // Invoke per row.
                        Dispatcher.Invoke(
                            () => SPActivityLogItems.Add(detail),
                            System.Windows.Threading.DispatcherPriority.Background
                       );
                    }
                }

                this.Dispatcher.Invoke(() =>
                {
                    // Hides the loading indicator and publishes the counters. They were zeroed by
                    // ResetCount at the start of this method and have changed since only through
                    // filter passes.
                    MessageIcon.Height = new GridLength(0);
                    this.ErrorsCount = _errorCount.ToString();
                    this.IgnoredCount = _ignoredCount.ToString();
                    this.CompletedCount = _completedCount.ToString();
                }, System.Windows.Threading.DispatcherPriority.Background);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SPActivityLogPage, Constants.FillActivityData, ex.Message);
            }
        }

        /// <summary>
        /// Loads rows from UploadHistory.accdb into SPActivityLogItems, replacing the list, and
        /// does so only once until _isAlreadyLoaded is cleared. The four flags choose which
        /// SourceItemType ranges the SELECT includes.
        /// </summary>
        private void FillActivityDataInTreeView(bool includeContent = true, bool includePermissions = true, bool includeFeatures = true, bool includeAlerts = true)
        {
            if (_isAlreadyLoaded)
            {
                return;
            }

            // A row height of 5 shows the loading indicator, and the finally block sets it back to
            // 0.
            this.Dispatcher.Invoke(() =>
            {
                MessageIcon.Height = new GridLength(5);
            }, System.Windows.Threading.DispatcherPriority.Background);

            OleDbConnection sqlCon = null;
            OleDbCommand sqlCmd = null;
            long count = 0;
            long errorFilesCount = 0;
            long warnFilesCount = 0;
            long ignoreFilesCount = 0;
            long completedFilesCount = 0;
            OleDbCommand myCommand = null;
            OleDbDataReader reader = null;
            string sourceType = "OLEDB";
            string query = "";

            try
            {
                // GenerateConnectionString builds the OLE DB connection string for the Access
                // file, and it takes sourceType by reference, starting from "OLEDB".
                string connectTring = Pelvera.DMS.FileInfoFetcher.GenerateConnectionString(this._previousActivityLogItem.ActivityLogPath + "\\UploadHistory.accdb", ref sourceType);
                StringBuilder conn = new StringBuilder(connectTring);
                sqlCon = new OleDbConnection(conn.ToString());
                sqlCon.Open();

                count = 0;

                sqlCmd = new OleDbCommand();
                sqlCmd.Connection = sqlCon;

                // One command object runs five scalar counts by status. Below zero is failed, with
                // the ERROR and WARNING log levels counted separately; zero is ignored; above zero
                // is completed. For statuses -2, -1, 0 and 3 the counts are 2 failed, 1 ignored
                // and 1 completed.
                sqlCmd.CommandText = "SELECT count(*) from MigrationLog where status<0";
                // This total of failed rows also caps how many rows the read loop below takes.
                count = Convert.ToInt64(sqlCmd.ExecuteScalar());

                sqlCmd.CommandText = "SELECT count(*) from MigrationLog where status<0 and loglevel='ERROR'";
                errorFilesCount = Convert.ToInt64(sqlCmd.ExecuteScalar());

                sqlCmd.CommandText = "SELECT count(*) from MigrationLog where status<0 and loglevel='WARNING'";
                warnFilesCount = Convert.ToInt64(sqlCmd.ExecuteScalar());

                sqlCmd.CommandText = "SELECT count(*) from MigrationLog where status=0";
                ignoreFilesCount = Convert.ToInt64(sqlCmd.ExecuteScalar());

                sqlCmd.CommandText = "SELECT count(*) from MigrationLog where status>0";
                completedFilesCount = Convert.ToInt64(sqlCmd.ExecuteScalar());

                // These setters run on the worker thread and raise PropertyChanged from there.
                ErrorsCount = errorFilesCount.ToString();
                WarningCount = warnFilesCount.ToString();
                IgnoredCount = ignoreFilesCount.ToString();
                CompletedCount = completedFilesCount.ToString();

                string query1 = string.Empty;
                string query2 = string.Empty;
                string query3 = string.Empty;
                string query4 = string.Empty;

                // Handling Content
                if (includeContent)
                {
                    // Each enabled category pairs STATUS<=0 with STATUS>0, so it matches every row
                    // of that type whose STATUS is not NULL. Content is SourceItemType below 9,
                    // permissions is 9, features is 10 and alerts is 11.
                    query1 = "(SourceItemType <9 AND STATUS<=0) OR (SourceItemType<9 AND STATUS > 0)";
                }
                else
                {
                    query1 = "";
                }

                // Handling Permissions
                if (includePermissions)
                {
                    query2 = "(SourceItemType=9 AND STATUS<=0) OR (SourceItemType=9 AND STATUS > 0)";
                }
                else
                {
                    query2 = "";
                }

                // Handling Features
                if (includeFeatures)
                {
                    query3 = "(SourceItemType=10 AND STATUS<=0) OR (SourceItemType=10 AND STATUS > 0)";
                }
                else
                {
                    query3 = "";
                }

                // Handling Alerts
                if (includeAlerts)
                {
                    query4 = "(SourceItemType=11 AND STATUS<=0) OR (SourceItemType=11 AND STATUS > 0)";
                }
                else
                {
                    query4 = "";
                }

                // WHERE 1=0 matches nothing, so each enabled clause is appended with OR, and with
                // all four flags false no rows come back. With only includeContent set, the
                // condition becomes 1=0 OR (SourceItemType <9 AND STATUS<=0) OR (SourceItemType<9
                // AND STATUS > 0). TargetItemType is a constant 0 column.
                query = "SELECT SOURCEURL,UPLOADURL,ACTIVITYDATE,ELAPSED,CODELEVEL,STATUS,SOURCEBASEURL,SOURCEITEMNAME,SOURCEITEMTYPE,ActionResult, " +
                    "Remarks, TargetExists,0 as TargetItemType FROM MigrationLog WHERE 1=0";

                // Clauses are appended in the order permissions, content, features, alerts.
                // Because they are joined with OR, the order does not change which rows match.
                if (!string.IsNullOrEmpty(query2))
                {
                    query = query + " OR " + query2;
                }

                if (!string.IsNullOrEmpty(query1))
                {
                    query = query + " OR " + query1;
                }

                if (!string.IsNullOrEmpty(query3))
                {
                    query = query + " OR " + query3;
                }

                if (!string.IsNullOrEmpty(query4))
                {
                    query = query + " OR " + query4;
                }

                myCommand = new OleDbCommand(query, sqlCon);
                reader = myCommand.ExecuteReader();

                long loopCounter = 0;
                long recordCount = count;

                // The list is replaced before reading, so a query that fails leaves it empty.
                SPActivityLogItems = new ObservableCollection<SPActivityLogItem>();

                // recordCount is the status<0 count from the first query, so at most that many
                // rows are read. With 40 matching rows of which 3 failed, only the first 3
                // returned rows are added, and with no failed rows none are added.
                if (((recordCount > 0) && (reader != null)))
                {
                    while (loopCounter < recordCount && reader.Read() == true)
                    {
                        string source = string.Empty;
                        string target = string.Empty;
                        string activityDate = string.Empty;
                        string status = string.Empty;
                        string remarks = string.Empty;
                        string actionResult = string.Empty;
                        string index = string.Empty;
                        string sourceBaseURL = string.Empty;
                        string sourceItemName = string.Empty;
                        string sourceItemType = string.Empty;

                        // A database NULL comes back as DBNull, which is not null, and its
                        // ToString gives an empty string, so NULL columns become empty strings.
                        if (reader["SOURCEURL"] != null)
                        {
                            source = reader["SOURCEURL"].ToString();
                        }

                        if (reader["UPLOADURL"] != null)
                        {
                            target = reader["UPLOADURL"].ToString();
                        }

                        if (reader["ACTIVITYDATE"] != null)
                        {
                            activityDate = reader["ACTIVITYDATE"].ToString();
                        }

                        if (reader["STATUS"] != null)
                        {
                            status = reader["STATUS"].ToString();
                        }

                        if (reader["Remarks"] != null)
                        {
                            remarks = reader["Remarks"].ToString();
                        }

                        if (reader["ActionResult"] != null)
                        {
                            actionResult = reader["ActionResult"].ToString();
                        }

                        if (reader["CODELEVEL"] != null)
                        {
                            index = reader["CODELEVEL"].ToString();
                        }

                        if (reader["SOURCEBASEURL"] != null)
                        {
                            sourceBaseURL = reader["SOURCEBASEURL"].ToString();
                        }

                        if (reader["SOURCEITEMNAME"] != null)
                        {
                            sourceItemName = reader["SOURCEITEMNAME"].ToString();
                        }

                        // With the old report format SourceItemType stays empty, which the filter
                        // parses as 0 and so treats as content.
                        if (!_oldFormat && reader["SOURCEITEMTYPE"] != null)
                        {
                            sourceItemType = reader["SOURCEITEMTYPE"].ToString();
                        }

                        SPActivityLogItem detail = new SPActivityLogItem()
                        {
                            Source = source,
                            ActivityDate = activityDate,
                            Target = target,
                            Status = status,
                            Remarks = remarks,
                            ActionResult = actionResult,
                            Index = index,
                            SourceBaseURL = sourceBaseURL,
                            SourceItemName = sourceItemName,
                            SourceItemType = sourceItemType,
                        };

                        // Each row is marshalled to the UI thread at Background priority before it
                        // joins the collection.
                        Dispatcher.Invoke(
                            () => SPActivityLogItems.Add(detail),
                            System.Windows.Threading.DispatcherPriority.Background
                        );
                    }
                }
            }
            catch (Exception ex)
            {
                // The log call records the literal "Query=" next to the message; the query text
                // itself is not written.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SPActivityLogPage, Constants.FillActivityDataInTreeView, new object[] { "Query=", ex.Message });
            }
            finally
            {
                // do some cleanup
                if (sqlCmd != null)
                {
                    // Cleanup runs on both success and failure. The reader is closed if it is
                    // still open, and the connection is closed before it is disposed.
                    sqlCmd.Dispose();
                    sqlCmd = null;
                }

                if (myCommand != null)
                {
                    myCommand.Dispose();
                    myCommand = null;
                }

                if (reader != null)
                {
                    if (!reader.IsClosed)
                    {
                        reader.Close();
                    }

                    reader = null;
                }

                if (sqlCon != null)
                {
                    if (sqlCon.State != System.Data.ConnectionState.Closed)
                    {
                        sqlCon.Close();
                    }

                    sqlCon.Dispose();
                    sqlCon = null;
                }

                this.Dispatcher.Invoke(() =>
                {
                    MessageIcon.Height = new GridLength(0);
                }, System.Windows.Threading.DispatcherPriority.Background);
                _isAlreadyLoaded = true;
            }
        }

        private ObservableCollection<SPActivityLogItem> _sPActivityLogItems;

        /// <summary>
        /// Replacing the collection raises PropertyChanged so that bindings pick up the new
        /// instance. The loaders add rows through Dispatcher.Invoke.
        /// </summary>
        public ObservableCollection<SPActivityLogItem> SPActivityLogItems
        {
            get
            {
                return _sPActivityLogItems;
            }

            set
            {
                _sPActivityLogItems = value;
                OnPropertyChanged(nameof(SPActivityLogItems));
            }
        }
        /// <summary>
        /// Breadcrumb collection bound by the page. The drill-down command pushes onto it, the
        /// parent button pops it, the back button clears it, and a breadcrumb click truncates it.
        /// </summary>
        public ObservableCollection<SPLogItem> SiteInfoItems
        {
            get
            {
                return _siteInfoItems;
            }

            set
            {
                _siteInfoItems = value;
                OnPropertyChanged(nameof(SiteInfoItems));
            }
        }

        /// <summary>
        /// Hidden when only the root breadcrumb remains.
        /// </summary>
        public Visibility UpArrowVisibility
        {
            get
            {
                return _siteIconVisibility;
            }

            set
            {
                _siteIconVisibility = value;
                OnPropertyChanged(nameof(UpArrowVisibility));
            }
        }

        #endregion Private Methods

        #region Public Methods

        /// <summary>
        /// Zeroes all tallies, then refreshes the view of the ActivityLogItemsViewSource resource,
        /// which reruns TreeViewData_Filter_1 over every row. Without the reset, each refresh would
        /// add onto the previous counts. If the resource or its view is missing, the refresh is
        /// skipped.
        /// </summary>
        public void CollectionViewSourceRefresh()
        {
            try
            {
                this.ResetCount();
                CollectionViewSource resource = this.FindResource(Constants.ActivityLogItemsViewSource) as CollectionViewSource;

                if (resource != null)
                {
                    System.ComponentModel.ICollectionView view = resource.View;
                    if (view != null)
                    {
                        view.Refresh();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SPActivityLogPage, Constants.CollectionViewSourceRefresh, ex.Message);
            }
        }

        #endregion Public Methods

        #region EventHandler

        private void FilterToggle_Click(object sender, RoutedEventArgs e)
        {
            // Only reruns the filter. Unlike ApplyFilter, it does not copy the new tallies into
            // ErrorsCount, CompletedCount or IgnoredCount.
            CollectionViewSourceRefresh();
        }

        private void ExpandTreeViewItems(object sender, RoutedEventArgs e)
        {
        }

        private void SearchString_TextChanged(object sender, TextChangedEventArgs e)
        {
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // The report is read on a worker thread, and FillActivityDataInListView marshals its
            // own UI work.
            Task.Factory.StartNew(() =>
            {
                FillActivityDataInListView();
            });
        }

        private void Folder_isChanged(object sender, TextChangedEventArgs e)
        { }

        private void SearchTextBox_KeyDown(object sender, KeyEventArgs e)
        { }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void OnPropertyChanged(string name)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(name));
            }
        }

        private void ToggleViews_Click(object sender, RoutedEventArgs e)
        {
        }

        private void SummaryToggleButton_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// The handler needs at least one breadcrumb: with none, RemoveAt(-1) throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        private void GoToParentButton_Click(object sender, RoutedEventArgs e)
        {
            SiteInfoItems.RemoveAt(SiteInfoItems.Count - 1);

            if (SiteInfoItems.Count > 0)
            {
                // The new last breadcrumb becomes the scope, and the refresh recomputes the
                // tallies for it before they are published and turned into a summary.
                _previousUrl = SiteInfoItems[SiteInfoItems.Count - 1].SourceBaseURL;
                CollectionViewSourceRefresh();
                ErrorsCount = _errorCount.ToString();
                CompletedCount = _completedCount.ToString();
                IgnoredCount = _ignoredCount.ToString();
                // The same choice as in the command: type "1" gets SiteSummary, other types get
                // ListSummary, and no panel is built in the old format.
                if (SiteInfoItems[SiteInfoItems.Count - 1].ParentItemType == "1" && !_oldFormat)
                {
                    SPEntityInfo summaryData = new SPEntityInfo()
                    {
                        Alerts = this._totalAlerts,
                        Attachments = this._totalAttachments,
                        Columns = this._totalColumns,
                        ContentTypes = this._totalContentTypes,
                        Features = this._totalFeatures,
                        Files = this._totalFiles,
                        FileVersions = this._totalFileVersions,
                        Folders = this._totalFolders,
                        Groups = this._totalGroups,
                        Items = this._totalItems,
                        Lists = this._totalLists,
                        PermissionLevels = this._totalPermissonLevel,
                        Users = this._totalUsers,
                        Views = this._totalViews,
                        Webparts = this._totalWebparts,
                        Webs = this._totalWebs,
                        Worflows = this._totalWorkflow,
                    };

                    ContentTypeToggleButton.Visibility = Visibility.Visible;
                    SummaryDataDockPanelBorder.Visibility = Visibility.Visible;
                    SummaryDataDockPanelBorder.Child = new SiteSummary(summaryData, this);
                    FirstListSummary.IsChecked = false;
                }
                else if (!_oldFormat)
                {
                    SPListEntityInfo listEntityInfo = new SPListEntityInfo()
                    {
                        Alerts = this._totalAlerts,
                        Attachments = this._totalAttachments,
                        Columns = this._totalColumns,
                        ContentTypes = this._totalContentTypes,
                        Files = this._totalFiles,
                        FileVersions = this._totalFileVersions,
                        Folders = this._totalFolders,
                        Groups = this._totalGroups,
                        Items = this._totalItems,
                        ListType = "Document Library",
                        PermissionLevels = this._totalPermissonLevel,
                        Users = this._totalUsers,
                        Views = this._totalViews,
                        Webparts = this._totalWebparts,
                        Worflows = this._totalWorkflow,
                    };

                    ContentTypeToggleButton.Visibility = Visibility.Visible;
                    SummaryDataDockPanelBorder.Visibility = Visibility.Visible;
                    SummaryDataDockPanelBorder.Child = new ListSummary(listEntityInfo, this);
                    FirstListSummary.IsChecked = false;
                }
            }
            else
            {
                // Popping the root returns to the unscoped list. The report is reloaded
                // synchronously on the UI thread, the activity info panel comes back, and the
                // summary is hidden.
                _previousUrl = "";
                FillActivityDataInListView();
                ContentTypePanel.Child = this.ActivityInfo;
                ContentTypeToggleButton.Visibility = Visibility.Collapsed;
                SummaryDataDockPanelBorder.Visibility = Visibility.Collapsed;
                FirstListSummary.IsChecked = true;
            }

            // For example, popping from [root, list] leaves one entry, so the up arrow hides.
            // Popping that root leaves none, so the button and the breadcrumb border hide as well.
            if (SiteInfoItems.Count == 0)
            {
                GoToParentButton.Visibility = Visibility.Collapsed;
                SpInfoBorder.Visibility = Visibility.Collapsed;
            }
            else if (SiteInfoItems.Count == 1)
            {
                UpArrowVisibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Returns straight to the unscoped list from any depth. After Clear the count is zero, so
        /// the parent button and breadcrumb border are hidden every time.
        /// </summary>
        private void BackButton_Click(object sender, RoutedEventArgs e)
        {
            _previousUrl = "";
            FillActivityDataInListView();
            ContentTypePanel.Child = this.ActivityInfo;
            ContentTypeToggleButton.Visibility = Visibility.Collapsed;
            SummaryDataDockPanelBorder.Visibility = Visibility.Collapsed;
            SiteInfoItems.Clear();
            if (SiteInfoItems.Count == 0)
            {
                GoToParentButton.Visibility = Visibility.Collapsed;
                SpInfoBorder.Visibility = Visibility.Collapsed;
            }
        }
        #endregion EventHandler

        /// <summary>
        /// Jumps to a breadcrumb. The clicked element is walked up to its ListBoxItem, that item's
        /// SPLogItem becomes the scope, and the breadcrumbs after it are removed.
        /// </summary>
        private void BreadCrumbListItem_Click(object sender, MouseButtonEventArgs e)
        {
            var listBoxItem = ((ListBoxItem)VisualTree.GetParent(e.OriginalSource, typeof(ListBoxItem)));
            var siteInfo = listBoxItem.Content as SPLogItem;
            int indexOfSelectedItem = SiteInfoItems.IndexOf(siteInfo);
            int count = SiteInfoItems.Count;
            // A breadcrumb without a SourceBaseURL goes back to the unscoped list. Otherwise its
            // URL becomes the scope and the filter reruns.
            if (siteInfo.SourceBaseURL == null)
            {
                _previousUrl = "";
                FillActivityDataInListView();
            }
            else
            {
                _previousUrl = siteInfo.SourceBaseURL;
                CollectionViewSourceRefresh();
            }

            // The panel choice uses the totals just rebuilt by the refresh. This handler does not
            // update ErrorsCount, CompletedCount or IgnoredCount.
            if (siteInfo.SourceBaseURL == null)
            {
                ContentTypePanel.Child = this.ActivityInfo;
            }
            else if (siteInfo.ParentItemType == "1" && !_oldFormat)
            {
                SPEntityInfo summaryData = new SPEntityInfo()
                {
                    Alerts = this._totalAlerts,
                    Attachments = this._totalAttachments,
                    Columns = this._totalColumns,
                    ContentTypes = this._totalContentTypes,
                    Features = this._totalFeatures,
                    Files = this._totalFiles,
                    FileVersions = this._totalFileVersions,
                    Folders = this._totalFolders,
                    Groups = this._totalGroups,
                    Items = this._totalItems,
                    Lists = this._totalLists,
                    PermissionLevels = this._totalPermissonLevel,
                    Users = this._totalUsers,
                    Views = this._totalViews,
                    Webparts = this._totalWebparts,
                    Webs = this._totalWebs,
                    Worflows = this._totalWorkflow,
                };

                ContentTypeToggleButton.Visibility = Visibility.Visible;
                SummaryDataDockPanelBorder.Visibility = Visibility.Visible;
                SummaryDataDockPanelBorder.Child = new SiteSummary(summaryData, this);
                FirstListSummary.IsChecked = false;
            }
            else if (!_oldFormat)
            {
                SPListEntityInfo listEntityInfo = new SPListEntityInfo()
                {
                    Alerts = this._totalAlerts,
                    Attachments = this._totalAttachments,
                    Columns = this._totalColumns,
                    ContentTypes = this._totalContentTypes,
                    Files = this._totalFiles,
                    FileVersions = this._totalFileVersions,
                    Folders = this._totalFolders,
                    Groups = this._totalGroups,
                    Items = this._totalItems,
                    ListType = "Document Library",
                    PermissionLevels = this._totalPermissonLevel,
                    Users = this._totalUsers,
                    Views = this._totalViews,
                    Webparts = this._totalWebparts,
                    Worflows = this._totalWorkflow,
                };

                ContentTypeToggleButton.Visibility = Visibility.Visible;
                SummaryDataDockPanelBorder.Visibility = Visibility.Visible;
                SummaryDataDockPanelBorder.Child = new ListSummary(listEntityInfo, this);
                FirstListSummary.IsChecked = false;
            }

            // Removes every entry after the selected one: with [A, B, C, D] and B at index 1,
            // index 2 is removed twice, leaving [A, B]. If the item is not found, IndexOf gives -1
            // and the loop removes index 0 until the list is empty.
            while (indexOfSelectedItem < count - 1)
            {
                SiteInfoItems.RemoveAt(indexOfSelectedItem + 1);
                count--;
            }
            // The list can be empty here only when the clicked item was not found in it.
            if (SiteInfoItems.Count == 0)
            {
                GoToParentButton.Visibility = Visibility.Collapsed;
                SpInfoBorder.Visibility = Visibility.Collapsed;
            }
        }

        private void SearchStringCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        { }

        private void ToggleButton_Checked_1(object sender, RoutedEventArgs e)
        { }

        private void SearchByUrl_PreviewTextInput(object sender, TextCompositionEventArgs e)
        { }

        private void ToggleButton_MouseEnter(object sender, MouseEventArgs e)
        { }

        private void ToggleButton_MouseLeave(object sender, MouseEventArgs e)
        { }

        private void TreeViewData_SizeChanged(object sender, SizeChangedEventArgs e)
        {
        }

        private void TreeViewData_MouseDown(object sender, MouseButtonEventArgs e)
        {
        }

        private void TreeViewData_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
        }

        private void ToggleViews_Checked(object sender, RoutedEventArgs e)
        { }

        /// <summary>
        /// Stores the nine type flags, resets the tallies and reruns the filter, then publishes the
        /// recomputed outcome tallies, so the counts match the new flags.
        /// </summary>
        void ILogActions.ApplyFilter(bool includeContent, bool includePermissions, bool includeFeatures, bool includeAlerts, bool includeWebparts, bool includeWorkflows, bool includeColumns, bool includeContentTypes, bool includeViews)
        {
            this._dmsIncludeContent = includeContent;
            this._dmsIncludePermissions = includePermissions;
            this._dmsIncludeFeatures = includeFeatures;
            this._dmsIncludeAlerts = includeAlerts;
            this._dmsIncludeWebparts = includeWebparts;
            this._dmsIncludeWorkflows = includeWorkflows;
            this._dmsIncludeColumns = includeColumns;
            this._dmsIncludeContentTypes = includeContentTypes;
            this._dmsIncludeViews = includeViews;
            this.ResetCount();
            CollectionViewSourceRefresh();
            this.ErrorsCount = this._errorCount.ToString();
            this.CompletedCount = this._completedCount.ToString();
            this.IgnoredCount = this._ignoredCount.ToString();
        }
        /// <summary>
        /// Zeroes the three outcome tallies and all seventeen type totals. It must run before each
        /// view refresh because the filter only ever adds to them.
        /// </summary>
        private void ResetCount()
        {
            this._errorCount = 0;
            this._ignoredCount = 0;
            this._completedCount = 0;
            this._totalWebs = 0;
            this._totalLists = 0;
            this._totalFolders = 0;
            this._totalFiles = 0;
            this._totalFileVersions = 0;
            this._totalItems = 0;
            this._totalAttachments = 0;
            this._totalUsers = 0;
            this._totalGroups = 0;
            this._totalContentTypes = 0;
            this._totalColumns = 0;
            this._totalViews = 0;
            this._totalWorkflow = 0;
            this._totalWebparts = 0;
            this._totalAlerts = 0;
            this._totalFeatures = 0;
            this._totalPermissonLevel = 0;
        }
        /// <summary>
        /// A filter that also counts. It decides each row's visibility and, as a side effect, adds
        /// to the outcome tallies and, inside a scope, to the per-type totals. It runs once per row
        /// on each refresh.
        /// </summary>
        private void TreeViewData_Filter_1(object sender, FilterEventArgs e)
        {
            try
            {
                SPActivityLogItem currentItem = e.Item as SPActivityLogItem;
                // The search text is always empty here, and IndexOf with an empty string returns
                // 0, so every Source containment test below passes.
                string searchString = "";
                int intStatus = 0;
                int entityType = 0;
                // An ActionResult or SourceItemType that does not parse leaves 0. An empty
                // ActionResult therefore counts as a non-error, and an empty type falls under
                // content.
                int.TryParse(currentItem.ActionResult, out intStatus);
                int.TryParse(currentItem.SourceItemType, out entityType);
                e.Accepted = false;
                // A non-empty _previousUrl means a drill-down scope is active.
                if (!string.IsNullOrEmpty(_previousUrl))
                {
                    // First test: the row must belong to the current scope, meaning its trimmed
                    // SourceBaseURL equals the trimmed _previousUrl, ignoring case. A null
                    // SourceBaseURL throws, and the catch hides the row.
                    e.Accepted = currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && string.Equals(currentItem.SourceBaseURL.Trim(), _previousUrl.Trim(), StringComparison.InvariantCultureIgnoreCase);
                    if (!e.Accepted)
                    {
                        return;
                    }

                    e.Accepted = false;

                    { //// Filtering as per selected checkBox for displaying log
                        // The type flags are combined with OR. Content is any type below 8;
                        // permissions are 8, 9 and 17; content types 10; columns 11; views 12;
                        // workflows 13; webparts 14; alerts 15; features 16. A row of type 5
                        // passes while content is on and is hidden when only permissions is on.
                        if (_dmsIncludeContent)
                        {
                            e.Accepted = currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && entityType < 8;
                        }

                        if (_dmsIncludePermissions)
                        {
                            e.Accepted = e.Accepted || currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && (entityType == 8 || entityType == 9 || entityType == 17);
                        }

                        if (_dmsIncludeContentTypes)
                        {
                            e.Accepted = e.Accepted || currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && entityType == 10;
                        }

                        if (_dmsIncludeColumns)
                        {
                            e.Accepted = e.Accepted || currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && entityType == 11;
                        }

                        if (_dmsIncludeViews)
                        {
                            e.Accepted = e.Accepted || currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && entityType == 12;
                        }

                        if (_dmsIncludeWorkflows)
                        {
                            e.Accepted = e.Accepted || currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && entityType == 13;
                        }

                        if (_dmsIncludeWebparts)
                        {
                            e.Accepted = e.Accepted || currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && entityType == 14;
                        }

                        if (_dmsIncludeAlerts)
                        {
                            e.Accepted = e.Accepted || currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && entityType == 15;
                        }

                        if (_dmsIncludeFeatures)
                        {
                            e.Accepted = e.Accepted || currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && entityType == 16;
                        }

                        // With every flag off, no type test has run, so the row is accepted rather
                        // than hidden.
                        if (!_dmsIncludeContent && !_dmsIncludePermissions && !_dmsIncludeFeatures && !_dmsIncludeWebparts && !_dmsIncludeWorkflows && !_dmsIncludeColumns && !_dmsIncludeContentTypes && !_dmsIncludeViews && !_dmsIncludeAlerts)
                        {
                            e.Accepted = true;
                        }
                    }
                    if (!e.Accepted)
                    {
                        return;
                    }

                    // Outcome classification: a negative ActionResult is an error. A non-negative
                    // result whose Status begins with "Uploaded" or "AlreadyExits" counts as
                    // completed, as the complete filter shows it; any other counts as ignored.
                    // The prefix test ignores case.
                    if (intStatus < 0)
                    {
                        _errorCount++;
                    }
                    else if (intStatus >= 0 && !currentItem.Status.StartsWith(SPActivityLogStatus.Uploaded.ToString(), StringComparison.InvariantCultureIgnoreCase)
                        && !currentItem.Status.StartsWith(SPActivityLogStatus.AlreadyExits.ToString(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        _ignoredCount++;
                    }
                    else if (intStatus >= 0)
                    {
                        if (currentItem.Status.StartsWith(SPActivityLogStatus.Uploaded.ToString(), StringComparison.InvariantCultureIgnoreCase)
                            || currentItem.Status.StartsWith(SPActivityLogStatus.AlreadyExits.ToString(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            _completedCount++;
                        }
                    }

                    // Totals are counted by the raw SourceItemType text. A value outside "1" to
                    // "17" is counted in no total, but it is still counted in the outcome tallies
                    // above.
                    switch (currentItem.SourceItemType)
                    {
                        case "1":
                            {
                                _totalWebs++;
                                break;
                            }

                        case "2":
                            {
                                _totalLists++;
                                break;
                            }

                        case "3":
                            {
                                _totalFolders++;
                                break;
                            }

                        case "4":
                            {
                                _totalFiles++;
                                break;
                            }

                        case "5":
                            {
                                _totalFileVersions++;
                                break;
                            }

                        case "6":
                            {
                                _totalItems++;
                                break;
                            }

                        case "7":
                            {
                                _totalAttachments++;
                                break;
                            }

                        case "8":
                            {
                                _totalUsers++;
                                break;
                            }

                        case "9":
                            {
                                _totalGroups++;
                                break;
                            }

                        case "10":
                            {
                                _totalContentTypes++;
                                break;
                            }

                        case "11":
                            {
                                _totalColumns++;
                                break;
                            }

                        case "12":
                            {
                                _totalViews++;
                                break;
                            }

                        case "13":
                            {
                                _totalWorkflow++;
                                break;
                            }

                        case "14":
                            {
                                _totalWebparts++;
                                break;
                            }

                        case "15":
                            {
                                _totalAlerts++;
                                break;
                            }

                        case "16":
                            {
                                _totalFeatures++;
                                break;
                            }

                        case "17":
                            {
                                _totalPermissonLevel++;
                                break;
                            }
                    }
                }
                else
                {
                    // Unscoped list: every row is shown and only the outcome tallies are counted,
                    // so the type totals stay zero until a scope is entered.
                    e.Accepted = true;
                    if (intStatus < 0)
                    {
                        _errorCount++;
                    }
                    else if (intStatus >= 0 && !currentItem.Status.StartsWith(SPActivityLogStatus.Uploaded.ToString(), StringComparison.InvariantCultureIgnoreCase)
                        && !currentItem.Status.StartsWith(SPActivityLogStatus.AlreadyExits.ToString(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        _ignoredCount++;
                    }
                    else if (intStatus >= 0)
                    {
                        if (currentItem.Status.StartsWith(SPActivityLogStatus.Uploaded.ToString(), StringComparison.InvariantCultureIgnoreCase)
                            || currentItem.Status.StartsWith(SPActivityLogStatus.AlreadyExits.ToString(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            _completedCount++;
                        }
                    }

                    return;
                }

                // Only scoped, accepted rows reach this point. The checkbox filters below decide
                // visibility after the row has already been counted, so the tallies include rows
                // that these filters hide.
                if (!e.Accepted)
                {
                    return;
                }

                e.Accepted = false;

                // ErrorsFilter shows rows with an ActionResult from 0 to 19, empty Remarks, a
                // CODELEVEL other than "-1" and a Status not starting with Uploaded.
                // ErrorOnlyFilter adds rows with a negative ActionResult. CompleteFilter adds rows
                // whose Status starts with Uploaded or AlreadyExits. With none checked, the row is
                // hidden.
                if (this.ErrorsFilter.IsChecked.Value)
                {
                    e.Accepted = currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && currentItem.Index.Trim() != "-1" && intStatus >= 0 &&
                        string.IsNullOrEmpty(currentItem.Remarks) && !currentItem.Status.StartsWith(SPActivityLogStatus.Uploaded.ToString(), StringComparison.InvariantCultureIgnoreCase) && intStatus < 20;
                }

                if (this.ErrorOnlyFilter.IsChecked.Value)
                {
                    e.Accepted = e.Accepted || (currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && currentItem.Index.Trim() != "-1" && intStatus < 0);
                }

                if (this.CompleteFilter.IsChecked.Value)
                {
                    e.Accepted = e.Accepted || (currentItem.Source.IndexOf(searchString, System.StringComparison.OrdinalIgnoreCase) >= 0 && currentItem.Index.Trim() != "-1" && (currentItem.Status.StartsWith(SPActivityLogStatus.Uploaded.ToString(), StringComparison.InvariantCultureIgnoreCase) || currentItem.Status.StartsWith(SPActivityLogStatus.AlreadyExits.ToString(), StringComparison.InvariantCultureIgnoreCase)));
                }
            }
            catch (Exception ex)
            {
                // Any failure, such as a null Status or Index, hides the row and is logged;
                // tallies already added for the row stay.
                e.Accepted = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SPActivityLogPage, Constants.TreeViewData_Filter_1, ex.Message);
            }
        }

        /// <summary>
        /// Passes the job's log folder to Process.Start, but only when the job is known and the
        /// folder exists.
        /// </summary>
        private void ActivityInfoLink_Click(object sender, RoutedEventArgs e)
        {
            if (this._previousActivityLogItem != null && Directory.Exists(this._previousActivityLogItem.ActivityLogPath))
            {
                Process.Start(this._previousActivityLogItem.ActivityLogPath);
            }
        }
    }

    #endregion Methods
}
