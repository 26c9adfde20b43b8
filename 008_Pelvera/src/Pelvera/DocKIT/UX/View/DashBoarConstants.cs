using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Resource keys, log categories and texts of the dashboard.
    /// </summary>
    public static class DashBoarConstants
    {
        public const string TILEITEMVIEW = "TileItemView";
        public const string TILEITEM = "TileItem";
        public const string GRIDITEMVIEW = "GridItemView";
        public const string GRIDITEM = "GridItem";
        public const string DEFAULT_ITEMSPANEL = "DefaultItemsPanel";
        public const string TILE_GROUPSTYLE = "TileGroupStyle";
        public const string GRID_GROUPSTYLE = "GridGroupStyle";
        public const string JOBCOLLVIEWSOURCE = "jobCollectionViewSource";
        public const string EXPANDALL_IMAGE = "ExpandAllImage";
        public const string COLLAPSEALL_IMAGE = "CollapseAllImage";
        public const string GROUPS_EXPANDED = "Expanded";
        public const string GROUPS_COLLAPSED = "Collapsed";
        public const string HISTORY_GROUPPROPERTY = "ProjectName";

        public const string CATEGORY_UX = "DashBoard";
        public const string CATEGORY_CORE = "DashBoardCore";
        public const string PROCESSID_DISPLAYTILEVIEW = "DisplayTileView";
        public const string PROCESSID_DISPLAYGRIDVIEW = "DisplayGridView";
        public const string PROCESSID_PREVIEWAREA_SPSITECOLLECTION = "PreviewArea_SPSiteCollection";
        public const string PROCESSID_COLLECTIONVIEWSOURCEREFRESH = "CollectionViewSourceRefresh";
        public const string PROCESSID_RELOAD = "Reload";
        public const string PROCESSID_CANCELJOBLOADING = "CancelJobLoading";
        public const string PROCESSID_RESETDATACONTEXT = "ResetDataContext";
        public const string PROCESSID_REFRESH = "Refresh";
        public const string PROCESSID_SELECTIONCHANGED = "lvProcessItems_SelectionChanged";
        public const string PROCESSID_ITEMFILTER = "ItemFilter";
        public const string PROCESSID_MIGRATIONLAUNCH = "MigrationLaunch";
        public const string PROCESSID_OPENVALIDATION = "OpenValidation";
        public const string PROCESSID_READBATCHFILE = "ReadBatchFile";
        public const string PROCESSID_ADDTASK = "AddTask";
        public const string PROCESSID_LBLVIEWDETAILS = "LblViewDetails";
        public const string BATCHFILE_READERROR = "The batch file could not be read.";

        public const string MENU_ACTIVITYLOG = "Activity Log";
        public const string MENU_MIGRATE = "Migrate";
        public const string MENU_DELETE = "Delete";
        public const string NEWPROJECT = "New Project";
        public const string DELETETASKMSG = "Do you want to delete the job '{0}'?";

        public static readonly string PROJECTSETTINGS_FILENAME = ProjectSettings.PROJECT_FILE_NAME;

        public const string EXPORT_RELATIVEPATH = "RelativePath";
        public const string EXPORT_TARGETPATH = "TargetPath";
        public const string EXPORT_TYPE = "Type";
        public const string EXPORT_NAME = "Name";
    }
}
