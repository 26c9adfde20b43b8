namespace Pelvera.DocKIT.Core
{
    public static partial class Product
    {
        // The run's history tables, in the run's one SQLite database in its time-stamped folder
        // (the database that also holds the run's activity table): Webs holds a row for each site
        // or sub-site the run copied, Lists one for each list, AuditLog the run's audit entries of
        // its sites and lists.
        public const string JobHistoryDataBaseSchema =
            "CREATE TABLE IF NOT EXISTS Webs (WebId TEXT NOT NULL, WebTitle TEXT, WebUrl TEXT, ParentWebId TEXT, ParentWebTitle TEXT, ParentWebUrl TEXT, TargetWebId TEXT, TargetWebUrl TEXT, Status TEXT, Remarks TEXT);" +
            "CREATE TABLE IF NOT EXISTS Lists (WebId TEXT NOT NULL, WebTitle TEXT, WebUrl TEXT, SourceWebUrl TEXT, ListId TEXT NOT NULL, ListTitle TEXT, ListUrl TEXT, SourceListId TEXT, SourceListUrl TEXT, SourceListBaseType TEXT, BaseTemplate TEXT, Status TEXT, Remarks TEXT);" +
            "CREATE TABLE IF NOT EXISTS AuditLog (WebId TEXT NOT NULL, ListId TEXT, SourceUrl TEXT, TargetUrl TEXT, Action TEXT, Object TEXT, Status TEXT, Remarks TEXT, Category TEXT);";

        // The run's history as the history screens read it: a folder of list statistics beside the
        // database, and the queries on the database by their column names.
        public const string ListJobHistoryFolderName = "JobHistory";
        public const string MigrationStatisticsXMLFileName = "MigrationStatistics.xml";
        public const string WebURLKey = "WebUrl";
        public const string WebTitleKey = "WebTitle";
        public const string WebIDKey = "WebId";
        public const string SourceWebUrlKey = "SourceWebUrl";
        public const string SubSiteTitleKey = "SubSiteTitle";
        public const string SubWebUrlKey = "SubWebUrl";
        public const string TotalCountKey = "TotalCount";
        public const string SubWebUrlFormatWithoutSlash = "{0}/{1}";
        public const string JobHistorySiteListInformationQuery = "SELECT DISTINCT WebUrl, WebTitle, WebId, SourceWebUrl FROM Lists";
        public const string JobHistorySubSitesListInformationQuery = "SELECT WebTitle AS SubSiteTitle, ParentWebUrl AS SubWebUrl, WebUrl FROM Webs WHERE ParentWebUrl = '{0}'";
        public const string JobHistoryTotalCountQuery = "SELECT COUNT(*) AS TotalCount FROM AuditLog";
    }
}
