/*
 * A WPF page that shows the counts, sizes, times and status of one job instance. The constructor
 * copies these values from a JobInstanceListItem into string properties and makes the page its own
 * DataContext, so XAML bindings read those properties. Each property setter raises PropertyChanged
 * through a single helper, and that helper logs any exception instead of throwing it. A separate
 * handler compares the view's width with 1000 on every resize and sets three fixed border widths
 * when the view is narrow.
 */
using DMSHome.Pages;
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using Pelvera.Windows.Application.Logging;
using static Pelvera.Windows.Application.Logging.ErrorLog;

namespace DockitMigrator.View.DMSHome
{
    public partial class FSJobInstance : Page, INotifyPropertyChanged
    {
        /// <summary>
        /// details must not be null; otherwise the first property read throws after
        /// InitializeComponent has already run. Each assignment goes through a setter and therefore
        /// raises one PropertyChanged, so the constructor raises twelve notifications in all.
        /// </summary>
        public FSJobInstance(JobInstanceListItem details)
        {
            InitializeComponent();
            // Bindings resolve against this page only because its DataContext is itself; the
            // assignments below then notify those bindings.
            this.DataContext = this;
            this.StartTime = details.StartTime;
            this.EndTime = details.EndTime;
            this.ElapsedTime = details.Elapsed;
            this.JobStatus = details.Status;
            this.TotalItems = details.SourceCount;
            this.TotalSize = details.SourceSize;
            this.CompletedItems = details.Completed;
            this.CompletedSize = details.CompletedSize;
            this.ErrorItems = details.Errors;
            this.ErrorSize = details.ErrorSize;
            // The warning figures are taken from the item's Ignored count and IgnoredSize, so the
            // page shows ignored items under its warning properties.
            this.WarningItems = details.Ignored;
            this.WarningSize = details.IgnoredSize;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// With no subscribers, PropertyChanged is null and nothing is raised. An exception thrown
        /// by a subscriber is caught and logged here, so a setter that calls this never fails
        /// because of a listener.
        /// </summary>
        private void RaisePropertyChanged(string propName)
        {
            try
            {
                if (PropertyChanged != null)
                {
                    PropertyChanged.Invoke(this, new PropertyChangedEventArgs(propName));
                }
            }
            catch (Exception es)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("FSJobInstance.xaml.cs", "IntializeLog", es.Message);
            }
        }

        /// <summary>
        /// Every backing field starts as string.Empty, so bound text is empty rather than null
        /// until the constructor runs. A null value in details would still be stored as null.
        /// </summary>
        private string _startTime = string.Empty;
        public string StartTime
        {
            get
            {
                return this._startTime;
            }

            set
            {
                // The setter stores the value and then notifies without comparing it with the old
                // one, so assigning an unchanged value still raises PropertyChanged.
                this._startTime = value;
                this.RaisePropertyChanged(nameof(StartTime));
            }
        }

        private string _endTime = string.Empty;
        public string EndTime
        {
            get
            {
                return this._endTime;
            }

            set
            {
                this._endTime = value;
                this.RaisePropertyChanged(nameof(EndTime));
            }
        }

        private string _status = string.Empty;
        public string JobStatus
        {
            get
            {
                return this._status;
            }

            set
            {
                this._status = value;
                this.RaisePropertyChanged(nameof(JobStatus));
            }
        }

        private string _elapsed = string.Empty;
        public string ElapsedTime
        {
            get
            {
                return this._elapsed;
            }

            set
            {
                this._elapsed = value;
                this.RaisePropertyChanged(nameof(ElapsedTime));
            }
        }

        private string _totalItems = string.Empty;
        public string TotalItems
        {
            get
            {
                return this._totalItems;
            }

            set
            {
                this._totalItems = value;
                this.RaisePropertyChanged(nameof(TotalItems));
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
                this.RaisePropertyChanged(nameof(TotalSize));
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
                this.RaisePropertyChanged(nameof(CompletedItems));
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
                this.RaisePropertyChanged(nameof(CompletedSize));
            }
        }

        private string _warnings = string.Empty;
        public string WarningItems
        {
            get
            {
                return this._warnings;
            }

            set
            {
                this._warnings = value;
                this.RaisePropertyChanged(nameof(WarningItems));
            }
        }

        private string _warningSize = string.Empty;
        public string WarningSize
        {
            get
            {
                return this._warningSize;
            }

            set
            {
                this._warningSize = value;
                this.RaisePropertyChanged(nameof(WarningSize));
            }
        }
        private string _errors = string.Empty;
        public string ErrorItems
        {
            get
            {
                return this._errors;
            }

            set
            {
                this._errors = value;
                this.RaisePropertyChanged(nameof(ErrorItems));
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
                this.RaisePropertyChanged(nameof(ErrorSize));
            }
        }

        /// <summary>
        /// The check runs on every size change, so the view switches between the two branches each
        /// time its width crosses 1000. For example, a width of 999 takes the first branch and 1000
        /// takes the second.
        /// </summary>
        private void MigratorJobInstanceView_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            try
            {
                // The null check skips a resize raised before the named view field is assigned.
                if (MigratorJobInstanceView != null)
                {
                    if (MigratorJobInstanceView.ActualWidth < 1000)
                    {
                        OnSmallDevice();
                    }
                    else
                    {
                        ActualDevice();
                    }
                }
            }
            catch (Exception es)
            {
                // Any exception from either branch is logged here and not rethrown, so resizing
                // continues.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("FSJobInstance.xaml.cs", "MigratorJobHistoryView_SizeChanged", es.Message);
            }
        }
        private void ActualDevice()
        {
        }

        /// <summary>
        /// These widths are fixed pixel values that don't depend on the actual width, so 640 and
        /// 999 give the same result. If one assignment throws, the borders set before it keep their
        /// new widths.
        /// </summary>
        private void OnSmallDevice()
        {
            try
            {
                borderAtFirstItem.Width = 250;
                borderAtLastItem.Width = 170;
                borderAtStatus.Width = 150;
            }
            catch (Exception es)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("FSJobInstance.xaml.cs", "OnSmallDevice", es.Message);
            }
        }


    }
}
