using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>One run of a project: its lists, sites and files as its history folder records them.</summary>
    public class ProjectHistoryDetailsViewModel : ViewModelBase
    {
        private Visibility _loadingVisibility = Visibility.Collapsed;

        /// <summary>The run's history folder.</summary>
        public string _historyPath;

        /// <summary>Whether the run's rows are the lists of a library migration.</summary>
        public bool IsLibraryMode { get; set; }

        public JobType JobType { get; set; }

        public JobUserType JobUserType { get; set; }

        /// <summary>The run's error and ignored file counts.</summary>
        public long TotalErrors { get; set; }
        public long TotalFilesIgnored { get; set; }
        public string ErrorsCount { get; set; }

        /// <summary>The run's manifest folder, beside its logs in the history folder.</summary>
        public string MainFestFolderPath
        {
            get { return string.IsNullOrEmpty(_historyPath) ? string.Empty : System.IO.Path.Combine(_historyPath, "Manifest"); }
        }

        /// <summary>The site and list audit rows of the run.</summary>
        public ObservableCollection<SiteOrListAuditLogModel> AuditLogItems { get; set; } = new ObservableCollection<SiteOrListAuditLogModel>();

        /// <summary>Shown while the run's files are read or cleaned up.</summary>
        public Visibility LoadingVisibility
        {
            get { return _loadingVisibility; }
            set { _loadingVisibility = value; OnPropertyChanged(); }
        }
    }
}
