namespace Pelvera.Dockit.Planner.Core.Utilities
{
    /// <summary>
    /// Names, log texts and SQL of the planner's SQLite registry. Column names double as the
    /// parameter names of the insert statements, so one constant serves both.
    /// </summary>
    public static class AppGlobalConstants
    {
        // Registry file and tables. The file name is appended to a folder path, so it starts with
        // a separator. The scan writes the store in Path.Combine(folder, RegistryStorageFolderName)
        // and the readers open it in the folder itself, so both name the same file.
        public const string RegistryStorageFolderName = "";
        public const string RegistryStorageSQLiteFileName = "/PlannerRegistry.sqlite";
        public const string SPEntityTable = "SPEntityTable";
        public const string SPListTable = "SPListTable";
        public const string SPSiteTable = "SPSiteTable";
        public const string ValidatorTable = "ValidatorTable";
        public const string TaskHistoryTable = "TaskHistoryTable";

        // Validator table.
        public const string SQLiteCreateWebTitle = "WebTitle";
        public const string SQLiteCreateListTitle = "ListTitle";
        public const string SQLiteCreateSourceUrl = "SourceUrl";
        public const string SQLiteCreateTargetUrl = "TargetUrl";
        public const string SQLiteCreateAction = "Action";
        public const string SQLiteCreateObject = "Object";
        public const string SQLiteCreateStatus = "Status";
        public const string SQLiteCreateRemarks = "Remarks";
        public const string SQLiteCreateCategory = "Category";
        public const string LinqProviderActionField = "Action";
        public const string LinqProviderRemarksField = "Remarks";
        public const string PVSQLiteCreateValidatorTable = "CREATE TABLE IF NOT EXISTS {0} (WebTitle TEXT NOT NULL DEFAULT '', ListTitle TEXT NOT NULL DEFAULT '', SourceUrl TEXT NOT NULL DEFAULT '', TargetUrl TEXT NOT NULL DEFAULT '', Action TEXT NOT NULL DEFAULT '', Object TEXT NOT NULL DEFAULT '', Status TEXT NOT NULL DEFAULT '', Remarks TEXT NOT NULL DEFAULT '', Category TEXT NOT NULL DEFAULT '')";
        public const string DOPValidatorCreateQuery = "INSERT INTO {0} (WebTitle, ListTitle, SourceUrl, TargetUrl, Action, Object, Status, Remarks, Category) VALUES (@WebTitle, @ListTitle, IFNULL(@SourceUrl, ''), IFNULL(@TargetUrl, ''), IFNULL(@Action, ''), IFNULL(@Object, ''), IFNULL(@Status, ''), IFNULL(@Remarks, ''), IFNULL(@Category, ''))";
        // The filter value is appended between these two parts; an empty value matches every row.
        public const string SQLiteReadValidatorTable = "SELECT * FROM " + ValidatorTable + " WHERE REPLACE(Category, ' ', '') LIKE REPLACE('%";
        public const string SQLFilterClauseEnding = "%', ' ', '')";

        // Task history table.
        public const string SQLiteTaskHistoryTaskName = "TaskName";
        public const string SQLiteTaskHistorySource = "Source";
        public const string SQLiteTaskHistoryTarget = "Target";
        public const string SQLiteTaskHistoryStartTime = "StartTime";
        public const string SQLiteTaskHistoryEndTime = "EndTime";
        public const string SQLiteTaskHistoryTotalSize = "TotalSize";
        public const string SQLiteTaskHistoryTotalSites = "TotalSites";
        public const string SQLiteTaskHistoryTotalLists = "TotalLists";
        public const string SQLiteTaskHistoryTotalItems = "TotalItems";
        public const string SQLiteTaskHistoryTotalErrors = "TotalErrors";
        public const string SQLiteCreateTaskHistoryTable = "CREATE TABLE IF NOT EXISTS {0} (Id INTEGER PRIMARY KEY AUTOINCREMENT, TaskName TEXT NOT NULL DEFAULT '', Source TEXT NOT NULL DEFAULT '', Target TEXT NOT NULL DEFAULT '', StartTime DATETIME, EndTime DATETIME, TotalSize TEXT NOT NULL DEFAULT '', TotalSites TEXT NOT NULL DEFAULT '', TotalLists TEXT NOT NULL DEFAULT '', TotalItems TEXT NOT NULL DEFAULT '', TotalErrors TEXT NOT NULL DEFAULT '')";
        public const string SQLiteInsertTaskHistoryTable = "INSERT INTO {0} (TaskName, Source, Target, StartTime, EndTime, TotalSize, TotalSites, TotalLists, TotalItems, TotalErrors) VALUES (IFNULL(@TaskName, ''), IFNULL(@Source, ''), IFNULL(@Target, ''), @StartTime, @EndTime, IFNULL(CAST(@TotalSize AS TEXT), ''), IFNULL(CAST(@TotalSites AS TEXT), ''), IFNULL(CAST(@TotalLists AS TEXT), ''), IFNULL(CAST(@TotalItems AS TEXT), ''), IFNULL(CAST(@TotalErrors AS TEXT), ''))";
        // Oldest first, so the last row read is the last run.
        public const string SQLiteReadTaskHistoryTable = "SELECT * FROM " + TaskHistoryTable + " ORDER BY Id";

        // Site and list tables.
        public const string SQLiteWebIdParameter = "WebId";
        public const string SQLiteSiteWebUrlParameter = "WebUrl";
        public const string SQLiteWebTitleParameter = "WebTitle";
        public const string SQLiteSiteWebPropsTitleParameter = "WebPropsTitle";
        public const string SQLiteSiteWebServerRelativeUrlParameter = "ServerRelativeUrl";
        public const string SQLiteSiteWebIdParameter = "SiteWebId";
        public const string SQLiteSiteWebSourceSiteUrlParameter = "SourceSiteUrl";
        public const string SQLiteCreateSiteTable = "CREATE TABLE IF NOT EXISTS {0} (WebId TEXT, WebUrl TEXT, WebTitle TEXT, WebPropsTitle TEXT, ServerRelativeUrl TEXT, SiteWebId TEXT, SourceSiteUrl TEXT)";
        public const string SQLiteInsertSiteTable = "INSERT INTO {0} (WebId, WebUrl, WebTitle, WebPropsTitle, ServerRelativeUrl, SiteWebId, SourceSiteUrl) VALUES (@WebId, @WebUrl, @WebTitle, @WebPropsTitle, @ServerRelativeUrl, @SiteWebId, @SourceSiteUrl)";
        public const string SQLiteListListUrlParameter = "ListUrl";
        public const string SQLiteListListIdParameter = "ListId";
        public const string SQLiteListTitleParameter = "ListTitle";
        public const string SQLiteListTempLateParameter = "ListTemplate";
        public const string SQLiteListTempLatePropsParameter = "ListTemplateProps";
        public const string SQLiteListSourceListUrlParameter = "SourceListUrl";
        public const string SQLiteCreateListTable = "CREATE TABLE IF NOT EXISTS {0} (WebId TEXT, WebUrl TEXT, ListUrl TEXT, ListId TEXT, ListTitle TEXT, ListTemplate TEXT, ListTemplateProps TEXT, SourceListUrl TEXT)";
        public const string SQLiteInsertListTable = "INSERT INTO {0} (WebId, WebUrl, ListUrl, ListId, ListTitle, ListTemplate, ListTemplateProps, SourceListUrl) VALUES (@WebId, @WebUrl, @ListUrl, @ListId, @ListTitle, @ListTemplate, @ListTemplateProps, @SourceListUrl)";

        // Entity table: items, versions, attachments and site findings share one row shape.
        public const string SQLiteItemIdParameter = "ContentIndex";
        public const string SQLiteItemSourceIndexParameter = "SourceIndex";
        public const string SQLiteItemSourceAddressParameter = "SourceAddress";
        public const string SQLiteItemDestinationAddressParameter = "DestinationAddress";
        public const string SQLiteItemTitleParameter = "ItemName";
        public const string SQLiteValidationItemTitleParameter = "ItemName";
        public const string SQLiteItemListItemIdParameter = "ItemId";
        public const string SQLiteItemIsFolderParameter = "IsFolder";
        public const string SQLiteItemSizeParameter = "ItemSize";
        public const string SQLiteItemSourceVersionAddressParameter = "SourceVersionAddress";
        public const string SQLiteItemBlobNameParameter = "BlobName";
        public const string SQLiteItemIsCurrentMarkerParameter = "IsCurrent";
        public const string SQLiteItemIsAttachmentMarkerParameter = "IsAttachment";
        public const string SQLiteItemActionParameter = "Action";
        public const string SQLiteItemStatusParameter = "Status";
        public const string SQLiteItemRemarkParameter = "Remark";
        public const string SQLiteCreateItemTable = "CREATE TABLE IF NOT EXISTS {0} (ContentIndex INTEGER PRIMARY KEY, SourceIndex INTEGER, SourceAddress TEXT, DestinationAddress TEXT, WebId TEXT, ListId TEXT, ItemName TEXT, ItemId INTEGER, IsFolder INTEGER, ItemSize INTEGER, SourceVersionAddress TEXT, BlobName TEXT, IsCurrent INTEGER, IsAttachment INTEGER, Action TEXT, Status TEXT, Remark TEXT)";
        // Item, version and site-finding rows each bind their own parameter set, and every
        // parameter a statement names must be bound; so the insert names only those they share.
        public const string SQLiteCreateItemInsertTable = "INSERT INTO {0} (ContentIndex, SourceIndex, SourceAddress) VALUES (@ContentIndex, @SourceIndex, @SourceAddress)";
        public const string SQLiteReadEntity = "SELECT * FROM " + SPEntityTable + " WHERE ListId = '{0}'";
        public const string SPSyncWeb = "0";
        public const string SPSyncList = "1";
        public const string BlobNameFormatWithVersion = "{0}/{1}/{2}/{3}";
        public const string SPImportErrorLog = "Log";
        public const string SPImportError = "Error";

        // Feature check.
        public const string URLInjectDocumentsViews = "{0}/_api/web/features";
        public const string ForwardSlash = "/";
        public const string SiteActionsActivateSiteFeatureSelectContent = "//m:properties";
        public const string FeatureUpgraderReaderTreeItemField = "d:DefinitionId";
        public const string ValidationMissingFeature = "Feature";
        public const string StatusWarning = "Warning";
        public const string RemarksMissingFeature = "The feature {0} is not activated on the target.";
        public const string SitesValidation = "Features";
        public const string PropertyEditorContentName = "Content";
        public const string PropertyModifiedContent = "Modified";

        // Log categories and texts.
        public const string CategoryCoreSharePoint = "Core.SharePoint";
        public const string CategoryList = "List";
        public const string CategoryPreValidator = "PreValidator";
        public const string CategoryPropagation = "Propagation";
        public const string LogTableIndexTableCreationFailed = "Creating the registry tables failed: {0}";
        public const string LogExceptionDuringValidatorCreation = "Creating the validator table {0} failed: {1}";
        public const string LogValidatorTable = "Reading the validator table failed: {0}";
        public const string SPSiteInformationCoomenting = "Writing site information failed: {0}";
        public const string SPListInformationCoomenting = "Writing list information failed: {0}";
        public const string SPSiteFeatureResolution = "Resolving site collection features failed: {0}";
        public const string SPWebSiteFeatureResolution = "Resolving site features failed: {0}";
        public const string SPWebFeatureResolutionFailed = "Resolving the feature {0} failed: {1}";
        public const string SPCommenceListBufferingOfSourceListItem = "Buffered item {0}: {1}";
        public const string SPBufferingPropagationListEntity = "Buffering {0} (item {1}) failed: {2}";
        public const string SPListEntityPropagating = "Propagating a list entity failed: {0}";
        public const string SPPropgationListOfEntityFinished = "Propagation of the list entity finished.";
        public const string SPTargetedCSOMCallsCompletion = "Item propagation failed: {0}";
        public const string SPVersionCreation = "Reading versions failed: {0}";
        public const string SPVersionDetails = "Version of {0}: {1} {2} {3} bytes as {4}";
        public const string SPVersionPooling = "Reading versions of {0} failed: {1}";
        public const string SPAttachmentRegistered = "Attachment {0} registered as {1}";
    }
}
