using Pelvera.DocKIT.Core.Settings;
using System;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows.Markup;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>
    /// DashBoardModel contains properties related to the DashBoard window.
    /// </summary>
    public class DashBoardModel : ViewModelBase
    {
        /// <summary>
        /// Gets or sets the ProjectName property.
        /// </summary>
        string _projectName;
        /// <summary>
        /// Gets or sets the ProjectName property.
        /// </summary>
        public string ProjectName
        {
            get
            {
                return _projectName;
            }
            set
            {
                // Every assignment raises a change notification, even when the new value equals
                // the old one, so bound views refresh on each write.
                _projectName = value;
                OnPropertyChanged(nameof(ProjectName));
            }
        }

        /// <summary>
        /// Gets or sets the ProgressValue property.
        /// </summary>
        string _progressvalue;
        /// <summary>
        /// Gets or sets the ProgressValue property.
        /// </summary>
        public string ProgressValue
        {
            get
            {
                return _progressvalue;
            }
            set
            {
                // ProgressValue is held as text, so whatever formatting the screen shows must
                // already be applied by the caller.
                _progressvalue = value;
                OnPropertyChanged(nameof(ProgressValue));
            }
        }

        /// <summary>
        /// Gets or sets the TotalFileSize property.
        /// </summary>
        string _TotalDataSize = string.Empty;
        /// <summary>
        /// Gets or sets the TotalFileSize property.
        /// </summary>
        public string TotalFileSize
        {
            get
            {
                return _TotalDataSize;
            }
            set
            {
                // The backing field is named _TotalDataSize but feeds TotalFileSize; it starts as
                // an empty string, not null, so bindings show blank until it is set.
                _TotalDataSize = value;
                OnPropertyChanged(nameof(TotalFileSize));
            }
        }

        /// <summary>
        /// Gets or sets the ProjectStatus property.
        /// </summary>
        string _projectStatus;
        /// <summary>
        /// Gets or sets the ProjectStatus property.
        /// </summary>
        public string ProjectStatus
        {
            get
            {
                return _projectStatus;
            }
            set
            {
                _projectStatus = value;
                OnPropertyChanged(nameof(ProjectStatus));
            }
        }

        /// <summary>
        /// Gets or sets the IsNewProject property.
        /// </summary>
        bool _isNewProject;
        /// <summary>
        /// Gets or sets the IsNewProject property.
        /// </summary>
        public bool IsNewProject
        {
            get
            {
                return _isNewProject;
            }
            set
            {
                _isNewProject = value;
                OnPropertyChanged(nameof(IsNewProject));
            }
        }

        /// <summary>
        /// Gets or sets the SiteName property.
        /// </summary>
        string _siteName = string.Empty;
        /// <summary>
        /// Gets or sets the SiteName property.
        /// </summary>
        public string SiteName
        {
            get
            {
                return _siteName;
            }
            set
            {
                _siteName = value;
                OnPropertyChanged(nameof(SiteName));
            }
        }

        /// <summary>
        /// Gets or sets the CurrentState property.
        /// </summary>
        string _CurrentState = Dockit365UxProperties.StatusUnstarted;
        /// <summary>
        /// Gets or sets the CurrentState property.
        /// </summary>
        public string CurrentState
        {
            get
            {
                return _CurrentState;
            }
            set
            {
                // No check is made that the value is one of the known status constants; any string
                // is accepted and shown.
                _CurrentState = value;
                OnPropertyChanged(nameof(CurrentState));
            }
        }

        /// <summary>
        /// Gets or sets the IsAzureMigration property.
        /// </summary>
        bool _IsAzureMigration;
        /// <summary>
        /// Gets or sets the IsAzureMigration property.
        /// </summary>
        public bool IsAzureMigration
        {
            get
            {
                return _IsAzureMigration;
            }
            set
            {
                _IsAzureMigration = value;
                OnPropertyChanged(nameof(IsAzureMigration));
            }
        }
        /// <summary>
        /// Gets or sets the HeaderText property.
        /// </summary>
        string _HeaderText = string.Empty;
        /// <summary>
        /// Gets or sets the HeaderText property.
        /// </summary>
        public string HeaderText
        {
            get
            {
                return _HeaderText;
            }
            set
            {
                _HeaderText = value;
                OnPropertyChanged(nameof(HeaderText));
            }
        }

        /// <summary>
        /// Gets or sets the TotalFiles property.
        /// </summary>
        string _TotalFiles = string.Empty;
        /// <summary>
        /// Gets or sets the TotalFiles property.
        /// </summary>
        public string TotalFiles
        {
            get
            {
                return _TotalFiles;
            }
            set
            {
                _TotalFiles = value;
                OnPropertyChanged(nameof(TotalFiles));
            }
        }

        /// <summary>
        /// Gets or sets the TotalSize property.
        /// </summary>
        string _TotalSize = string.Empty;
        /// <summary>
        /// Gets or sets the TotalSize property.
        /// </summary>
        public string TotalSize
        {
            get
            {
                return _TotalSize;
            }
            set
            {
                _TotalSize = value;
                OnPropertyChanged(nameof(TotalSize));
            }
        }

        /// <summary>
        /// Gets or sets the FolderHeaderText property.
        /// </summary>
        string _FolderHeaderText = UXProperties.FolderNameText;
        /// <summary>
        /// Gets or sets the FolderHeaderText property.
        /// </summary>
        public string FolderHeaderText
        {
            get
            {
                return _FolderHeaderText;
            }
            set
            {
                _FolderHeaderText = value;
                OnPropertyChanged(nameof(FolderHeaderText));
            }
        }

        /// <summary>
        /// Gets or sets the TotalFolders property.
        /// </summary>
        string _TotalFolders = string.Empty;
        /// <summary>
        /// Gets or sets the TotalFolders property.
        /// </summary>
        public string TotalFolders
        {
            get
            {
                return _TotalFolders;
            }
            set
            {
                _TotalFolders = value;
                OnPropertyChanged(nameof(TotalFolders));
            }
        }

        /// <summary>
        /// Gets or sets the Category property.
        /// </summary>
        string _Category = string.Empty;
        /// <summary>
        /// Gets or sets the Category property.
        /// </summary>
        public string Category
        {
            get
            {
                return _Category;
            }
            set
            {
                _Category = value;
                OnPropertyChanged(nameof(Category));
            }
        }
        /// <summary>
        /// Gets or sets the Description property.
        /// </summary>
        string _Description = string.Empty;
        /// <summary>
        /// Gets or sets the Description property.
        /// </summary>
        public string Description
        {
            get
            {
                return _Description;
            }
            set
            {
                _Description = value;
                OnPropertyChanged(nameof(Description));
            }
        }

        /// <summary>
        /// Gets or sets the CreatedDate property.
        /// </summary>
        DateTime _createdDate;
        /// <summary>
        /// Gets or sets the CreatedDate property.
        /// </summary>
        public DateTime CreatedDate
        {
            get
            {
                return _createdDate;
            }
            set
            {
                // CreatedDate defaults to DateTime.MinValue until set, since DateTime is a value
                // type with no null.
                _createdDate = value;
                OnPropertyChanged(nameof(CreatedDate));
            }
        }
        /// <summary>
        /// Gets or sets the ModifiedDate property.
        /// </summary>
        DateTime _modifiedDate;
        /// <summary>
        /// Gets or sets the ModifiedDate property.
        /// </summary>
        public DateTime ModifiedDate
        {
            get
            {
                return _modifiedDate;
            }
            set
            {
                _modifiedDate = value;
                OnPropertyChanged(nameof(ModifiedDate));
            }
        }
        /// <summary>
        /// Gets or sets the LastRunAt property.
        /// </summary>
        DateTime _LastRunAt;
        /// <summary>
        /// Gets or sets the LastRunAt property.
        /// </summary>
        public DateTime LastRunAt
        {
            get
            {
                return _LastRunAt;
            }
            set
            {
                // LastRunAt also stays at DateTime.MinValue for a project that has never run;
                // views should treat that as "no run".
                _LastRunAt = value;
                OnPropertyChanged(nameof(LastRunAt));
            }
        }

        /// <summary>
        /// Gets or sets the TotalDataMigrated property.
        /// </summary>
        string _TotalDataMigrated = string.Empty;
        /// <summary>
        /// Gets or sets the TotalDataMigrated property.
        /// </summary>
        public string TotalDataMigrated
        {
            get
            {
                return _TotalDataMigrated;
            }
            set
            {
                _TotalDataMigrated = value;
                OnPropertyChanged(nameof(TotalDataMigrated));
            }
        }
        /// <summary>
        /// Gets or sets the ReginalCreatedDate property.
        /// </summary>
        string _ReginalCreatedDate = string.Empty;
        /// <summary>
        /// Gets or sets the ReginalCreatedDate property.
        /// </summary>
        public string ReginalCreatedDate
        {
            get
            {
                return _ReginalCreatedDate;
            }
            set
            {
                // The regional date strings are kept apart from the DateTime fields, so the two
                // can disagree if only one is updated.
                _ReginalCreatedDate = value;
                OnPropertyChanged(nameof(ReginalCreatedDate));
            }
        }
        /// <summary>
        /// Gets or sets the ReginalModifiedDate property.
        /// </summary>
        string _ReginalModifiedDate = string.Empty;
        /// <summary>
        /// Gets or sets the ReginalModifiedDate property.
        /// </summary>
        public string ReginalModifiedDate
        {
            get
            {
                return _ReginalModifiedDate;
            }
            set
            {
                _ReginalModifiedDate = value;
                OnPropertyChanged(nameof(ReginalModifiedDate));
            }
        }
        /// <summary>
        /// Gets or sets the EstimatedTime property.
        /// </summary>
        string _esstimatedTime = string.Empty;
        /// <summary>
        /// Gets or sets the EstimatedTime property.
        /// </summary>
        public string EstimatedTime
        {
            get
            {
                return _esstimatedTime;
            }
            set
            {
                _esstimatedTime = value;
                OnPropertyChanged(nameof(EstimatedTime));
            }
        }
        /// <summary>
        /// Gets or sets the JobStartedTime property.
        /// </summary>
        string _JobStartedTime = string.Empty;
        /// <summary>
        /// Gets or sets the JobStartedTime property.
        /// </summary>
        public string JobStartedTime
        {
            get
            {
                return _JobStartedTime;
            }
            set
            {
                _JobStartedTime = value;
                OnPropertyChanged(nameof(JobStartedTime));
            }
        }

        /// <summary>
        /// Gets or sets the IsScheduled property.
        /// </summary>
        bool _isScheduled;
        /// <summary>
        /// Gets or sets the IsScheduled property.
        /// </summary>
        public bool IsScheduled
        {
            get
            {
                return _isScheduled;
            }
            set
            {
                _isScheduled = value;
                OnPropertyChanged(nameof(IsScheduled));
            }
        }

        /// <summary>
        /// Gets or sets the ScheduleStartDate property.
        /// </summary>
        string _scheduledStartDate = string.Empty;
        /// <summary>
        /// Gets or sets the ScheduleStartDate property.
        /// </summary>
        public string ScheduleStartDate
        {
            get
            {
                return _scheduledStartDate;
            }
            set
            {
                // Schedule date, time and combined date-time are three independent strings;
                // setting one does not update the others.
                _scheduledStartDate = value;
                OnPropertyChanged(nameof(ScheduleStartDate));
            }
        }

        /// <summary>
        /// Gets or sets the ScheduleStartTime property.
        /// </summary>
        string _scheduledStartTime = string.Empty;
        /// <summary>
        /// Gets or sets the ScheduleStartTime property.
        /// </summary>
        public string ScheduleStartTime
        {
            get
            {
                return _scheduledStartTime;
            }
            set
            {
                _scheduledStartTime = value;
                OnPropertyChanged(nameof(ScheduleStartTime));
            }
        }

        /// <summary>
        /// Gets or sets the ScheduleStartDateTime property.
        /// </summary>
        string _scheduledStartDateTime = string.Empty;
        /// <summary>
        /// Gets or sets the ScheduleStartDateTime property.
        /// </summary>
        public string ScheduleStartDateTime
        {
            get
            {
                return _scheduledStartDateTime;
            }
            set
            {
                _scheduledStartDateTime = value;
                OnPropertyChanged(nameof(ScheduleStartDateTime));
            }
        }

        /// <summary>
        /// Gets or sets the ProjectFilePath property.
        /// </summary>
        string _projectFilePath = string.Empty;
        /// <summary>
        /// Gets or sets the ProjectFilePath property.
        /// </summary>
        public string ProjectFilePath
        {
            get
            {
                return _projectFilePath;
            }
            set
            {
                _projectFilePath = value;
                OnPropertyChanged(nameof(ProjectFilePath));
            }
        }
        /// <summary>
        /// Gets or sets the LogFolderPath property.
        /// </summary>
        string _logFolderPath = string.Empty;
        /// <summary>
        /// Gets or sets the LogFolderPath property.
        /// </summary>
        public string LogFolderPath
        {
            get
            {
                return _logFolderPath;
            }
            set
            {
                _logFolderPath = value;
                OnPropertyChanged(nameof(LogFolderPath));
            }
        }

        /// <summary>
        /// Gets or sets the PopupActionItems property.
        /// </summary>
        private System.Collections.ObjectModel.ObservableCollection<PopupAction> _popupActionItems = new System.Collections.ObjectModel.ObservableCollection<PopupAction>();
        /// <summary>
        /// Gets or sets the PopupActionItems property.
        /// </summary>
        public System.Collections.ObjectModel.ObservableCollection<PopupAction> PopupActionItems
        {
            get
            {
                return _popupActionItems;
            }
            // Replacing the whole collection raises a notification, but changes inside it are
            // reported by the ObservableCollection itself.
            set
            {
                // A null assignment is accepted and passed to the view as is; the default is an
                // empty collection.
                _popupActionItems = value;
                OnPropertyChanged(nameof(PopupActionItems));
            }
        }

        /// <summary>
        /// Gets or sets the SelectedAction property.
        /// </summary>
        PopupAction _selectedAction;
        /// <summary>
        /// Gets or sets the SelectedAction property.
        /// </summary>
        public PopupAction SelectedAction
        {
            get
            {
                return _selectedAction;
            }
            set
            {
                _selectedAction = value;
                OnPropertyChanged(nameof(SelectedAction));
            }
        }
        /// <summary>
        /// JobType has no initializer, so it holds the enum's default value until assigned.
        /// </summary>
        JobType _jobType;
        public JobType JobType
        {
            get
            {
                return _jobType;
            }
            set
            {
                _jobType = value;
                OnPropertyChanged(nameof(JobType));
            }
        }

        /// <summary>
        /// Gets or sets the JobIcon property.
        /// </summary>
        string _jobIcon = string.Empty;
        /// <summary>
        /// Gets or sets the JobIcon property.
        /// </summary>
        public string JobIcon
        {
            get
            {
                return _jobIcon;
            }
            set
            {
                _jobIcon = value;
                OnPropertyChanged(nameof(JobIcon));
            }
        }

        /// <summary>
        /// Gets or sets the JobCategory property.
        /// </summary>
        string _jobCategory = Dockit365UxProperties.DealingProviderName;
        /// <summary>
        /// Gets or sets the JobCategory property.
        /// </summary>
        public string JobCategory
        {
            get
            {
                return _jobCategory;
            }
            set
            {
                _jobCategory = value;
                OnPropertyChanged(nameof(JobCategory));
            }
        }

        /// <summary>
        /// Gets or sets the TargetURL property.
        /// </summary>
        string _targetURL = string.Empty;
        /// <summary>
        /// Gets or sets the TargetURL property.
        /// </summary>
        public string TargetURL
        {
            get
            {
                return _targetURL;
            }
            set
            {
                _targetURL = value;
                OnPropertyChanged(nameof(TargetURL));
            }
        }

        /// <summary>
        /// Gets or sets the TargetSiteTitle property.
        /// </summary>
        string _targetSiteTitle = string.Empty;
        /// <summary>
        /// Gets or sets the TargetSiteTitle property.
        /// </summary>
        public string TargetSiteTitle
        {
            get
            {
                return _targetSiteTitle;
            }
            set
            {
                _targetSiteTitle = value;
                OnPropertyChanged(nameof(TargetSiteTitle));
            }
        }

        /// <summary>
        /// Gets or sets the SourceTitle property.
        /// </summary>
        string _sourceTitle = string.Empty;
        /// <summary>
        /// Gets or sets the SourceTitle property.
        /// </summary>
        public string SourceTitle
        {
            get
            {
                return _sourceTitle;
            }
            set
            {
                _sourceTitle = value;
                OnPropertyChanged(nameof(SourceTitle));
            }
        }

        /// <summary>
        /// Gets or sets the SourceURL property.
        /// </summary>
        string _sourceURL = string.Empty;
        /// <summary>
        /// Gets or sets the SourceURL property.
        /// </summary>
        public string SourceURL
        {
            get
            {
                return _sourceURL;
            }
            set
            {
                _sourceURL = value;
                OnPropertyChanged(nameof(SourceURL));
            }
        }

        /// <summary>Whether the job's list manager tab is shown.</summary>
        public bool IsListManager { get; set; }
    }
}
