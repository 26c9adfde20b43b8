// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class UILiterals
    {
        internal const string ActivityGroup_LicenseInformation = "Activity group license information";
        internal const string ActivityGroup_LicenseManagement = "Activity group license management";
        internal const string ActivityGroup_LogManagement = "Activity group log management";
        internal const string Activity_CheckAllowedBytes = "Activity check allowed bytes";
        internal const string Activity_CheckIfCallerDockITProc = "Activity check if caller dock itproc";
        internal const string Activity_RetrieveMetaDataInformation = "Activity retrieve meta data information";
        internal const string Activity_SettingsCopyOrMove = "Activity settings copy or move";
        internal const string Activity_SettingsUserDataFolderPathChanged = "Activity settings user data folder path changed";
        internal const string Activity_SynchronizeProductStatistics = "Activity synchronize product statistics";
        internal const string Button_Confirm = "Button confirm";
        internal const string Char_Asterisk = "*";
        internal const string DockITEvalDayOnMessage = "Day {0} of {1} of the evaluation.";
        internal const string DockITEvalMessageText = "This is a {0}-day evaluation of {1}.";
        internal const string Error_DockitAboutDialog = "Error dockit about dialog";
        internal const string Error_FailedToLoadProductConfiguration = "Error failed to load product configuration";
        internal const string Error_FailedToLoadProductSettings = "Error failed to load product settings";
        internal const string Error_FailedToParseEvalLicense = "Error failed to parse eval license";
        internal const string Error_FailedToRefreshWithNewLogWriterPath = "Error failed to refresh with new log writer path";
        internal const string Error_FailedToSetNew_dockitUSerDataFolderPath = "Error failed to set new dockit user data folder path";
        internal const string Exception_CouldntInitializeTheLicensingManager = "Exception couldnt initialize the licensing manager";
        internal const string FileName_ApplicationSettings = "ProductConfiguration.xml";
        internal const string FileName_LogWithExtension = "{0}.log";
        internal const string FolderName_Settings = "DocKIT";
        internal const string Link_ProductWebPage = "Link product web page";
        internal const string Message_WouldYouLikeToAlsoPerformTheTaskCopyAppSettingsToNewSettingFolder = "Message would you like to also perform the task copy app settings to new setting folder";
        internal const string Process_ContextMenuShoppingCart = "Process context menu shopping cart";
        internal const string Reason_TheFolderHasSubFolders = "Reason the folder has sub folders";
        internal const string Reason_TheFoldersNotEmpty = "Reason the folders not empty";
        internal const string Status_AllowedStorageSetTo1GB = "Allowed storage set to {0} bytes.";
        internal const string Status_UnlimitedUnits = "Status unlimited units";
        internal const string Task_CatchException = "Task catch exception";
        internal const string Task_Copy = "Task copy";
        internal const string Task_CopyFolder = "Task copy folder";
        internal const string Task_FailedToDeleteWhileMoving = "Task failed to delete while moving";
        internal const string Task_Move = "Task move";
        internal const string Warning_SkipSettingsUserDataFolderPathChangeConfimation = "Warning skip settings user data folder path change confimation";
    }
}
