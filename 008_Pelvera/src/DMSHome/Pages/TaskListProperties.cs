/*
 * Holds the details of one job: name, type, description, source, created and modified text,
 * category, processing totals kept as strings, and four flags for incremental, scheduled, run-now
 * and federated. The constructor fills every field in one call. Each property is a plain
 * read-write wrapper over its field, with no validation and no change notification, so a bound
 * view shows a later set only when it reads the property again.
 */
namespace DMSHome.Pages
{
    /// <summary>
    /// Class to add properties of task list
    /// </summary>
    public class TaskListProperties
    {
        #region Private Members
        /// <summary>
        /// Backs JobName, despite the jobType prefix shared with the fields below.
        /// </summary>
        private string jobTypename;
        private string jobType;
        private string jobDescription;
        /// <summary>
        /// Backs Source; the next two back Created and Modified.
        /// </summary>
        private string jobTypeSource;
        private string jobTypeCreated;
        private string jobTypeModified;
        /// <summary>
        /// Totals are held as strings exactly as supplied; nothing here parses or formats them.
        /// </summary>
        private string totalItemsProcessed;
        private string totalDataTransferred;
        /// <summary>
        /// Backs Category.
        /// </summary>
        private string jobTypeCategory;
        private string totalFilesProcessed;
        private string totalFoldersProcessed;
        /// <summary>
        /// The four flags start false and are then overwritten by the constructor's arguments,
        /// which also default to false.
        /// </summary>
        private bool isIncremental = false;
        private bool isScheduled = false;
        private bool isRunNow = false;
        private bool isFederated = false;
        #endregion

        /// <summary>
        /// Positional callers must follow this order: category comes after the folder total, and
        /// the flags run incremental, run-now, scheduled, federated, unlike the field order. Nulls
        /// are stored as given.
        /// </summary>
        public TaskListProperties(
                                    string taskName,
                                    string taskType,
                                    string description,
                                    string source,
                                    string created,
                                    string modified,
                                    string totalItemsProcessed,
                                    string totalDataTransferred,
                                    string totalFilesProcessed,
                                    string totalFoldersProcessed,
                                    string category,
                                    bool isIncremental = false,
                                    bool isRunNow = false,
                                    bool isScheduled = false,
                                    bool isfederated = false
                                 )
        {
            // Some values go straight to fields and others through setters; as the setters only
            // assign, both paths have the same effect.
            jobTypename = taskName;
            this.JobType = taskType;
            jobDescription = description;
            jobTypeSource = source;
            jobTypeCreated = created;
            jobTypeModified = modified;
            this.TotalItemsProcessed = totalItemsProcessed;
            this.TotalDataTransferred = totalDataTransferred;
            jobTypeCategory = category;
            this.TotalFilesProcessed = totalFilesProcessed;
            this.TotalFoldersProcessed = totalFoldersProcessed;
            // The isIncremental argument surfaces as IsIncremetalTask and isScheduled as
            // IsScheduleEnabled.
            this.IsIncremetalTask = isIncremental;
            this.IsScheduleEnabled = isScheduled;
            this.IsRunNow = isRunNow;
            this.IsFederated = isfederated;
        }

        /// <summary>
        /// Job title, taken from the taskName argument.
        /// </summary>
        public string JobName
        {
            get
            {
                return jobTypename;
            }
            set
            {
                jobTypename = value;
            }
        }

        /// <summary>
        /// Taken from the taskType argument.
        /// </summary>
        public string JobType
        {
            get
            {
                return jobType;
            }
            set
            {
                jobType = value;
            }
        }

        public string JobDescription
        {
            get
            {
                return jobDescription;
            }
            set
            {
                jobDescription = value;
            }
        }

        /// <summary>
        /// Taken from the source argument.
        /// </summary>
        public string Source
        {
            get
            {
                return jobTypeSource;
            }
            set
            {
                jobTypeSource = value;
            }
        }

        public string Created
        {
            get
            {
                return jobTypeCreated;
            }
            set
            {
                jobTypeCreated = value;
            }
        }

        public string Modified
        {
            get
            {
                return jobTypeModified;
            }
            set
            {
                jobTypeModified = value;
            }
        }

        /// <summary>
        /// Kept exactly as passed; an empty or null value stays that way.
        /// </summary>
        public string TotalItemsProcessed
        {
            get
            {
                return this.totalItemsProcessed;
            }
            set
            {
                this.totalItemsProcessed = value;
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

        /// <summary>
        /// Taken from the category argument, which comes after the folder total in the constructor.
        /// </summary>
        public string Category
        {
            get
            {
                return jobTypeCategory;
            }
            set
            {
                jobTypeCategory = value;
            }
        }

        public string TotalFilesProcessed
        {
            get
            {
                return this.totalFilesProcessed;
            }
            set
            {
                this.totalFilesProcessed = value;
            }
        }

        public string TotalFoldersProcessed
        {
            get
            {
                return this.totalFoldersProcessed;
            }
            set
            {
                this.totalFoldersProcessed = value;
            }
        }

        /// <summary>
        /// True when the object was built with isIncremental set, unless reset later.
        /// </summary>
        public bool IsIncremetalTask
        {
            get
            {
                return this.isIncremental;
            }
            set
            {
                this.isIncremental = value;
            }
        }

        /// <summary>
        /// Reflects the isScheduled argument unless reset later.
        /// </summary>
        public bool IsScheduleEnabled
        {
            get
            {
                return this.isScheduled;
            }
            set
            {
                this.isScheduled = value;
            }
        }
        public bool IsRunNow
        {
            get
            {
                return this.isRunNow;
            }
            set
            {
                this.isRunNow = value;
            }
        }
        /// <summary>
        /// Set from the lower-case isfederated parameter.
        /// </summary>
        public bool IsFederated
        {
            get
            {
                return this.isFederated;
            }
            set
            {
                this.isFederated = value;
            }
        }

    }

}
