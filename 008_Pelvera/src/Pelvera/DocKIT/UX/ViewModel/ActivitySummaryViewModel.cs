/*
 * Holds the display state of a migration activity summary as bindable properties: scan and prepare
 * counts and sizes, item totals, job timing, progress, status text and the visibility of each
 * stage panel. Every setter stores the value and then raises OnPropertyChanged with the property's
 * name, so bound views refresh. No setter compares the new value with the old, so setting an equal
 * value still raises a notification. The class derives nothing itself. Other code computes and
 * formats the values and sets them here, and the views only read them.
 */
using System.Collections.ObjectModel;

using Pelvera.Windows;

using Pelvera.DocKIT.UX.Model;

using System.Windows;
using SPUIManagement.Wizards.Views;



namespace Pelvera.DocKIT.UX.ViewModel

{
    public class ActivitySummaryViewModel : ViewModelBase

    {

        #region variables

        /// <summary>
        /// Starts as an empty collection rather than null, so a bound list shows no rows before any
        /// assignment.
        /// </summary>
        private ObservableCollection<SPOListModel> _runningSPListItems = new ObservableCollection<SPOListModel>();

        /// <summary>
        /// Counts are kept as display strings and start at "0", so callers must format numbers
        /// before setting them.
        /// </summary>
        private string _scanTotal = "0";

        private string _scanFolders = "0";

        private string _scanFiles = "0";

        private string _scanSize = "0";

        /// <summary>
        /// The unit is stored apart from _scanSize, so a view can show "0 KB" before any update,
        /// and size and unit are set by separate calls.
        /// </summary>
        private string _scanUnit = "KB";

        private string _prepareTotal = "0";

        private string _prepareFolders = "0";

        private string _prepareFiles = "0";

        private string _prepareSize = "0";

        private string _prepareUnit = "KB";

        /// <summary>
        /// This group of counters is not linked by any code here: Remaining is not computed from
        /// ItemsToProcess minus Completed, Ignored and Errors.
        /// </summary>
        private string _itemsToProcess = "0";

        private string _completed = "0";

        private string _ignored = "0";

        private string _errors = "0";

        private string _remaining = "0";

        private string _jobName = string.Empty;

        private string _startTime = string.Empty;

        /// <summary>
        /// Starts in hh:mm:ss form, but the setter accepts any string without checking its format.
        /// </summary>
        private string _elapsedTime = "00:00:00";

        /// <summary>
        /// Defaults to 0 and is not kept in step with _percentage. Setting ProgressValue to 50
        /// leaves PercentageValue at "0%" until it is set as well.
        /// </summary>
        private int _progressValue;

        private string _percentage = "0%";

        private string _totalFoldersProcessed = "0";

        private string _totalFilesProcessed = "0";

        private string _totalSizeProcessed = "0";

        private string _status = "";

        /// <summary>
        /// Has no initializer, so it takes the enum's default, Visible. The scan panel therefore
        /// starts shown while the other five panels start collapsed.
        /// </summary>
        private Visibility _scanVisibility;

        private Visibility _prepareVisibility = Visibility.Collapsed;

        private Visibility _migrateVisibility = Visibility.Collapsed;

        /// <summary>
        /// The three complete flags start collapsed and change only when other code sets them.
        /// </summary>
        private Visibility _scanCompleteVisibility = Visibility.Collapsed;

        private Visibility _prepareCompleteVisibility = Visibility.Collapsed;

        private Visibility _migrateCompleteVisibility = Visibility.Collapsed;

        #endregion

        #region property

        /// <summary>
        /// Replacing the collection raises a notification through this property. Items added to the
        /// existing collection notify through the collection itself.
        /// </summary>
        public ObservableCollection<SPOListModel> RunningSPListItems

        {

            get { return _runningSPListItems; }

            set

            {

                _runningSPListItems = value;

                // nameof keeps the notified name equal to the property name when the property is
                // renamed, which bindings need in order to match it.
                OnPropertyChanged(nameof(RunningSPListItems));

            }

        }



        /// <summary>
        /// Like every string property below, it stores the value unchanged, including null.
        /// </summary>
        public string ScanTotal

        {

            get { return _scanTotal; }

            set

            {

                _scanTotal = value;

                OnPropertyChanged(nameof(ScanTotal));

            }

        }



        public string ScanFolders

        {

            get { return _scanFolders; }

            set

            {

                _scanFolders = value;

                OnPropertyChanged(nameof(ScanFolders));

            }

        }



        public string ScanFiles

        {

            get { return _scanFiles; }

            set

            {

                _scanFiles = value;

                OnPropertyChanged(nameof(ScanFiles));

            }

        }



        public string ScanSize

        {

            get { return _scanSize; }

            set

            {

                _scanSize = value;

                OnPropertyChanged(nameof(ScanSize));

            }

        }



        public string ScanUnit

        {

            get { return _scanUnit; }

            set

            {

                _scanUnit = value;

                OnPropertyChanged(nameof(ScanUnit));

            }

        }



        public string PrepareTotal

        {

            get { return _prepareTotal; }

            set

            {

                _prepareTotal = value;

                OnPropertyChanged(nameof(PrepareTotal));

            }

        }



        public string PrepareFolders

        {

            get { return _prepareFolders; }

            set

            {

                _prepareFolders = value;

                OnPropertyChanged(nameof(PrepareFolders));

            }

        }



        public string PrepareFiles

        {

            get { return _prepareFiles; }

            set

            {

                _prepareFiles = value;

                OnPropertyChanged(nameof(PrepareFiles));

            }

        }



        public string PrepareSize

        {

            get { return _prepareSize; }

            set

            {

                _prepareSize = value;

                OnPropertyChanged(nameof(PrepareSize));

            }

        }



        public string PrepareUnit

        {

            get { return _prepareUnit; }

            set

            {

                _prepareUnit = value;

                OnPropertyChanged(nameof(PrepareUnit));

            }

        }


        /// <summary>
        /// Holds the total that Completed, Ignored, Errors and Remaining are shown against,
        /// although this class does not check that they add up.
        /// </summary>
        public string ItemsToProcess

        {

            get { return _itemsToProcess; }

            set

            {

                _itemsToProcess = value;

                OnPropertyChanged(nameof(ItemsToProcess));

            }

        }



        public string Completed

        {

            get { return _completed; }

            set

            {

                _completed = value;

                OnPropertyChanged(nameof(Completed));

            }

        }



        public string Ignored

        {

            get { return _ignored; }

            set

            {

                _ignored = value;

                OnPropertyChanged(nameof(Ignored));

            }

        }



        public string Errors

        {

            get { return _errors; }

            set

            {

                _errors = value;

                OnPropertyChanged(nameof(Errors));

            }

        }


        /// <summary>
        /// The caller supplies the value; it is not derived from the other counters.
        /// </summary>
        public string Remaining

        {

            get { return _remaining; }

            set

            {

                _remaining = value;

                OnPropertyChanged(nameof(Remaining));

            }

        }


        public string JobName

        {

            get { return _jobName; }

            set

            {

                _jobName = value;

                OnPropertyChanged(nameof(JobName));

            }

        }



        public string StartTime

        {

            get { return _startTime; }

            set

            {

                _startTime = value;

                OnPropertyChanged(nameof(StartTime));

            }

        }



        public string ElapsedTime

        {

            get { return _elapsedTime; }

            set

            {

                _elapsedTime = value;

                OnPropertyChanged(nameof(ElapsedTime));

            }

        }



        /// <summary>
        /// An int, unlike the other counters, so it can bind directly to a numeric progress value
        /// without conversion.
        /// </summary>
        public int ProgressValue

        {

            get { return _progressValue; }

            set

            {

                _progressValue = value;

                OnPropertyChanged(nameof(ProgressValue));

            }

        }



        /// <summary>
        /// The backing field is named _percentage, but the notification uses the property name
        /// PercentageValue, which is the name bindings match.
        /// </summary>
        public string PercentageValue

        {

            get { return _percentage; }

            set

            {

                _percentage = value;

                OnPropertyChanged(nameof(PercentageValue));

            }

        }



        public string TotalFoldersProcessed

        {

            get { return _totalFoldersProcessed; }

            set

            {

                _totalFoldersProcessed = value;

                OnPropertyChanged(nameof(TotalFoldersProcessed));

            }

        }



        public string TotalFilesProcessed

        {

            get { return _totalFilesProcessed; }

            set

            {

                _totalFilesProcessed = value;

                OnPropertyChanged(nameof(TotalFilesProcessed));

            }

        }



        /// <summary>
        /// Holds a formatted size without a unit field of its own, unlike the scan and prepare
        /// sizes.
        /// </summary>
        public string TotalSizeProcessed

        {

            get { return _totalSizeProcessed; }

            set

            {

                _totalSizeProcessed = value;

                OnPropertyChanged(nameof(TotalSizeProcessed));

            }

        }



        public string Status

        {

            get { return _status; }

            set

            {

                _status = value;

                OnPropertyChanged(nameof(Status));

            }

        }



        /// <summary>
        /// Setting this to Collapsed hides the scan panel. Nothing here makes the stage
        /// visibilities mutually exclusive, so callers switch each one themselves.
        /// </summary>
        public Visibility ScanVisibility

        {

            get { return _scanVisibility; }

            set

            {

                _scanVisibility = value;

                OnPropertyChanged(nameof(ScanVisibility));

            }

        }



        public Visibility PrepareVisibility

        {

            get { return _prepareVisibility; }

            set

            {

                _prepareVisibility = value;

                OnPropertyChanged(nameof(PrepareVisibility));

            }

        }



        public Visibility MigrateVisibility

        {

            get { return _migrateVisibility; }

            set

            {

                _migrateVisibility = value;

                OnPropertyChanged(nameof(MigrateVisibility));

            }

        }



        public Visibility ScanCompleteVisibility

        {

            get { return _scanCompleteVisibility; }

            set

            {

                _scanCompleteVisibility = value;

                OnPropertyChanged(nameof(ScanCompleteVisibility));

            }

        }



        public Visibility PrepareCompleteVisibility

        {

            get { return _prepareCompleteVisibility; }

            set

            {

                _prepareCompleteVisibility = value;

                OnPropertyChanged(nameof(PrepareCompleteVisibility));

            }

        }



        /// <summary>
        /// As with the other complete flags, this is set separately from MigrateVisibility, so both
        /// panels can be visible at once if a caller sets them that way.
        /// </summary>
        public Visibility MigrateCompleteVisibility

        {

            get { return _migrateCompleteVisibility; }

            set

            {

                _migrateCompleteVisibility = value;

                OnPropertyChanged(nameof(MigrateCompleteVisibility));

            }

        }




        #endregion

    }

}
