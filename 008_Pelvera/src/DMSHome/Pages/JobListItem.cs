/*
 * Describes one saved job for a list view: its name, type, description, timestamps, last-run text
 * and transfer totals as strings, plus live state for a progress display and a validation icon.
 * Only Category, Favorite, ValidateIconBrush, Progress, Visibility and IsIndeterminate raise
 * PropertyChanged, so only changes to those values reach the screen after binding.
 * TotalTransferred is computed on each read from the two transfer fields. JobHistories holds the
 * per-run JobInstanceListItem entries for the job; assigning a new collection raises no
 * notification, while changes inside the ObservableCollection are reported by the collection
 * itself.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Media;

namespace DMSHome.Pages
{
    public class JobListItem : INotifyPropertyChanged
    {
        private string jobName;
        private string created;
        private string modified;
        private string totalDataTransferred;
        private string totalItemsTransferred;
        private string lastRun;
        private int progress;
        private bool isIndeterminate;
        private string jobType;
        private string category;
        private string favorite;
        private string description;



        /// <summary>
        /// Starts as Hidden, which keeps the element's layout space reserved (unlike Collapsed)
        /// until a caller sets Visibility.
        /// </summary>
        private Visibility _visibility = Visibility.Hidden;

        /// <summary>
        /// Serves as the default icon brush, but the constructor always overwrites it through the
        /// property, so a null argument replaces it with null.
        /// </summary>
        private Brush _validateIconBrush = Brushes.SteelBlue;

        public event PropertyChangedEventHandler PropertyChanged;

        private void OnpropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// recentStatus is stored as LastRun. Category, Favorite, progress and visibility are left
        /// at their defaults.
        /// </summary>
        public JobListItem(string jobName, string jobType, string description, string created, string modified, string recentStatus, string dataTransferred, string itemsTransferred, Brush validateIconBrush)
        {
            this.jobName = jobName;
            this.jobType = jobType;
            this.description = description;
            this.created = created;
            this.modified = modified;
            this.lastRun = recentStatus;
            // Builds the combined text as items, a slash, then data. For example, itemsTransferred
            // "12" and dataTransferred "3 MB" give "12/3 MB", while totalItemsTransferred keeps
            // "12" on its own.
            this.totalDataTransferred = itemsTransferred + "/" + dataTransferred;
            this.totalItemsTransferred = itemsTransferred;
            // Assigns through the property rather than the field, so PropertyChanged is raised. No
            // handler can be attached during construction, so the call only stores the brush.
            this.ValidateIconBrush = validateIconBrush;
        }

        public string Image { get; set; }

        public Thickness Margin { get; set; }

        public string Category
        {
            get
            {
                return this.category;
            }
            set
            {
                this.category = value;

                OnpropertyChanged("Category");
            }
        }

        public Brush ValidateIconBrush
        {
            get
            {
                return _validateIconBrush;
            }
            set
            {
                _validateIconBrush = value;

                OnpropertyChanged("ValidateIconBrush");
            }
        }

        public string Favorite
        {
            get
            {
                return this.favorite;
            }
            set
            {
                this.favorite = value;

                OnpropertyChanged("Favorite");
            }
        }


        public string Description
        {
            get
            {
                return this.description;
            }
            set
            {
                this.description = value;
            }
        }

        public string JobName
        {
            get
            {
                return this.jobName;
            }
            set
            {
                this.jobName = value;
            }
        }

        public string JobType
        {
            get
            {
                return this.jobType;
            }
            set
            {
                this.jobType = value;
            }
        }


        public string Created
        {
            get
            {
                return this.created;
            }
            set
            {
                this.created = value;
            }
        }

        public string Modified
        {
            get
            {
                return this.modified;
            }
            set
            {
                this.modified = value;
            }
        }

        public string LastRun
        {
            get
            {
                return this.lastRun;
            }
            set
            {
                this.lastRun = value;
            }
        }

        public string TotalDataTransferred
        {
            get
            {
                return this.totalDataTransferred;
            }
            set
            {
                this.totalDataTransferred = value;
            }
        }

        public string TotalItemsTransferred
        {
            get
            {
                return this.totalItemsTransferred;
            }
            set
            {
                this.totalItemsTransferred = value;
            }
        }

        public string TotalTransferred
        {
            get
            {
                // Recomputed on every read and has no change notification of its own. With the
                // constructor values above, "12/3 MB" and "12" give "12/3 MB(12)".
                return string.Format("{0}({1})", this.totalDataTransferred, this.totalItemsTransferred);
            }
        }


        public int Progress
        {
            get
            {
                return this.progress;
            }
            set
            {
                // Stored as given; no range check is applied here.
                this.progress = value;

                OnpropertyChanged("Progress");
            }
        }

        public Visibility Visibility
        {
            get
            {
                return _visibility;
            }
            set
            {
                _visibility = value;

                OnpropertyChanged("Visibility");
            }
        }

        public bool IsIndeterminate
        {
            get
            {
                return isIndeterminate;
            }
            set
            {
                isIndeterminate = value;

                OnpropertyChanged("IsIndeterminate");
            }
        }

        /// <summary>
        /// Starts null and is not set by the constructor, so readers must handle a missing
        /// collection until one is assigned.
        /// </summary>
        private System.Collections.ObjectModel.ObservableCollection<JobInstanceListItem> jobHistories;

        public System.Collections.ObjectModel.ObservableCollection<JobInstanceListItem> JobHistories
        {
            get
            {
                return this.jobHistories;
            }
            set
            {
                this.jobHistories = value;
            }
        }
    }
}
