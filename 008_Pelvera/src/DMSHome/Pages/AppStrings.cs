namespace DMSHome.Pages
{
    /// <summary>
    /// Texts of the job list pages: the task types the new-job page hands to the job list (the
    /// names the job list's wizard switch knows), resource keys and log names.
    /// </summary>
    internal static class AppStrings
    {
        internal const string FileShareTaskType = "Dockit.Import";
        internal const string SharePointTaskType = "Dockit.Export";
        internal const string SharePointMigrationTaskType = "Dockit.XPlica";
        internal const string ReplicationTaskType = "Dockit.XPlica.DMS";
        internal const string ListClassificationTaskType = "XPlica.DMS";
        internal const string AllListTaskType = "Dockit.AllList";
        internal const string ReportsTaskType = "Dockit.DMS";
        internal const string ReportsSubTaskType = "Reports";
        internal const string NewTaskLogSource = "NewProcessContent";
        internal const string NewTaskLogMethod = "NewTask";
        internal const string JobInstancesLogSource = "JobInstancesPage";
        internal const string JobInstancesLogMethod = "LoadJobInstances";
        internal const string JobInstancesViewKey = "JobInstancesView";
        internal const string JobInstanceItemStyleKey = "JobInstanceItemStyle";
        internal const string JobInstanceGroupStyleKey = "JobInstanceGroupStyle";
        internal const string CollapseAllTag = "CollapseAll";
        internal const string ExpandAllTag = "ExpandAll";
        internal const string CollapseAllImageKey = "CollapseAllImage";
        internal const string ExpandAllImageKey = "ExpandAllImage";
    }
}
