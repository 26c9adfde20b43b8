/*
 * Carries the figures the planner reports about a SharePoint source: counters for files, items,
 * folders and size, per-area validation flags and failure counts, task history fields,
 * pre-validation and task history rows, and scan and prepare stage states. Each value sits in an
 * internal field behind a plain public property with no checks or side effects, so any value can
 * be set at any time. The hub's ReportStatistics method passes an instance to
 * Monitor.ProcessIndicator. Nothing here ties one value to another, so whoever fills the report
 * keeps flags, counts and totals consistent.
 */
using System;
using System.Collections.Generic;
using JobStageState = Pelvera.DocKIT.Core.Azure.JobStageState;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public sealed class SharePointStatisticsReport
    {
        /// <summary>
        /// Static, so one value is shared by every instance and all callers in the process; it
        /// stays null until something assigns it.
        /// </summary>
        public static SharePointSourceStatisticsReport ProcessIndicator { get; set; }
        /// <summary>
        /// The backing fields are internal rather than private, so code in this assembly can change
        /// them without going through the property, including passing them by ref, for example to
        /// Interlocked methods, which a property does not allow.
        /// </summary>
        internal long _totalFiles;
        public long TotalFiles
        {
            get { return _totalFiles; }
            set { _totalFiles = value; }
        }

        internal long _totalVersions;
        public long TotalVersions
        {
            get { return _totalVersions; }
            set { _totalVersions = value; }
        }

        internal long _totalAttachments;
        public long TotalAttachments
        {
            get { return _totalAttachments; }
            set { _totalAttachments = value; }
        }

        internal long _totalListItems;
        public long TotalListItems
        {
            get { return _totalListItems; }
            set { _totalListItems = value; }
        }
        internal long _totalFolders;
        public long TotalFolders
        {
            get { return _totalFolders; }
            set { _totalFolders = value; }
        }
        internal long _totalSize;
        /// <summary>
        /// TotalSize is a raw long with no unit conversion here, and like the other long counters
        /// it starts at 0; unchecked arithmetic past long.MaxValue wraps to a negative number
        /// instead of throwing.
        /// </summary>
        public long TotalSize
        {
            get { return _totalSize; }
            set { _totalSize = value; }
        }
        internal long _totalErrors;
        public long TotalErrors
        {
            get { return _totalErrors; }
            set { _totalErrors = value; }
        }
        internal long _totalIgnored;
        public long TotalIgnored
        {
            get { return _totalIgnored; }
            set { _totalIgnored = value; }
        }
        internal long _totalItems;
        public long TotalItems
        {
            get { return _totalItems; }
            set { _totalItems = value; }
        }
        internal long _totalvalidatedFeatures;
        public long TotalValidatedFeatures
        {
            get { return _totalvalidatedFeatures; }
            set { _totalvalidatedFeatures = value; }
        }
        /// <summary>
        /// The completion flags start false, the same as the bool default, and change only when a
        /// caller sets them.
        /// </summary>
        internal bool _isFeatureValidationCompleted = false;
        public bool IsFeatureValidationCompleted
        {
            get { return _isFeatureValidationCompleted; }
            set { _isFeatureValidationCompleted = value; }
        }
        internal bool _isColumnValidationCompleted = false;
        public bool IsColumnValidationCompleted
        {
            get { return _isColumnValidationCompleted; }
            set { _isColumnValidationCompleted = value; }
        }
        internal bool _isTemplateValidationCompleted = false;
        public bool IsTemplateValidationCompleted
        {
            get { return _isTemplateValidationCompleted; }
            set { _isTemplateValidationCompleted = value; }
        }
        internal bool _isPermissionValidationCompleted = false;
        public bool IsPermissionValidationCompleted
        {
            get { return _isPermissionValidationCompleted; }
            set { _isPermissionValidationCompleted = value; }
        }
        internal bool _isContentTypeValidationCompleted = false;
        public bool IsContentTypeValidationCompleted
        {
            get { return _isContentTypeValidationCompleted; }
            set { _isContentTypeValidationCompleted = value; }
        }
        /// <summary>
        /// Each has-failed flag is independent of its count below: setting
        /// FeatureValidationFailedItems to 3 leaves IsFeatureValidationHasFailedItems false unless
        /// the flag is also set.
        /// </summary>
        internal bool _isFeatureValidationHasFaileditems = false;
        public bool IsFeatureValidationHasFailedItems
        {
            get { return _isFeatureValidationHasFaileditems; }
            set { _isFeatureValidationHasFaileditems = value; }
        }
        internal bool _isColumnValidationHasFaileditems = false;
        public bool IsColumnValidationhasFailedItems
        {
            get { return _isColumnValidationHasFaileditems; }
            set { _isColumnValidationHasFaileditems = value; }
        }
        internal bool _isContentTypeValidationHasFaileditems = false;
        public bool IsContentTypeValidationhasFailedItems
        {
            get { return _isContentTypeValidationHasFaileditems; }
            set { _isContentTypeValidationHasFaileditems = value; }
        }
        internal bool _isUserValidationHasFaileditems = false;
        public bool IsUserValidationHasFailedItems
        {
            get { return _isUserValidationHasFaileditems; }
            set { _isUserValidationHasFaileditems = value; }
        }
        internal bool _isTemplateValidationHasFaileditems = false;
        public bool IsTemplateValidationHasFailedItems
        {
            get { return _isTemplateValidationHasFaileditems; }
            set { _isTemplateValidationHasFaileditems = value; }
        }
        /// <summary>
        /// The failed-item counts mix types: column failures are long and the rest are int, whose
        /// ceiling is 2,147,483,647.
        /// </summary>
        internal int _featureValidationFaileditems = 0;
        public int FeatureValidationFailedItems
        {
            get { return _featureValidationFaileditems; }
            set { _featureValidationFaileditems = value; }
        }
        internal long _columnValidationFaileditems = 0;
        public long ColumnValidationFailedItems
        {
            get { return _columnValidationFaileditems; }
            set { _columnValidationFaileditems = value; }
        }
        internal int _contentTypeValidationFaileditems = 0;
        public int ContentTypeValidationFailedItems
        {
            get { return _contentTypeValidationFaileditems; }
            set { _contentTypeValidationFaileditems = value; }
        }
        internal int _userValidationFaileditems = 0;
        public int UserValidationFailedItems
        {
            get { return _userValidationFaileditems; }
            set { _userValidationFaileditems = value; }
        }
        internal int _viewValidationFaileditems = 0;
        public int ViewValidationFailedItems
        {
            get { return _viewValidationFaileditems; }
            set { _viewValidationFaileditems = value; }
        }
        /// <summary>
        /// This property, IsWorkflowValidationHasFailedItems and WorkflowsCount are auto-properties
        /// with no internal field, so code in this assembly can reach them only through the
        /// property.
        /// </summary>
        public bool IsViewValidationhasFailedItems { get; set; }
        internal int _workflowValidationFaileditems = 0;
        public int WorkflowValidationFailedItems
        {
            get { return _workflowValidationFaileditems; }
            set { _workflowValidationFaileditems = value; }
        }
        public bool IsWorkflowValidationHasFailedItems { get; set; }
        public int WorkflowsCount { get; set; }
        internal int _templateValidationFaileditems = 0;
        public int TemplateValidationFailedItems
        {
            get { return _templateValidationFaileditems; }
            set { _templateValidationFaileditems = value; }
        }
        // task history
        internal bool _taskHistoryShown = false;
        public bool _TaskHistoryShown
        {
            get { return _taskHistoryShown; }
            set { _taskHistoryShown = value; }
        }
        /// <summary>
        /// TaskName starts as an empty string while the other string fields start null, so only
        /// TaskName reads as text rather than null before it is set.
        /// </summary>
        internal string _taskName = string.Empty;
        public string TaskName
        {
            get { return _taskName; }
            set { _taskName = value; }
        }
        /// <summary>
        /// Unset times hold DateTime.MinValue, so EndTime minus StartTime gives a meaningful
        /// duration only after both are set.
        /// </summary>
        internal DateTime _startTime;
        public DateTime StartTime
        {
            get { return _startTime; }
            set { _startTime = value; }
        }
        internal DateTime _endTime;
        public DateTime EndTime
        {
            get { return _endTime; }
            set { _endTime = value; }
        }
        internal string _sourceSharePoint;
        public string SourceSharePoint
        {
            get { return _sourceSharePoint; }
            set { _sourceSharePoint = value; }
        }
        internal string _targetSharePoint;
        public string TargetSharePoint
        {
            get { return _targetSharePoint; }
            set { _targetSharePoint = value; }
        }
        /// <summary>
        /// These history totals are strings, unlike the long counters above, so their formatting is
        /// fixed by whoever sets them, and changing the counters does not update them.
        /// </summary>
        internal string _totalSites;
        public string TotalSites
        {
            get { return _totalSites; }
            set { _totalSites = value; }
        }
        internal string _totalLists;
        public string TotalLists
        {
            get { return _totalLists; }
            set { _totalLists = value; }
        }
        internal string _totalItemsforHistory;
        public string TotalItemsforHistory
        {
            get { return _totalItemsforHistory; }
            set { _totalItemsforHistory = value; }
        }
        //Pre Validation Result Collection
        internal List<ValidationReport> _preValidationResults;
        /// <summary>
        /// Both result lists start null, not empty, so readers must allow for null, and a list must
        /// be assigned before rows can be added.
        /// </summary>
        public List<ValidationReport> PreValidationResults
        {
            get { return _preValidationResults; }
            set { _preValidationResults = value; }
        }
        //Task History Results
        internal List<TaskHistoryReport> _taskHistoryResults;
        public List<TaskHistoryReport> TaskHistoryResults
        {
            get { return _taskHistoryResults; }
            set { _taskHistoryResults = value; }
        }
        // Job Stage States
        internal JobStageState _scanStageState;
        /// <summary>
        /// Scan and prepare are the only stages tracked here; each holds JobStageState's default
        /// until it is assigned.
        /// </summary>
        public JobStageState ScanStageState
        {
            get { return _scanStageState; }
            set { _scanStageState = value; }
        }
        internal JobStageState _prepareStageState;
        public JobStageState PrepareStageState
        {
            get { return _prepareStageState; }
            set { _prepareStageState = value; }
        }
    }
}
