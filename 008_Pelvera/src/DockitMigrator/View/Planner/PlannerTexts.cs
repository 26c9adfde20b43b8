namespace DockitMigrator.View.Planner
{
    /// <summary>The planner pages' log names, report texts and column names.</summary>
    internal static class Constants
    {
        internal const string DOCKIT_MIGRATOR_LOG_CATEGORY = "DocKIT Migrator";
        internal const string SPConnect = "SPConnect";
        internal const string ButtonBack = "ButtonBack";
        internal const string ButtonFindSP = "ButtonFindSP";
        internal const string GetCredentials = "GetCredentials";
        internal const string OnClickNextButton = "OnClickNextButton";
        internal const string LoadRecentSites = "LoadRecentSites";
        internal const string AddToRecentURL = "AddToRecentURL";
        internal const string ConnectLodaded = "ConnectLoaded";
        /// <summary>The source and target columns of a task's items to import.</summary>
        internal const string FilePath = "SourcePath";
        internal const string DestinationPath = "TargetPath";

        internal static class AppInfo
        {
            internal const string MigratorException = "Migrator Exception";
            internal const string pathExecuteMethodAsync = "ExecuteMethodAsync";
            internal const string pathRPTLogs = @"\RPTLogs";
            internal const string pathDoubleQuotes = "Path";
            // The remoting request manager's key material is not among the sources.
            internal static string apiInitVector => string.Empty;
            internal static string apiSaltValue => string.Empty;
            internal static string apiPasswordValue => string.Empty;
            internal static string apiHashAlgorithm => string.Empty;
        }

        internal static class PageText
        {
            internal const string DefaultString = ",";
            internal const string NumberFormateString = "N0";
            internal const string ClockTimeText = "{0:00}:{1:00}.{2:00}";
            internal const string SPInventoryReport = @"\RPTLogs\SPInventoryReport.csv";
            internal const string UploadStatusText = "Status";
            internal const string ReasonsText = "Reasons";
            internal const string MigratorSitePages = "Site Pages";
            internal const string AccessDeniedMessage = "Access denied";
            internal const string FileCopyErrorMessage = "Writing the inventory report failed";
            internal const string FileLogError = "The report file could not be written";
            internal const string NavigationServiceErrorMessage = "Going back failed";
            internal const string WebInventoryResultsMessage = "Counting the webs failed";
            internal const string ListItemInventoryResultsMessage = "Counting the list items failed";
            internal const string ItemInventoryResultsMessage = "Counting the items failed";
            internal const string AlertInventoryResultsMessage = "Counting the alerts failed";
            internal const string ContentInventoryResultsMessage = "Counting the list failed";
            internal const string ContentAccessDeniedInventoryResultsMessage = "Access to the content was denied";
            internal const string SPSiteViewerTitle = "Sites";
            internal const string SPWebViewerTitle = "Webs";
            internal const string SPListViewerTitle = "Lists";
            internal const string SPListItemViewerTitle = "List Items";
            internal const string SPAlertViewerTitle = "Alerts";
            internal const string SPUserPermissionViewerTitle = "User Permissions";
        }
    }

    /// <summary>The SharePoint connection page's texts and the names it logs under.</summary>
    internal static class UXLocalizedResources
    {
        internal const string FSSharePointConnection_LoginButton_Click = "Connect";
        internal const string FSSharePointConnection_StartConnection = "Connecting";
        internal const string FSSharePointConnection_GetLoginInfo = "Reading the sign-in";
        internal const string FSSharePointConnection_BackButton_Click = "Back";
        internal const string FSSharePointConnection_ContinueFSPlanner = "Opening the file share plan";
        internal const string FSSharePointConnection_ContinueSinePlanner = "Opening the SharePoint inventory";
        internal const string FSSharePointConnection_Click_Button_OK = "OK";
        internal const string FSSharePointConnection_Click_Text_Select_Target = "Select the target site or list";
        internal const string FSSharePointConnection_Click_Text_Select_Destination = "Select the destination list";
        internal const string SharePointConnection_MainWindow_Loaded = "Loading the connection page";
        internal const string PlannerTag_RecentSiteSpUrl = "Loading the recent sites";
        internal const string CopyPermissionPlanner_ContinueFSPlanner_Exception6_Tag = "Reading the target list";
        /// <summary>The author column, which a target list requires but the migration fills itself.</summary>
        internal const string Draft_TargetList_Text_AuthorColumn = "Created By";
    }

    /// <summary>The name the folder browser logs under.</summary>
    internal static class LogSource
    {
        internal const string UpgradeUtility = "Upgrade Utility";
    }

    /// <summary>The folder browser's node names and texts.</summary>
    internal sealed class FSLocalizerProvider
    {
        internal static readonly FSLocalizerProvider Instance = new FSLocalizerProvider();

        internal string FsNetworkText() { return "Entire Network"; }
        internal string FsDomainText() { return "Domain"; }
        internal string FsServerText() { return "Server"; }
        /// <summary>The prefix of a UNC path.</summary>
        internal string FsServerPrefix() { return @"\\"; }
        internal string FsWildcard() { return "*"; }
        /// <summary>The child a node holds until it is first expanded.</summary>
        internal string FsPlaceholderItem() { return "Loading..."; }
        /// <summary>Property names of the tree item model the check boxes bind to.</summary>
        internal string FsIsChecked() { return "IsChecked"; }
        internal string FsIsEnabled() { return "IsEnabled"; }
        internal string FsNetworkLoginMessage() { return "Sign in to {0}"; }
        internal string FsGetNetworkSharedItems() { return "GetNetworkSharedItems"; }
        internal string FsGetNetworkSharedItemsShare() { return "Reading the share failed"; }
        internal string FsGetNetworkSharedItemsNetworkLoginMessage() { return "Reading the network folder failed"; }
        internal string FsTreeViewItemExpanded() { return "Reading the folder failed"; }
        internal string FsTreeViewItemExpandedShare() { return "TreeViewItem_Expanded"; }
        internal string FsConnectInventory() { return "Inventory"; }
    }
}
