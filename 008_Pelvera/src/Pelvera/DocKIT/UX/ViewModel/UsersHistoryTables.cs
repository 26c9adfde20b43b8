// The users history screens' own tables that the sources read but do not hold, written from their
// callers: the run's history database (its file, tables, columns and queries), the history
// folders and files, the statuses a run records and the texts and log sources of the screens.
namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The run's history database (its tables are Product.JobHistoryDataBaseSchema): its file in
    /// the run's time-stamped folder, its queries and columns.
    /// </summary>
    internal static class CoreConstants
    {
        internal const string SQLITE_DATA_BASE_EXTENSION_WITH_DOT = ".sqlite";
        internal const string BACKUP_EXTENSION = ".bak";
        // A run's resume state sits beside its database and is no history.
        internal const string StateFileSuffix = "_State";
        internal const string LIVE_SQLITE_CONNECTION_STRING = "Data Source={0}";

        internal const string LIVE_QUERY_TO_SELECT_USER_PROFILES__SUB_SITES = "SELECT * FROM Webs";
        internal const string LIVE_QUERY_TO_SELECT_ALL_LISTS = "SELECT * FROM Lists";
        internal const string QUERY_TABLE_EXISTS = "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = @Name";

        internal const string SOURCE_WEB_ID = "WebId";
        internal const string WEB_TITLE = "WebTitle";
        internal const string SOURCE_WEB_URL = "WebUrl";
        internal const string PARENT_WEB_ID = "ParentWebId";
        internal const string PARENT_WEB_TITLE = "ParentWebTitle";
        internal const string PARENT_WEB_URL = "ParentWebUrl";
        internal const string PROFILES_TARGET_WEB_ID = "TargetWebId";
        internal const string USER_PROFILES_TARGET_WEB_URL = "TargetWebUrl";
        internal const string USER_PROFILES_SOURCE_WEB_ITEM_TYPE = "Status";
        internal const string ITEM_IDENTIFICATION = "Remarks";
        internal const string LIST_ID = "ListId";
        internal const string LIST_TITLE = "ListTitle";
        internal const string LIST_URL = "ListUrl";
        internal const string SOURCE_SITE_URL = "SourceWebUrl";
        internal const string SOURCE_LIST_ID = "SourceListId";
        internal const string SOURCE_LIST_URL = "SourceListUrl";
        internal const string SOURCE_LIST_BASE_TYPE = "SourceListBaseType";
        internal const string BASE_TEMPLATE = "BaseTemplate";
    }

    /// <summary>The lists' statistics files and the list query, by the columns of the history database.</summary>
    internal static class CommonAppSettings
    {
        internal const string BackUpXMLSubPath = "JobHistory";
        internal const string BackUpDetailsFile = "JobHistory.xml";
        internal const string SPORepListIDDetailsQueryFormat = "SELECT * FROM Lists WHERE WebId = '{0}'";
        internal const string WebUrlHeaderName = CoreConstants.SOURCE_WEB_URL;
        internal const string WebTitleHeaderName = CoreConstants.WEB_TITLE;
        internal const string WebIDHeaderName = CoreConstants.SOURCE_WEB_ID;
        internal const string ListIDHeaderName = CoreConstants.LIST_ID;
        internal const string ListTitleHeaderName = CoreConstants.LIST_TITLE;
        internal const string ListUrlHeaderName = CoreConstants.LIST_URL;
        internal const string SourceWebUrlHeaderName = CoreConstants.SOURCE_SITE_URL;
        internal const string SourceListUrlHeaderName = CoreConstants.SOURCE_LIST_URL;
        internal const string HistoryViewLogName = "History view";
        internal const string UnHandledExceptionInHistoryViewLog = "Reading a list of the history failed";
        internal const string UnHandledExceptionInListIDQueryLog = "Reading the lists of the site failed";
    }

    /// <summary>The statuses a run records for a site or list.</summary>
    internal static class HistoryStatus
    {
        internal const string Waiting = "Waiting";
        internal const string MigrationInprogress = "In progress";
        internal const string MIgrationCompleted = "Migration completed";
        internal const string Stopped = "Stopped";
    }

    /// <summary>The statuses the history shows for a finished site or list.</summary>
    internal static class AzureMigrationProcessHistoryStatus
    {
        internal const string SITE_COMPLETED = "Completed";
        internal const string LIST_COMPLETED_WITH_ERRORS = "Completed with errors";
    }

    /// <summary>The source index of a run's root record, which the activity lists leave out.</summary>
    internal static class JobActionConstants
    {
        internal const string Unique = "0";
    }

    internal static class StaticConstants
    {
        internal const string UsersHistoryViewModelClassName = "UsersHistoryViewModel";
    }

    internal static class ClassNames
    {
        internal const string UsersHistory = "UsersHistory";
        internal const string HomeViewModel = "HomeViewModel";
    }

    internal static class ClientResources
    {
        internal const string ConnectingToDB = "Reading the run's history...";
        internal const string LoadingLibrariesLists = "Loading libraries and lists...";
    }

    internal static partial class Constants
    {
        // The history's navigation titles and log source, and the run's manifest folder, which
        // holds the run's blob packages: stripped of it, its path is the run's folder.
        internal const string Log = "Log";
        internal const string ActiveMigrationNavOptionAppLogs = "Application logs";
        internal const string ActiveMigrationLogCategory = "Active migration";
        internal const string UserprofileSummaryTitle = "User profile summary";
        internal const string BackToProjectSummaryHistoryTitle = "Back to the project's history";
        internal const string BackToSPSummaryHistoryTitle = "Back to the SharePoint summary";
        internal const string ManifestFilesRootPath = @"\";
        internal const string ManifestFilesScanRootPath = @"\Manifest";
        internal const string LogfileNoExitAlert = "The run's storage containers and queues were deleted.";
        internal const string LogfileDeletedAlert = "The run's storage containers and queues could not be deleted.";

        internal static class ApplicationNames
        {
            internal const string AzureJobHistory = CommonAppSettings.BackUpXMLSubPath;
        }

        internal static class ApplicationIcon
        {
            internal const string SiteIconPath16 = "pack://application:,,,/Images/Web.png";
        }
    }
}
