using System.Runtime.CompilerServices;
using HiddenStrings;
using System.Windows;

namespace DMSHome.Pages
{
    /// <summary>
    /// Holds one job's progress values as dependency properties so bound views update when they
    /// change. Counts and times are kept as display strings; only the two percentages are ints.
    /// </summary>
    public class RunningJobs : DependencyObject
    {
        /// <summary>
        /// Gets or sets the files.
        /// </summary>
        /// <value>
        /// The files.
        /// </value>
        public string Files
        {
            get { return (string)GetValue(_filesProperty); }
            set { SetValue(_filesProperty, value); }
        }

        /// <summary>
        /// The files property chanced handler
        /// </summary>
        private static readonly DependencyProperty _filesProperty =
            DependencyProperty.Register(bcv.tpk(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the folders.
        /// </summary>
        /// <value>
        /// The folders.
        /// </value>
        public string Folders
        {
            get { return (string)GetValue(_folderProperty); }
            set { SetValue(_folderProperty, value); }
        }

        /// <summary>
        /// The folders property chanced handler
        /// </summary>
        private static readonly DependencyProperty _folderProperty =
            DependencyProperty.Register(bcv.tpl(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the total error items.
        /// </summary>
        /// <value>
        /// The total error items.
        /// </value>
        public string TotalErrorItems
        {
            get { return (string)GetValue(_errorItemsProperty); }
            set { SetValue(_errorItemsProperty, value); }
        }

        /// <summary>
        /// The error items property chanced handler
        /// </summary>
        private static readonly DependencyProperty _errorItemsProperty =
            DependencyProperty.Register(bcv.tpm(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the total ignored items.
        /// </summary>
        /// <value>
        /// The total ignored items.
        /// </value>
        public string TotalIgnoredItems
        {
            get { return (string)GetValue(_ignoredItemsProperty); }
            set { SetValue(_ignoredItemsProperty, value); }
        }

        /// <summary>
        ///  The ignored items changed handler.
        /// </summary>
        private static readonly DependencyProperty _ignoredItemsProperty =
            DependencyProperty.Register(bcv.tpn(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the remaining.
        /// </summary>
        /// <value>
        /// The remaining.
        /// </value>
        public string Remaining
        {
            get { return (string)GetValue(_remainingProperty); }
            set { SetValue(_remainingProperty, value); }
        }

        /// <summary>
        /// The remaining items property chaneged handler.
        /// </summary>
        private static readonly DependencyProperty _remainingProperty =
            DependencyProperty.Register(bcv.qkg(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the status.
        /// </summary>
        /// <value>
        /// The status.
        /// </value>
        public string Status
        {
            get { return (string)GetValue(_statusProperty); }
            set { SetValue(_statusProperty, value); }
        }

        /// <summary>
        /// The status proeprty changed handler.
        /// </summary>
        private static readonly DependencyProperty _statusProperty =
            DependencyProperty.Register(bcv.η(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the state.
        /// </summary>
        /// <value>
        /// The state.
        /// </value>
        public string State
        {
            get { return (string)GetValue(_stateProperty); }
            set { SetValue(_stateProperty, value); }
        }

        /// <summary>
        /// The registered names must stay distinct for RunningJobs, since Register throws on a
        /// duplicate name for the same owner type.
        /// </summary>
        private static readonly DependencyProperty _stateProperty =
            DependencyProperty.Register(bcv.tpr(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the name of the task.
        /// </summary>
        /// <value>
        /// The name of the task.
        /// </value>
        public string TaskName
        {
            get { return (string)GetValue(_taskname); }
            set { SetValue(_taskname, value); }
        }

        /// <summary>
        /// The task name changed handler.
        /// </summary>
        private static readonly DependencyProperty _taskname =
            DependencyProperty.Register(bcv.pxm(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the status of the task.
        /// </summary>
        /// <value>
        /// The status of the task.
        /// </value>
        public string TaskStatus
        {
            get { return (string)GetValue(_taskStatus); }
            set { SetValue(_taskStatus, value); }
        }

        /// <summary>
        /// The task status changed handler.
        /// </summary>
        private static readonly DependencyProperty _taskStatus =
            DependencyProperty.Register(bcv.tpq(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the activity log.
        /// </summary>
        /// <value>
        /// The activity log.
        /// </value>
        public string ActivityLog
        {
            get { return (string)GetValue(_activityLog); }
            set { SetValue(_activityLog, value); }
        }

        /// <summary>
        /// The activity log changed hanlder.
        /// </summary>
        private static readonly DependencyProperty _activityLog =
            DependencyProperty.Register(bcv.qvt(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the size.
        /// </summary>
        /// <value>
        /// The size.
        /// </value>
        public string Size
        {
            get { return (string)GetValue(_size); }
            set { SetValue(_size, value); }
        }

        /// <summary>
        /// The file size changed handler.
        /// </summary>
        private static readonly DependencyProperty _size =
            DependencyProperty.Register(bcv.pgn(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the preparing over all percentage.
        /// </summary>
        /// <value>
        /// The preparing over all percentage.
        /// </value>
        public int PreparingOverAllPercentageCompleted
        {
            // No default is given in metadata, so an int property reads as 0 until set.
            get { return (int)GetValue(_preparingOverAllPercentageProperty); }
            set { SetValue(_preparingOverAllPercentageProperty, value); }
        }

        /// <summary>
        /// The preparing percentage changed handler.
        /// </summary>
        private static readonly DependencyProperty _preparingOverAllPercentageProperty =
            DependencyProperty.Register(bcv.tpo(), typeof(int),
            typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the transfering over all percentage.
        /// </summary>
        /// <value>
        /// The transfering over all percentage.
        /// </value>
        public int TransferringOverAllPercentageCompleted
        {
            // The value is not clamped, so callers must keep it in the range the bound view
            // expects.
            get { return (int)GetValue(_transferringOverAllPercentageCompletedProperty); }
            set { SetValue(_transferringOverAllPercentageCompletedProperty, value); }
        }

        /// <summary>
        /// The transfer percentage changed handler.
        /// </summary>
        private static readonly DependencyProperty _transferringOverAllPercentageCompletedProperty =
            DependencyProperty.Register(bcv.tpp(), typeof(int), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the start time.
        /// </summary>
        /// <value>
        /// The start time.
        /// </value>
        public string StartTime
        {
            get { return (string)GetValue(_startTime); }
            set { SetValue(_startTime, value); }
        }

        /// <summary>
        /// The start time changed handler.
        /// </summary>
        private static readonly DependencyProperty _startTime =
            DependencyProperty.Register(bcv.pxg(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the end time.
        /// </summary>
        /// <value>
        /// The end time.
        /// </value>
        public string EndTime
        {
            get { return (string)GetValue(_endTime); }
            set { SetValue(_endTime, value); }
        }

        /// <summary>
        /// The end time changed handler.
        /// </summary>
        private static readonly DependencyProperty _endTime =
            DependencyProperty.Register(bcv.pxh(), typeof(string), typeof(RunningJobs));

        /// <summary>
        /// Gets or sets the elapsed time.
        /// </summary>
        /// <value>
        /// The elapsed time.
        /// </value>
        public string ElapsedTime
        {
            get { return (string)GetValue(_elapsedTime); }
            set { SetValue(_elapsedTime, value); }
        }

        /// <summary>
        /// The elapsed time changed handler.
        /// </summary>
        private static readonly DependencyProperty _elapsedTime =
            DependencyProperty.Register(bcv.qgh(), typeof(string), typeof(RunningJobs));
    }
}
