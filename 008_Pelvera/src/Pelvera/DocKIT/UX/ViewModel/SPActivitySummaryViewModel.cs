/*
 * Holds the display state of a migration activity summary for binding: scan, prepare and processed
 * counts, totals, progress values, job name and times, status text, the lists being worked on, and
 * which stage panels show. Counts are kept as strings, so they start from resource texts and
 * callers must format numbers themselves. Every setter stores the value and raises a change
 * notification under the property's own name, with no equality check, so each assignment notifies.
 * No property updates another; callers set each one they need.
 */
using System.Collections.ObjectModel;
using System.Windows;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Properties;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class SPActivitySummaryViewModel : ViewModelBase
    {
        /// <summary>
        /// Starts as an empty collection rather than null, so bindings have something to show
        /// before any list is running. Adding or removing items notifies through the collection
        /// itself; only replacing the whole collection goes through the RunningSPListItems setter.
        /// </summary>
        private ObservableCollection<SPOListModel> _runningSPListItems = new ObservableCollection<SPOListModel>();

        /// <summary>
        /// Scan, prepare, processed and total counters start from the Zero resource text.
        /// </summary>
        private string _scanWebs = Resources.Zero;

        private string _scanLists = Resources.Zero;

        private string _scanItems = Resources.Zero;

        /// <summary>
        /// Exported and migrated counts share their own default resource instead of Zero.
        /// </summary>
        private string _objectsExported = Resources.ObjectsCountDefault;

        private string _objectsMigrated = Resources.ObjectsCountDefault;

        private string _prepareWebs = Resources.Zero;

        private string _prepareLists = Resources.Zero;

        private string _prepareItems = Resources.Zero;

        private string _processedWebs = Resources.Zero;

        private string _processedLists = Resources.Zero;

        private string _processedItems = Resources.Zero;

        /// <summary>
        /// The four result counters start from the NotApplicable resource text, unlike the stage
        /// counters, and keep it until a caller sets them.
        /// </summary>
        private string _itemsToProcess = Resources.NotApplicable;

        private string _completed = Resources.NotApplicable;

        private string _ignored = Resources.NotApplicable;

        private string _errors = Resources.NotApplicable;

        private string _remaining = Resources.NotApplicable;

        /// <summary>
        /// Job name and start time start empty, while elapsed time starts from the Delimiter
        /// resource.
        /// </summary>
        private string _jobName = string.Empty;

        private string _startTime = string.Empty;

        private string _elapsedTime = Resources.Delimiter;

        /// <summary>
        /// Both progress values start at 0, and their setters accept any int without clamping it to
        /// a range.
        /// </summary>
        private int _progressValue;

        private int _exportProgressValue;

        /// <summary>
        /// PercentageValue is held separately as text and starts from the Percentage resource;
        /// nothing here derives it from ProgressValue.
        /// </summary>
        private string _percentageValue = Resources.Percentage;

        private string _totalWebsProcessed = Resources.Zero;

        private string _totalListsProcessed = Resources.Zero;

        private string _totalItemsProcessed = Resources.Zero;

        private string _totalVersionsProcessed = Resources.Zero;

        private string _status = "";

        /// <summary>
        /// Left at the default Visibility value, which is Visible, so the scan panel shows first
        /// while the other stage panels and all completion markers start Collapsed.
        /// </summary>
        private Visibility _scanVisibility;

        private Visibility _prepareVisibility = Visibility.Collapsed;

        private Visibility _migrateVisibility = Visibility.Collapsed;

        private Visibility _scanCompleteVisibility = Visibility.Collapsed;

        private Visibility _prepareCompleteVisibility = Visibility.Collapsed;

        private Visibility _migrateCompleteVisibility = Visibility.Collapsed;

        /// <summary>
        /// Replacing the collection tells bindings to switch to the new instance; any code still
        /// holding the old collection keeps working on that one.
        /// </summary>
        public ObservableCollection<SPOListModel> RunningSPListItems
        {
            get { return _runningSPListItems; }
            set { _runningSPListItems = value;
                OnPropertyChanged("RunningSPListItems"); }
        }

        public string ScanWebs
        {
            get { return _scanWebs; }
            set { _scanWebs = value;
                OnPropertyChanged("ScanWebs"); }
        }

        public string ScanLists
        {
            get { return _scanLists; }
            set { _scanLists = value;
                OnPropertyChanged("ScanLists"); }
        }

        public string ScanItems
        {
            get { return _scanItems; }
            set { _scanItems = value;
                OnPropertyChanged("ScanItems"); }
        }

        public string ObjectsExported
        {
            get { return _objectsExported; }
            set { _objectsExported = value;
                OnPropertyChanged("ObjectsExported"); }
        }

        public string ObjectsMigrated
        {
            get { return _objectsMigrated; }
            set { _objectsMigrated = value;
                OnPropertyChanged("ObjectsMigrated"); }
        }

        public string PrepareWebs
        {
            get { return _prepareWebs; }
            set { _prepareWebs = value;
                OnPropertyChanged("PrepareWebs"); }
        }

        public string PrepareLists
        {
            get { return _prepareLists; }
            set { _prepareLists = value;
                OnPropertyChanged("PrepareLists"); }
        }

        public string PrepareItems
        {
            get { return _prepareItems; }
            set { _prepareItems = value;
                OnPropertyChanged("PrepareItems"); }
        }

        public string ProcessedWebs
        {
            get { return _processedWebs; }
            set { _processedWebs = value;
                OnPropertyChanged("ProcessedWebs"); }
        }

        public string ProcessedLists
        {
            get { return _processedLists; }
            set { _processedLists = value;
                OnPropertyChanged("ProcessedLists"); }
        }

        public string ProcessedItems
        {
            get { return _processedItems; }
            set { _processedItems = value;
                OnPropertyChanged("ProcessedItems"); }
        }

        public string ItemsToProcess
        {
            get { return _itemsToProcess; }
            set { _itemsToProcess = value;
                OnPropertyChanged("ItemsToProcess"); }
        }

        public string Completed
        {
            get { return _completed; }
            set { _completed = value;
                OnPropertyChanged("Completed"); }
        }

        public string Ignored
        {
            get { return _ignored; }
            set { _ignored = value;
                OnPropertyChanged("Ignored"); }
        }

        public string Errors
        {
            get { return _errors; }
            set { _errors = value;
                OnPropertyChanged("Errors"); }
        }

        public string Remaining
        {
            get { return _remaining; }
            set { _remaining = value;
                OnPropertyChanged("Remaining"); }
        }

        public string JobName
        {
            get { return _jobName; }
            set { _jobName = value;
                OnPropertyChanged("JobName"); }
        }

        public string StartTime
        {
            get { return _startTime; }
            set { _startTime = value;
                OnPropertyChanged("StartTime"); }
        }

        public string ElapsedTime
        {
            get { return _elapsedTime; }
            set { _elapsedTime = value;
                OnPropertyChanged("ElapsedTime"); }
        }

        /// <summary>
        /// Setting this raises only ProgressValue's notification, so callers that show a percentage
        /// must also set PercentageValue.
        /// </summary>
        public int ProgressValue
        {
            get { return _progressValue; }
            set { _progressValue = value;
                OnPropertyChanged("ProgressValue"); }
        }

        public int ExportProgressValue
        {
            get { return _exportProgressValue; }
            set { _exportProgressValue = value;
                OnPropertyChanged("ExportProgressValue"); }
        }

        public string PercentageValue
        {
            get { return _percentageValue; }
            set { _percentageValue = value;
                OnPropertyChanged("PercentageValue"); }
        }

        public string TotalWebsProcessed
        {
            get { return _totalWebsProcessed; }
            set { _totalWebsProcessed = value;
                OnPropertyChanged("TotalWebsProcessed"); }
        }

        public string TotalListsProcessed
        {
            get { return _totalListsProcessed; }
            set { _totalListsProcessed = value;
                OnPropertyChanged("TotalListsProcessed"); }
        }

        public string TotalItemsProcessed
        {
            get { return _totalItemsProcessed; }
            set { _totalItemsProcessed = value;
                OnPropertyChanged("TotalItemsProcessed"); }
        }

        /// <summary>
        /// Versions appear only as a total; there is no scan, prepare or processed counter for
        /// them.
        /// </summary>
        public string TotalVersionsProcessed
        {
            get { return _totalVersionsProcessed; }
            set { _totalVersionsProcessed = value;
                OnPropertyChanged("TotalVersionsProcessed"); }
        }

        /// <summary>
        /// Status starts as an empty string rather than a resource text, so the bound status area
        /// stays blank until it is set.
        /// </summary>
        public string Status
        {
            get { return _status; }
            set { _status = value;
                OnPropertyChanged("Status"); }
        }

        /// <summary>
        /// Stage panels are switched by setting these values; nothing here hides one stage when
        /// another is shown, so callers must collapse the previous stage themselves.
        /// </summary>
        public Visibility ScanVisibility
        {
            get { return _scanVisibility; }
            set
            {
                _scanVisibility = value;
                OnPropertyChanged("ScanVisibility");
            }
        }

        public Visibility PrepareVisibility
        {
            get { return _prepareVisibility; }
            set
            {
                _prepareVisibility = value;
                OnPropertyChanged("PrepareVisibility");
            }
        }

        public Visibility MigrateVisibility
        {
            get { return _migrateVisibility; }
            set
            {
                _migrateVisibility = value;
                OnPropertyChanged("MigrateVisibility");
            }
        }

        /// <summary>
        /// Completion markers are separate from the stage panels, so a stage panel and its
        /// completion marker can be visible at the same time.
        /// </summary>
        public Visibility ScanCompleteVisibility
        {
            get { return _scanCompleteVisibility; }
            set
            {
                _scanCompleteVisibility = value;
                OnPropertyChanged("ScanCompleteVisibility");
            }
        }

        public Visibility PrepareCompleteVisibility
        {
            get { return _prepareCompleteVisibility; }
            set
            {
                _prepareCompleteVisibility = value;
                OnPropertyChanged("PrepareCompleteVisibility");
            }
        }

        public Visibility MigrateCompleteVisibility
        {
            get { return _migrateCompleteVisibility; }
            set
            {
                _migrateCompleteVisibility = value;
                OnPropertyChanged("MigrateCompleteVisibility");
            }
        }
    }
}
