using System.Collections.Generic;
using System.Collections.ObjectModel;
using Pelvera.DocKIT.UX.Model;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class UsersHistoryViewModel
    {
        /// <summary>
        /// The job's items whose history LoadingProcess shows, as the caller hands them in; left
        /// unset here, since an import item holds WPF images that load only where WPF does.
        /// </summary>
        public List<ItemsToImportModel> _itemsToImport;

        /// <summary>The site rows, the list rows and all rows that LoadingProcess builds.</summary>
        public ObservableCollection<UsersHistoryModel> Items { get; } = new ObservableCollection<UsersHistoryModel>();
        public ObservableCollection<UsersHistoryModel> Lists { get; } = new ObservableCollection<UsersHistoryModel>();
        public ObservableCollection<UsersHistoryModel> HistoryDetails { get; } = new ObservableCollection<UsersHistoryModel>();
    }

    /// <summary>The history loader's texts, statuses, folders and log source.</summary>
    internal static class Translation
    {
        internal const string GETNEXTJOBHISTORY = ClientResources.ConnectingToDB;
        internal const string ITEM_SITE = "Site";
        internal const string JOBHISTORYSTATUSCOMPLETED = AzureMigrationProcessHistoryStatus.SITE_COMPLETED;
        internal const string COMPLETED = HistoryStatus.MIgrationCompleted;
        internal const string JOBHISTORYSTATUSWITHIGNORE = "Completed with ignored items";
        internal const string WITH_IGNORED = "With Ignored";
        internal const string WITH_ERROR = "With Error";
        internal const string LISTSFOLDER = CommonAppSettings.BackUpXMLSubPath;
        internal const string LISTSTATISTICSXML = CommonAppSettings.BackUpDetailsFile;
        internal const string JOBMONITOR = CommonAppSettings.HistoryViewLogName;
        internal const string EXCEPTION_WHILE_LOADING_HISTORY_DETAILS = "Loading the history details failed";
    }
}
