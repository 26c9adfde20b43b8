namespace Pelvera.DocKIT.UX.View
{
    // The new job screens' texts, log areas and the task types their buttons start.
    internal static partial class Consts
    {
        internal const string NewJobCategoryViewLog = "New job category";
        internal const string NewProjectViewLog = "New project";
        internal const string LoadNewJobViewErrorLogEvent = "Opening the task wizard failed: {0}";
        internal const string GetViewToNewJobErrorLogEvent = "Starting a new job failed: {0}";
        internal const string NewProjectViewErrorLogEvent = "Starting a new project failed: {0}";
        internal const string NewListTaskTypeFromTemplate = "com.pelvera.xplica.task.AllList.NewList.FromTemplate";
        internal const string ListDataMigrationTaskTypeFromTemplate = "com.pelvera.xplica.task.AllList.ListDataMigration.FromTemplate";
        internal const string SPJobDefinitionsJobTypeFromWizard = "com.pelvera.xplica.task.AllList.JobDefinitions.Wizard";
        internal const string O365TaskListMigrationWizard = "O365TaskListMigration";
        internal const string responsiveCategory = "ResponsiveCategory";
    }

    internal static class DocKITUXEnglishResource
    {
        internal const string CurrentTask = "Current task";
        internal const string O365O365MigrateFromTextLabel = "Migrate from Office 365";
        internal const string O365ONEDRIVEJobCategoryName = "OneDrive Migration";
        internal const string OJ365MigrationJobCategoryName = "Office 365 Migration";
        internal const string OneDriveMigrateFromTaskTypeLabel = "Migrate from OneDrive";
        internal const string SPOnPremisesMigrationJobCategoryName = "SharePoint On-Premises Migration";
    }

    internal static class LocalizableResource
    {
        internal const string AddNewJob = "Add new job";
        internal const string OnPremises = "On-Premises";
        internal const string OneDrive = "OneDrive";
        internal const string OneDriveConnect = "Connect to OneDrive";
        internal const string OneDriveLogintoEnterSourcedetails = "Sign in to OneDrive to enter the source details";
        internal const string SharePointOnPremises = "SharePoint On-Premises";
        internal const string UnhandledError = "An unexpected error occurred: {0}";
    }

    internal static class UILableTexts
    {
        internal const string NEW_MIGRATION_TAB_HEADER = "New Migration";
        internal const string SHAREPOINT_NEW_JOB_LOG_FEATURE = "New SharePoint job";
        internal const string SOURCEONEDRIVEFORBUSINESS = "Source OneDrive for Business";
        internal const string SOURCESITECOLLECTION = "Source site collection";
        internal const string SPO_TO_OD_NEWMIGRATIONHEADER = "SharePoint Online to OneDrive";
        internal const string SPO_TO_SPO_NEWMIGRATIONHEADER = "SharePoint Online to SharePoint Online";
        internal const string SPO_TO_SPO_OP_NEWMIGRATIONHEADER = "SharePoint On-Premises to SharePoint Online";
    }
}

namespace Pelvera.DocKIT.UX.ViewModel
{
    internal static partial class Constants
    {
        internal const string Category_Unhanled_Error = "Unhandled error";
    }
}
