namespace Pelvera.DMS
{
    /// <summary>
    /// Names, file extensions and messages of the task, history and mapping files. Column and
    /// element names are also the names written in the XML files.
    /// </summary>
    public static class Constants
    {
        public const string LogFileName = "Pelvera.DMS";
        public const string ModuleName = "Pelvera.DMS";
        public const string UnKnowString = "Unknown";
        public const int INT_0 = 0;
        public const int INT_2 = 2;

        // Task definition file and its tables.
        public const string TaskDefinition = "TaskDefinition";
        public const string TaskDetails = "TaskDetails";
        public const string Name = "Name";
        public const string Type = "Type";
        public const string SourceTaskName = "SourceTaskName";
        public const string DefaultSourceTaskName = "";
        public const string CreatedThroughReimportFeature = "CreatedThroughReimportFeature";
        public const string CategoryName = "CategoryName";
        public const string Description = "Description";
        public const string ValidationLastRun = "ValidationLastRun";
        public const string IsRunRequired = "IsRunRequired";
        public const string SourceTotalSize = "SourceTotalSize";
        public const string IsSchedule = "IsSchedule";
        public const string ScheduleTaskDescription = "Scheduled task";
        public const string TASKNAME_XML = "Task.xml";
        public const string DEFINITION_FILE_EXTENSION = ".xml";
        public const string PERMISSION_FILE_EXTENSION = ".permissions.xml";
        public const string SCHEDULETASK_FILE_EXTENSION = ".schedule.xml";
        public const string CSV_FILE_EXTENSION = ".csv";
        public const string Reimport_CSV_FILE_EXTENSION = ".reimport.csv";
        public const string RerunError_CSV_FILE_EXTENSION = ".rerunerrors.csv";
        public const string Reimport_Activity_EXTENSION = ".reimport.activity.xml";
        public const string Reimport_ErrorActivity_EXTENSION = ".reimport.erroractivity.xml";
        public const string Processeditems_FILE_EXTENSION = ".processeditems.xml";

        // Task history file and its table.
        public const string HistoryDetails = "HistoryDetails";
        public const string HISTORY_XML = "History.xml";
        public const string HISTORY_FILE_EXTENSION = ".history.xml";
        public const string StartDateTime = "StartDateTime";
        public const string EndDateTime = "EndDateTime";
        public const string Status = "Status";
        public const string HistoryPath = "HistoryPath";
        public const string IsMigrationType = "IsMigrationType";
        public const string IsReimportType = "IsReimportType";
        public const string ReimportTaskId = "ReimportTaskId";

        // Mapping templates.
        public const string MappingsFolder = "Mappings";
        public const string MappingSettingsExtension = ".mapping.xml";
        public const string FunctionsExtension = ".functions.xml";
        public const string vNone = "(None)";
        public const string vMetadataFilecolumn = "Metadata file column";
        public const string vFileProperties = "File properties";
        public const string vFunction = "Function";
        public const string vConstantValue = "Constant value";

        // Character mapping grid.
        public const string ID = "SNo";
        public const string FIND_VAL = "Find";
        public const string REPLACE_VAL = "Replace";
        public const string PLUS = "+";
        public const string ASTERISK = "*";
        public const string ESCAPE = "\\";
        public const string ENTER_FIND_VAL = "Enter the characters to find.";
        public const string VALUE_ALREADY_FOUND = "These characters are already mapped.";

        // Messages.
        public const string SCHEDULE_TASK_ERROR = "The task could not be scheduled: ";
        public const string SaveFileError = "Saving the task file failed";
        public const string SaveHistoryError = "Saving the task history failed";
        public const string SerializationError = "Serialization";
        public const string SerializeFileError = "Reading the task file failed";
        public const string DeleteFileError = "Deleting the task file failed";
        public const string GetCreationTimeError = "Reading the creation time failed";
        public const string GetLastWriteTimeError = "Reading the last write time failed";
        public const string GetTotalDataTransferrError = "Reading the data transferred failed";
        public const string GetTotalItemsProcessedError = "Reading the items processed failed";
        public const string GetTotalFilesProcessedError = "Reading the files processed failed";
        public const string GetTotalFoldersProcessedError = "Reading the folders processed failed";
        public const string GetProductTotalDataTransferrError = "Reading the product's data transferred failed";
        public const string GetProductTotalItemsProcessedError = "Reading the product's items processed failed";
        public const string GetProductTotalFilesProcessedError = "Reading the product's files processed failed";
        public const string GetProductTotalFoldersProcessedError = "Reading the product's folders processed failed";
        public const string LoggingError = "Error";
        public const string LoggingWarning = "Warning";
        public const string LoggingTemplateCreationFail = "Creating the mapping template failed";
        public const string LoggingColumnMappingCreationFail = "Creating the column mapping failed";
        public const string LoggingErrorParsingMappingSettings = "Reading the mapping settings failed";
        public const string LoggingFailureToParseEnum = "Reading an option value failed";
    
        // The activity viewer's result files, their elements and attributes, and its texts.
        public const string Aborted = "Aborted";
        public const string CancelledByServerAdministrator = "CancelledByServerAdministrator";
        public const string ChangeType = "ChangeType";
        public const string ColTaskResults = "ColTaskResults";
        public const string ColTasks = "ColTasks";
        public const string Column = "Column";
        public const string CompletedSuccessfully = "CompletedSuccessfully";
        public const string CompletedWithErrors = "CompletedWithErrors";
        public const string Connector = "Connector";
        public const string ConnectorName = "ConnectorName";
        public const string ContentReference = "ContentReference";
        public const string ContentType = "ContentType";
        public const string ContentTypeInformation = "ContentTypeInformation";
        public const string ContentTypeNameLabel = "Content type name";
        public const string ContentTypeValueHeader = "Content type value";
        public const string EmptyString = "";
        public const string Error = "Error";
        public const string ErrorLogFile = "ErrorLog.xml";
        public const string ExecuteTaskReflectionException = "ExecuteTaskReflectionException";
        public const string ImportSummary = "ImportSummary";
        public const string IndexProcessingResult = "IndexProcessingResult";
        public const string IsMetadataModifed = "IsMetadataModifed";
        public const string IsMetadataModifedLabel = "Is metadata modifed";
        public const string IsModifed = "IsModifed";
        public const string IsPromotedColumn = "IsPromotedColumn";
        public const string IsReadOnly = "IsReadOnly";
        public const string IsReadOnlyHeader = "Is read only";
        public const string IsSinglePagerDocumentModifed = "IsSinglePagerDocumentModifed";
        public const string IsSinglePagerDocumentModifedLabel = "Is single pager document modifed";
        public const string IsTextContentModifed = "IsTextContentModifed";
        public const string IsTextContentModifedLabel = "Is text content modifed";
        public const string Item = "Item";
        public const string ItemIsModifed = "ItemIsModifed";
        public const string Location = "Location";
        public const string LocationColumn = "LocationColumn";
        public const string MetadataChangeDetails = "MetadataChangeDetails";
        public const string MetadataChangeType = "MetadataChangeType";
        public const string MetadataChangesFileName = "MetadataChanges.xml";
        public const string MetadataColumn = "MetadataColumn";
        public const string MetadataColumns = "MetadataColumns";
        public const string MetadataModifiedItems = "MetadataModifiedItems";
        public const string ModifiedTime = "ModifiedTime";
        public const string ModifiedTimeLabel = "Modified time";
        public const string ModifyUserID = "ModifyUserID";
        public const string ModifyUserIDLabel = "Modify user id";
        public const string MoveProcessErrorStatus = "MoveProcessErrorStatus";
        public const string MoveProcessResult = "MoveProcessResult";
        public const string MoveProcessResultNotAvailable = "MoveProcessResultNotAvailable";
        public const string MsgTemplate007 = "MsgTemplate007";
        public const string NameColumn = "NameColumn";
        public const string Process = "Process";
        public const string ProcessResult = "ProcessResult";
        public const string ProcessStatus = "ProcessStatus";
        public const string ProcessStatusHeader = "Process status";
        public const string ProcessingResultFile = "ProcessingResult.xml";
        public const string ProcessingResultsFile = "ProcessingResults.xml";
        public const string Source = "Source";
        public const string Success = "Success";
        public const string Summary = "Summary";
        public const string TaskExecutionErrorLogXmlFileName = "TaskExecutionErrorLogXml.xml";
        public const string TaskExecutionHasBeenAborted = "TaskExecutionHasBeenAborted";
        public const string TaskResultsFileName = "TaskResults.xml";
        public const string TotalCount = "TotalCount";
        public const string TotalItemsProcessed = "TotalItemsProcessed";
        public const string Value = "Value";
    }
}
