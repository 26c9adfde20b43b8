namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Titles of the migration stages, the tasks they select, and the stage list's log source.</summary>
    internal static class StageInformation
    {
        internal const string ProjectConfigurationTitle = "Project Configuration";
        internal const string PreparationTitle = "Preparation";
        internal const string ExecutionTitle = "Execution";
        internal const string SchedulerLabel = "Scheduler";
        internal const string ISchedulerLabel = "Incremental Scheduler";
        internal const string ListMetaDataLabel = "List Metadata";
        internal const string ListMetaDataStage = "List Metadata Stage";
        internal const string TriggerLabel = "Trigger";
        internal const string FinalStageLabel = "Run";
        internal const string ProjectConfigurationTask = "ProjectConfiguration";
        internal const string PreparationTask = "Preparation";
        internal const string ExecutionTask = "Execution";
        internal const string SchedulerTask = "Scheduler";
        internal const string ListMetaDataTask = "ListMetaData";
        internal const string StagingViewModel = "StagingViewModel";
    }

    /// <summary>Log names of the job history summary view.</summary>
    internal static partial class DHConstants
    {
        internal const string ButtonSummaryView = "SPOJobHistorySummaryView";
        internal const string ButtonResizeGridFullWidthChanges = "ButtonResizeGridFullWidthChanges";
        internal const string ButtonResizeGridSmallWidthChanges = "ButtonResizeGridSmallWidthChanges";
    }

    /// <summary>Messages of the schedule password window.</summary>
    internal static partial class MessageConstants
    {
        internal const string PASSWORD_ENTER_PASSWORD = "Please enter the password.";
        internal const string PASSWORD_ENTER_CONFIRM_PASSWORD = "Please confirm the password.";
        internal const string PASSWORD_DO_NOT_MATCH = "The passwords do not match.";
    }
}
