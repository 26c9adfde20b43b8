namespace FSUIManagement.Dialogs
{
    /// <summary>Messages and log names of the file-share task page.</summary>
    public static class FilesecureMigrationResource
    {
        public const string COMPONENT_TASK_SETTINGS_PAGE = "File share task settings page";
        public const string DESERIALIZE_CATEGORY_COLOR_ERROR = "Reading the category colours failed.";
        public const string DESERIALIZE_COLORTASKCATEGORY_ERROR = "Reading the task's category failed.";
        public const string ERROR_EMAILEXPORT_VALID_TASKNAME = "Task name cannot contain any of the following characters: {0}";
        public const string ERROR_EXPORTTASKNAME_BLANK = "Please enter a task name.";
        public const string ERROR_EXPORTTASKNAME_LONG = "The task name is too long.";
        public const string ERROR_MESSAGE_DISPLAYSCHEDULEDESCRIPTION = "Showing the schedule failed.";
        public const string ERROR_MESSAGE_SERIALIZECATEGORIES = "Saving the categories failed.";
        public const string ERROR_TASKNAME_DUPLICATION_PRE = "A task named \"";
        public const string ERROR_TASKNAME_DUPLICATION_POST = "\" already exists.";
        public const string INVALID_TASK_NAME = "The task name is not valid.";
        public const string INVALID_TASK_NAME_EXTENSION = "The task name cannot contain a reserved name.";
        public const string SCHEDULE_SETTINGS_INITIALIZE_ERROR = "Loading the schedule failed.";
        public const string SET_BLANK_ERROR = "Setting the blank category failed.";
        public const string SET_TASK_COLOR_ERROR = "Setting the task's category failed.";
    }
}
