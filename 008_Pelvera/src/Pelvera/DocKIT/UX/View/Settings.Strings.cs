namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The settings page's tile names and the texts it logs its errors under.</summary>
    internal static class DockITStrings
    {
        internal const string TaskSettingsTypes_MetadataFile = "Metadata File";
        internal const string TaskSettingsTypes_FileSettings = "File Settings";
        internal const string TaskSettingsTypes_FolderTraversal = "Folder Traversal";
        internal const string TaskSettingsTypes_SiteMigration = "Site Migration";
        internal const string TaskSettingsTypes_ListMigration = "List Migration";
        internal const string TaskSettingsTypes_SiteandListTemplateProvisioning = "Site and List Template Provisioning";
        internal const string TaskSettingsTypes_SharePointElements = "SharePoint Elements";
        internal const string TaskSettingsTypes_RenamingRules = "Renaming Rules";
        internal const string TaskSettingsTypes_PermissionMapping = "Permission Mapping";
        internal const string TaskSettingsTypes_UserMapping = "User Mapping";
        internal const string TaskSettingsTypes_DomainMapping = "Domain Mapping";
        internal const string TaskSettingsTypes_ColumnMapping = "Column Mapping";
        internal const string TaskSettingsTypes_FilterCondition = "Filter Condition";
        internal const string TaskSettingsTypes_ThresholdConfiguration = "Threshold Configuration";
        internal const string TaskSettingsTypes_JobScheduler = "Job Scheduler";

        internal const string Settings_PermissionMappingView_SourceLblInfo = "Source permission";
        internal const string Settings_PermissionMappingView_DestinationLblInfo = "Destination permission";
        internal const string DirectMigrationMessage = "Files are migrated directly to the destination.";

        internal const string EventLog_ErrorHeading = "Error";
        internal const string Importer_EventLog_ErrHeading = "Import error";
        internal const string SettingsView_Error_Title = "Settings";
        internal const string SettingsView_LoadSettingsList_Error = "Loading the settings list failed";
        internal const string SettingsView_ChangeView_Error = "Changing the settings view failed";
        internal const string SettingsView_ColumnMappingView_Error = "Opening column mapping failed";
        internal const string SettingsView_MetadataFileView_Error = "Opening the metadata file failed";
        internal const string SettingsView_PerformTunerView_Error = "Opening threshold configuration failed";
        internal const string SettingsView_RenamingRulesView_Error = "Opening renaming rules failed";
        internal const string SettingsView_ScheduleView_Error = "Opening the job scheduler failed";
        internal const string SettingsView_SiteandListTemplateView_Error = "Opening site and list templates failed";
        internal const string SettingsView_UserMappingView_Error = "Opening user mapping failed";
        internal const string SettingsView_LoadingPermissions_Error = "Loading permissions failed";
        internal const string DomainMappingViewModel_DomainMappingView_Error = "Opening domain mapping failed";
        internal const string ExportBrowser_InitializeTreeHeirarichy_Error = "Loading the folder tree failed";
    }

    /// <summary>The settings model property the settings page groups its tiles by.</summary>
    internal static class ColumnConstants
    {
        internal const string GroupOption = "Category";
    }
}
