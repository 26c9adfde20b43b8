namespace DMSHome.Pages
{
    /// <summary>Names, texts and resource keys of the job list page.</summary>
    internal static class constants
    {
        internal const string Name = "JobName";
        internal const string TaskName = "Name";
        internal const string TaskType = "Type";
        internal const string ExecutedOn = "StartDateTime";
        internal const string ExecutionEnded = "EndDateTime";
        internal const string InstanceFolderPath = "HistoryPath";
        internal const string IsInstant = "IsInstant";
        internal const string ExecuteType = "ExecuteType";
        internal const string ScheduledInstance = "Scheduled";
        internal const string Modified = "Modified";
        internal const string Category = "Category";
        internal const string Favorite = "Favorite";
        internal const string Yes = "Yes";
        internal const string No = "No";
        internal const string Import = "Dockit.Import";
        internal const string Export = "Dockit.Export";
        internal const string Update = "Dockit.AllList";
        internal const string DockitImport = "Dockit.Import.DMS";
        internal const string BackupLog1 = "Dockit.Backup";
        internal const string SP = "Dockit.XPlica";
        internal const string SPListImport = "Dockit.XPlica.List";
        internal const string ImportJob = "ImportJob";
        internal const string ExportJob = "ExportJob";
        internal const string UpdateDefinition = "UpdateDefinition";
        internal const string BackupJob = "BackupJob";
        internal const string SPRestoreLog = "SPRestoreLog";
        internal const string InstantTask = "Instant";
        internal const string ExecuteTask = "{0} {1}";
        internal const string BorderLine1 = "#FF4682B4";
        internal const string FormatStringWODay = "{0}h {1}m {2}s";
        internal const string FormatStringWDay = "{0}d {1}h {2}m {3}s";
        internal const string Instances = " Instance(s)";
        internal const string NoMatchFound = "No match found for ";
        internal const string Results = "Results";
        internal const string OpenSquareBracket = "(";
        internal const string CloseSquareBracket = ")";
        internal const string ForwardSlash = "/";
        internal const string NumberOfFilesInFolder = "{0} file(s) in {1} folder(s)";
        internal const string B = " B";
        internal const string KB = " KB";
        internal const string MB = " MB";
        internal const string Details = "Details: ";
        internal const string DeleteJob = "Delete Job";
        internal const string AreYouSureWantDelete = "Are you sure you want to delete ";
        internal const string AreYouSureWantDeleteSelcJobs = "Are you sure you want to delete the selected jobs?";
        internal const string NoDelete = "The job is running and cannot be deleted.";
        internal const string CannotDelete = "Cannot Delete";
        internal const string ProjectModuleName = "DMSHome";
        internal const string ErrorMessage1 = "HighlightSearchedText";
        internal const string ErrorMessage2 = "DeleteTask";
        internal const string ErrorMessage4 = "RemoveInstance";
        internal const string ErrorMessage10 = "FindListViewItem";
        internal const string FirstLVStyle = "FirstLVStyle";
        internal const string SecondLVStyle = "SecondLVStyle";
        internal const string ItemContainerStyle = "ItemContainerStyle";
        internal const string SecondLiteItemTemplateStyle = "SecondLiteItemTemplateStyle";
        internal const string ItemTemplate = "ItemTemplate";
        internal const string FirstLiteGroupStyle = "FirstLiteGroupStyle";
        internal const string SecondGroupStyle = "SecondGroupStyle";
    }

    /// <summary>Where a run keeps what it moved and its statistics.</summary>
    internal static class ExportItem
    {
        internal const string TransferData = "\\TransferData";
        internal const string StatisticsFileName = "MigrationStatistics.xml";
    }

    /// <summary>The kinds of rows in a run's statistics file.</summary>
    internal enum ExportFieldType { Name, Attachment }

    /// <summary>Task types, property names and texts the job list reads and shows.</summary>
    internal static class Text
    {
        internal const string ImportTask_TaskType = "Dockit.Import";
        internal const string Common_JobName = "Dockit.Import";
        internal const string TaskType_Export = "Dockit.Export";
        internal const string TaskType_FileSync = "Dockit.XPlica";
        internal const string Common_UpdateTaskType = "Dockit.AllList";
        internal const string TaskType_Planner = "Dockit.DMS";
        internal const string TaskType_StageProcessor = "Dockit.XPlica.DMS";
        internal const string TaskType_CodeTask = "XPlica.DMS";
        internal const string IMP = "ImportJob";
        internal const string EXP = "ExportJob";
        internal const string SYC = "SyncJob";
        internal const string WFW = "PlannerJob";
        internal const string STP = "StageJob";
        internal const string UST = "CodeJob";
        internal const string TST_Str = "No";
        internal const string Property_JobListItemCollection = "JobListItemCollection";
        internal const string Property_JobInstanceItemCollection = "JobInstanceItemCollection";
        internal const string Property_JobName = "JobName";
        internal const string Property_LastModified = "Modified";
        internal const string Property_Category = "Category";
        internal const string Property_Favorite = "Favorite";
        internal const string Property_TaskType = "JobType";
        internal const string Property_PlannerTaskCount = "Jobs (";
        internal const string ParenthesisCharacter = ")";
        internal const string FileSeparator = "|";
        internal const string DateTimeFormat = "{0} {1}";
        internal const string FileSizeInKBCharacter = " KB";
        internal const string FileSizeInMBCharacter = " MB";
        internal const string FileSizeInGBCharacter = " GB";
        internal const string DOxBackSlashCharacter = "\\";
        internal const string DMSFilesExtension = ".dms";
        internal const string Common_ApplicationName = "DockIT Migrator";
        internal const string ExceptionCaptionText = "LoadJobCollection";
        internal const string DirectoryGenerateTask = "LoadJobTaskInstanceCollection";
    }

    /// <summary>Messages of the job list page.</summary>
    internal static class LogMessages
    {
        internal const string General_Message_Runs = "Runs of ";
        internal const string Dockit_Migrator_Home = "";
        internal const string General_Name__Instance_s_Statistics_Section_Count = " Instance(s)";
        internal const string Empty_Export_Fields_Settings = "The job's export field settings are empty.";
        internal const string Dockit_Migrator = "DockIT Migrator";
    }

    /// <summary>Task type prefixes of the job families.</summary>
    internal static class JobNames
    {
        internal const string Dockit_UploadImport = "Dockit.Import";
        internal const string Dockit_LiveUploadImport = "Dockit.Import.Live";
        internal const string DockIt_UploadImportMigSync = "Dockit.Import.Sync";
        internal const string Dockit_Export = "Dockit.Export";
        internal const string Dockit_DownloadExport = "Dockit.Download.Export";
        internal const string Dockit_DownloadMigration = "Dockit.Download.Migration";
        internal const string Dockit_DownloadPackage = "Dockit.Download.Package";
        internal const string Dockit_DownloadMigrationRun = "Dockit.Download.MigrationRun";
        internal const string Dockit_DownloadPackageRun = "Dockit.Download.PackageRun";
    }

    /// <summary>
    /// A hidden string table whose class is not among the sources: its accessor is declared so its
    /// callers compile and answers an empty string; nothing is decoded.
    /// </summary>
    internal sealed class DMSMigrator
    {
        internal static readonly DMSMigrator Instance = new DMSMigrator();

        internal string T(string key) { return string.Empty; }
    }
}

namespace DMSHome.Pages
{
    /// <summary>
    /// Task types, stages and texts of the running jobs' reports: the figures come as
    /// "files-folders-size" text, totals as "n Webs", "n Lists" and "n Items".
    /// </summary>
    internal static class Strings
    {
        internal const string MigrationText = "Dockit.Import";
        internal const string SPMigrationText = "Dockit.XPlica";
        internal const string UpdateText = "Dockit.AllList";
        internal const string PrepareStageText = "Prepare";
        internal const string UploadStageText = "Upload";
        internal const string IPR_TEXT = "IPR";
        internal const string OIPR_TEXT = "OIPR";
        internal const string UPR_TEXT = "UPR";
        internal const string IPRText = "In Progress";
        internal const string COMPLETED_TEXT = "Completed";
        internal const string RawUploadState = "Uploaded";
        internal const string DisplayUploadState = "Migrated";
        internal const string MINUS = "-";
        internal const string SlashText = " / ";
        internal const string PathSeparator = "/";
        internal const string Files = "Files";
        internal const string FileText = "File";
        internal const string ItemText = "Items";
        internal const string FolderText = "Folders";
        internal const string TotalWebs = "Webs";
        internal const string TotalLists = "Lists";
        internal const string TotalItems = "Items";
        internal const string TotalVersions = "Versions";
        internal const string SPFormat = "{0} {1}";
    }
}
