/*
 * Holds the display values of one job run as preformatted strings, filled either all at once by
 * the ten-argument constructor or one at a time through the setters after the parameterless
 * constructor. The size fields, the log paths, the statistics objects and the layout values (retry
 * visibility, image, margin) are set only through properties. No setter raises PropertyChanged, so
 * a value changed after the item is bound is not pushed to the view. Status is the one property
 * that alters its value on read, folding raw status text into a short set of labels.
 */
using System;
using System.ComponentModel;
using System.Windows;

namespace DMSHome.Pages
{
    public class JobInstanceListItem : INotifyPropertyChanged
    {
        private string jobName;
        private string startTime;
        private string endTime;
        private string elapsed;
        private string sourceCount;
        private string completed;
        private string errors;
        private string ignored;
        private string status;
        private string jobType;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raises PropertyChanged only when at least one handler is attached, because invoking an
        /// event that has no subscribers would throw a NullReferenceException.
        /// </summary>
        private void OnpropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// Takes every count, size and time as text, so any number formatting must happen before
        /// the call. The parameter order (jobType second, elapsed fifth) differs from the order of
        /// the assignments below, so callers must follow the parameter list.
        /// </summary>
        public JobInstanceListItem(string jobName, string jobType, string startTime, string endTime, string elapsed, string sourceCount, string completed, string errors, string ignored, string status)
        {
            this.jobName = jobName;
            this.jobType = jobType;
            this.startTime = startTime;
            this.endTime = endTime;
            this.sourceCount = sourceCount;
            this.completed = completed;
            this.errors = errors;
            this.ignored = ignored;
            this.status = status;
            this.elapsed = elapsed;
        }

        /// <summary>
        /// Leaves every field null. Status in particular must be assigned before it is read,
        /// because its getter calls StartsWith on the stored value.
        /// </summary>
        public JobInstanceListItem()
        {
        }

        /// <summary>
        /// Defaults to Visible, the zero value of the Visibility enum, until a caller assigns it.
        /// </summary>
        public Visibility RetryVisibility { get; set; }

        public string ActivityLogPath { get; set; }

        public bool Unlock { get; set; }

        /// <summary>
        /// Two statistics objects are kept side by side, and nothing in this class reads either
        /// one.
        /// </summary>
        public Pelvera.DMS.StatisticsInformation StatsInfo { get; set; }

        public Pelvera.DMS.SPStatisticsInformation SPStatsInfo { get; set; }

        public string LogPath { get; set; }

        public string Image { get; set; }

        public Thickness Margin { get; set; }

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

        public string StartTime
        {
            get
            {
                return this.startTime;
            }
            set
            {
                this.startTime = value;
            }
        }


        public string EndTime
        {
            get
            {
                return this.endTime;
            }
            set
            {
                this.endTime = value;
            }
        }

        public string Elapsed
        {
            get
            {
                return this.elapsed;
            }
            set
            {
                this.elapsed = value;
            }
        }


        public string SourceCount
        {
            get
            {
                return this.sourceCount;
            }
            set
            {
                this.sourceCount = value;
            }
        }

        /// <summary>
        /// Each size sits in its own field beside the matching count (SourceCount, Completed,
        /// Errors, Ignored) and is not taken by the constructor.
        /// </summary>
        private string sourceSize;

        public string SourceSize
        {
            get
            {
                return sourceSize;
            }
            set
            {
                this.sourceSize = value;
            }
        }

        public string Completed
        {
            get
            {
                return this.completed;
            }
            set
            {
                this.completed = value;
            }
        }


        private string completedSize;

        public string CompletedSize
        {
            get
            {
                return this.completedSize;
            }
            set
            {
                this.completedSize = value;
            }
        }

        public string Errors
        {
            get
            {
                return this.errors;
            }
            set
            {
                this.errors = value;
            }
        }

        private string errorSize;

        public string ErrorSize
        {
            get
            {
                return this.errorSize;
            }
            set
            {
                this.errorSize = value;
            }
        }

        public string Ignored
        {
            get
            {
                return this.ignored;
            }
            set
            {
                this.ignored = value;
            }
        }


        private string ignoredSize;

        public string IgnoredSize
        {
            get
            {
                return this.ignoredSize;
            }
            set
            {
                this.ignoredSize = value;
            }
        }


        public string Status
        {
            get
            {
                // Matches the stored text by prefix, ignoring case. Text starting with Completed
                // becomes Completed and Canceled becomes Canceled, while both Terminated and Ended
                // become Ended; for example "terminated by user" reads as "Ended". Any other text,
                // including an empty string, is returned unchanged.
                if (this.status.StartsWith("Completed", StringComparison.InvariantCultureIgnoreCase))
                {
                    return "Completed";
                }
                else if (this.status.StartsWith("Canceled", StringComparison.InvariantCultureIgnoreCase))
                {
                    return "Canceled";
                }
                else if (this.status.StartsWith("Terminated", StringComparison.InvariantCultureIgnoreCase))
                {
                    return "Ended";
                }
                else if (this.status.StartsWith("Ended", StringComparison.InvariantCultureIgnoreCase))
                {
                    return "Ended";
                }
                return this.status;
            }
            set
            {
                // Stores the raw text, so the full original value stays in the field and only
                // reads are normalized.
                this.status = value;
            }
        }
    }
}
