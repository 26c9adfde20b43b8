// The history screens' own texts that the sources read but do not hold, written from their
// callers: the actions a run's audit log records, the summary tabs' titles, style keys and log
// sources. An audit tab lists the entries whose action holds its action text.
namespace Pelvera.DocKIT.UX.View
{
    internal static class HistoryAuditActions
    {
        internal const string Column = "Column creation";
        internal const string ContentType = "Content type creation";
        internal const string Permission = "Permission";
        internal const string Feature = "Feature activation";
        internal const string WebPart = "Web part";
        internal const string Workflow = "Workflow";
        internal const string UserAlert = "User alert";
        internal const string View = "View creation";
    }

    internal static partial class DHConstants
    {
        internal const string ColumnCreation = HistoryAuditActions.Column;
        internal const string ContentTypeCreation = HistoryAuditActions.ContentType;
        internal const string UserPersmission = HistoryAuditActions.Permission;
        internal const string SiteFeature = HistoryAuditActions.Feature;
        internal const string ColumnText = "Columns";
        internal const string ContentTypes = "Content types";
        internal const string ContentTypesText = "Content Types";
        internal const string SitePermissions = "Site permissions";
        internal const string SitePermissionsText = "Permissions";
        internal const string SiteFeaturesText = "Site features";
        internal const string UserAlertsText = "User alerts";
        internal const string WorkFlowText = "Workflows";
        internal const string WebPartText = "Web parts";
        internal const string UserAlertstypesTitle = "User alerts";
        internal const string MigratedWorkFlowTitle = "Workflows";
        internal const string MigratedWebPartTitle = "Web parts";
        internal const string ButtonAutomaticConfiguration = "ButtonAutomaticConfiguration";
        internal const string ButtonAutomaticConfigurationSelected = "ButtonAutomaticConfigurationSelected";
        internal const string ButtonSummaryViewModel = "SPOJobHistorySiteSummaryView";
        internal const string QueryMigratedGeneral = "SPOJobHistorySiteSummaryView";
        internal const string QueryMigratedColumnTooltips = "QueryMigratedColumnTooltip";
        internal const string QueryMigratedContentTypesTooltips = "QueryMigratedContentTypesTooltip";
        internal const string QueryMigratedSitePermissionsTooltip = "QueryMigratedSitePermissionsTooltip";
        internal const string QueryMigratedSiteFeaturesTooltip = "QueryMigratedSiteFeaturesTooltip";
        internal const string QueryMigratedUserAlertTypeeTooltip = "QueryMigratedUserAlertTypeeTooltip";
        internal const string QueryMigratedSiteContainTooltip_MouseLeftButtonDown = "QueryMigratedSiteContainTooltip_MouseLeftButtonDown";
        internal const string DisplayAuditLogsDetails = "DisplayAuditLogsDetails";
        internal const string ApplySelectedBackGround = "ApplySelectedBackGround";
        internal const string ClearPanelStyles = "ClearPanelStyles";
        internal const string ResetPanels = "ResetPanels";
    }

    /// <summary>The list summary's tabs and headers.</summary>
    internal static class Strings
    {
        internal const string Data = "Data";
        internal const string Contents = "Contents";
        internal const string Columns = "Columns";
        internal const string WebParts = "Web parts";
        internal const string Workflows = "Workflows";
        internal const string UserAlerts = "User alerts";
        internal const string ItemCount = "Items";
        internal const string UserCount = "Users";
        internal const string NumberOfFoldersLibrary = "Folders";
    }

    internal static class ConstantStrings
    {
        internal const string BackGroundBrushBorder = "BackGroundBrushBorder";
        internal const string OnMouseOver = "OnMouseOver";
    }

    internal static class LoggergingStrings
    {
        internal const string JobHistoryListSummaryLogGuid = "SPOJobHistoryListSummaryView";
        internal const string SPOJobHistoryListSummaryViewLogGuid = "SPOJobHistoryListSummaryView";
    }

    /// <summary>What the list summary was doing when it failed, for its log.</summary>
    internal static class LoggingMessageStrings
    {
        internal const string LMesgId80 = "Showing the library summary";
        internal const string LMesgId89 = "Showing the list summary";
        internal const string LMesgId90 = "Opening the list's data";
        internal const string LMesgId99 = "Clearing the summary styles";
        internal const string LMesgId101 = "Selecting a summary tab";
        internal const string LMesgId102 = "Opening the list's content types";
        internal const string LMesgId104 = "Opening the list's columns";
        internal const string LMesgId106 = "Opening the list's user alerts";
        internal const string LMesgId110 = "Opening the list's web parts";
        internal const string LMesgId113 = "Opening the list's workflows";
        internal const string LMesgId255 = "Resizing the summary";
        internal const string LMesgId256 = "Resizing the summary";
        internal const string LMesgId266 = "Showing the summary";
        internal const string LMesgId341 = "Setting the summary headers";
    }

    /// <summary>Log sources and method names of the users history view.</summary>
    internal static class Of365Constants
    {
        internal const string CurrentClassName = "UsersHistoryView";
    }

    internal static class Document
    {
        internal const string CurrentClassName = "UsersHistoryView";
        internal const string BindColumns = "BindColumns";
        internal const string BindContentTypes = "BindContentTypes";
        internal const string BindFeatures = "BindFeatures";
        internal const string BindSiteColumns = "BindSiteColumns";
        internal const string BindSiteContentTypes = "BindSiteContentTypes";
        internal const string BindSiteFeatures = "BindSiteFeatures";
        internal const string BindSitePermissions = "BindSitePermissions";
        internal const string BindSiteUserAlerts = "BindSiteUserAlerts";
        internal const string BindSiteWebPart = "BindSiteWebPart";
        internal const string BindUserAlerts = "BindUserAlerts";
        internal const string BindViews = "BindViews";
        internal const string BindWebPart = "BindWebPart";
        internal const string BindWorkFlows = "BindWorkFlows";
        internal const string CalcGridViewColumnsOnLoad = "CalcGridViewColumnsOnLoad";
        internal const string ChangeSPOSubsiteSummaryView = "ChangeSPOSubsiteSummaryView";
        internal const string ChangeSPOSummaryView = "ChangeSPOSummaryView";
        internal const string ChangeSPOTotalSummaryView = "ChangeSPOTotalSummaryView";
        internal const string ChangeScrollButtons = "ChangeScrollButtons";
        internal const string ClearGroupStyle = "ClearGroupStyle";
        internal const string CreateGroupStyle = "CreateGroupStyle";
        internal const string DisplayGridView = "DisplayGridView";
        internal const string DisplayOneDriveView = "DisplayOneDriveView";
        internal const string DisplaySPOView = "DisplaySPOView";
        internal const string DisplayTileView = "DisplayTileView";
        internal const string IsSiteListMigration = "IsSiteListMigration";
        internal const string ListContents = "ListContents";
        internal const string NavigateToPreviousLevel = "NavigateToPreviousLevel";
        internal const string OpenExportedFolder = "OpenExportedFolder";
        internal const string RefreshCollectionViewSource = "RefreshCollectionViewSource";
        internal const string SiteContents = "SiteContents";
        internal const string TryToGetLogView = "TryToGetLogView";
        internal const string btnBackToJobs_Click = "btnBackToJobs_Click";
        internal const string btnOpenExportContainer_Click = "btnOpenExportContainer_Click";
        internal const string btnViewTopLevel_Click = "btnViewTopLevel_Click";
        internal const string txtUserHistory_TextChanged = "txtUserHistory_TextChanged";
    }

    /// <summary>Texts of the users history view, and the audit actions its tabs list.</summary>
    internal static class MultilingualResources
    {
        internal const string UserHistoryView_Header = "Back to history";
        internal const string UserHistoryView_OpenExportJobFolder_Message = "Opened from an exported job folder";
        internal const string UserHistoryView_ProjectHistoryView_imgdockitLogo_Text = "Project history";
        internal const string UserHistoryView_VerifyMigration_FilePattern = "*.xml";
        internal const string UserHistoryView_projectFileD = "ProjectSettings";
        internal static readonly string UserHistoryView_settingFiles = Pelvera.DocKIT.Core.Settings.ProjectSettings.PROJECT_FILE_NAME;
        internal const string UserHistoryView_BindColumns_item_Action = HistoryAuditActions.Column;
        internal const string UserHistoryView_BindSiteColumns_item_Action = HistoryAuditActions.Column;
        internal const string UserHistoryView_BindSiteColumns_Header = "Columns";
        internal const string UserHistoryView_BindContentTypes_item_Action = HistoryAuditActions.ContentType;
        internal const string UserHistoryView_BindSiteContentTypes_item_Action = HistoryAuditActions.ContentType;
        internal const string UserHistoryView_BindContentTypes_Header = "Content types";
        internal const string UserHistoryView_BindSiteContentTypes_Header = "Content types";
        internal const string UserHistoryView_BindSitePermissions_item_Action = HistoryAuditActions.Permission;
        internal const string UserHistoryView_BindSitePermissions_Header = "Permissions";
        internal const string UserHistoryView_BindSiteFeatures_item_Action = HistoryAuditActions.Feature;
        internal const string UserHistoryView_BindSiteFeatures_Header = "Features";
        internal const string UserHistoryView_BindSiteWebPart_item_Action = HistoryAuditActions.WebPart;
        internal const string UserHistoryView_BindSiteWebPart_Header = "Web parts";
        internal const string UserHistoryView_BindSiteWorkFlows_item_Action = HistoryAuditActions.Workflow;
        internal const string UserHistoryView_BindSiteWorkFlows_Header = "Workflows";
        internal const string UserHistoryView_BindSiteUserAlerts_item_Action = HistoryAuditActions.UserAlert;
        internal const string UserHistoryView_BindSiteUserAlerts_Header = "User alerts";
        internal const string DockitRESTApi_Audit_Views = HistoryAuditActions.View;
        internal const string UserHistoryView_BindViews_Header = "Views";
    }

    /// <summary>The SharePoint base type of a document library, as a run records a list's base type.</summary>
    internal static class SPListType
    {
        internal const string Library = "DocumentLibrary";
    }
}

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The project details view's expander template.</summary>
    internal static class Constant
    {
        internal const string TEMPLATE_STYLE_H = "TEMPLATE_STYLE_H";
    }
}

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Texts, resource keys and log messages of a run's history detail view.</summary>
    internal static class Labelconstants
    {
        internal const string Dockit = "ProjectHistoryDetailView";
        internal const string AuditLogCategory = "Site or list audit";
        internal const string SiteOrListAudit = "Site or list audit";
        internal const string MigrationLog = "Migration log";
        internal const string ProjectDetails = "Project details";
        internal const string NoDescription = "No description";
        internal const string TimeoutError = "The request timed out.";
        internal const string AzureContainersDeletedMessage = "The run's storage containers and queues were deleted.";
        internal const string MigrationJobsErrorMessage = "The run's storage containers and queues could not be deleted.";
        internal const string UserResultsContainerMessage = "Users";
        internal const string OneDriveGridViewContainerMessage = "OneDrive users";
        internal const string ReplicationGridViewContainerMessage = "Sites and lists";
        // The run's manifest folder sits in the run's folder; stripped of it, its path is the run's folder.
        internal const string Backslash = @"\";
        internal const string Document = @"\Manifest";
        internal const string Credentials = MultilingualResources.UserHistoryView_projectFileD;
        internal static readonly string projectsettingsxml = MultilingualResources.UserHistoryView_settingFiles;
        internal const string LogFileSearchPattern = "*.log";
        // A run's root record, which the activity lists leave out.
        internal const string RootSourceIndex = "0";
        internal const string ProjectHistoryDetailCollection = "ProjectHistoryDetailCollection";
        internal const string ErrorWhileFetchingAzure = "Reading the run's storage log failed";
        internal const string ErrorWhileFindingAzureLog = "Finding the run's storage log failed";
        internal const string ErrorWhileReadingAzureLog = "Reading the run's storage log failed";
        internal const string ErrorWhileNavigatingToHistoryView = "Going back to the history failed";
        internal const string ProjectHistoryDetailViewXaml = "Exporting the site results failed";
        internal const string ErrorWhileDisplayingGridView = "Showing the grid failed";
        internal const string ProjectHistoryDetailException = "Filtering the run's items failed";
        internal const string ErrorWhileRefreshingCollection = "Refreshing the run's items failed";
        internal const string ErrorWhileLoadingAuditLog = "Loading the audit log failed";
        internal const string ErrorWhileOpeningLogFileLocation = "Opening the log's folder failed";
        internal const string ErrorWhileLoadingProjectDetails = "Loading the project's details failed";
    }

    /// <summary>Resource keys of the history detail view's site list.</summary>
    internal static class ResourceTokenName
    {
        internal const string ComboBoxItemStyle = "SiteDisplayStyle";
        internal const string GridViewStyle = "SiteDisplayGridView";
    }
}
