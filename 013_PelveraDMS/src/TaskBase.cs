/*
 * Base for named tasks that keep their settings as an XML DataSet on disk, with a schedule
 * settings object and a run history in a separate XML file. The constructor loads the schedule
 * settings, builds the details table and then calls the derived GenerateStructure. Read and Save
 * move the DataSet to and from TaskSettingsFile, and RetrieveTaskDetailsFromDataSet copies the
 * details row back into the fields. PrepareTaskHistory builds the history set lazily, rebuilds it
 * whenever HistoryPath is set, and SaveHistory writes it. Statistics getters read from
 * ProductStatisticsManager, and every settings file path is derived from TaskSettingsFolderPath.
 */
using System;
using System.Data;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Usage;
using QuanoVex;
using System.Windows.Forms;

namespace Pelvera.DMS
{
    public abstract class TaskBase
    {


        /// <summary>
        /// Task definition set that Read fills and Save writes; it starts with the details table
        /// and also holds any tables GenerateStructure adds.
        /// </summary>
        DataSet m_Dataset;
        /// <summary>
        /// Details table whose column order is fixed by the constructor; Save fills its single row
        /// by column index.
        /// </summary>
        DataTable _taskDetailsTable;
        /// <summary>
        /// Set only by PrepareTaskHistory, and SaveHistory writes to it, so it stays null until the
        /// history has been prepared.
        /// </summary>
        string _taskHistoryFilePath;
        DataSet _taskHistorySet;
        DataTable _taskHistoryTable;

        private string m_TaskType;
        private string m_TaskName;
        private string _categoryName = string.Empty;
        private string _description = string.Empty;
        /// <summary>
        /// Folder that holds the history file when set; when null or empty, PrepareTaskHistory uses
        /// the history folder from TaskManager instead.
        /// </summary>
        [XmlIgnore]
        private string _historyPath;
        private string _validationLastRun = string.Empty;
        [XmlIgnore]
        private string _source;
        private string _sourceTotalSize = string.Empty;
        [XmlIgnore]
        private bool _createdThroughReimportFeature;
        /// <summary>
        /// Reassigned from LoadScheduleSettings in the constructor and in Read, so callers should
        /// read ScheduleSettings again after Read rather than keep an earlier reference.
        /// </summary>
        private ScheduleTaskSettings _scheduleSettings;
        protected string m_FieldName;
        private bool _IsRunRequires;
        private bool _IsScheduleTask;
        protected DataRow m_DetailsRow;
        /// <summary>
        /// Custom settings location; while it is null, TaskSettingsPath falls back to the shared
        /// tasks folder.
        /// </summary>
        private string _taskSettingsPath;

        /// <summary>
        /// Called from the base constructor after the details table is added, so overrides run
        /// before the derived constructor body and must not rely on state that body sets; they can
        /// add their own tables to Dataset.
        /// </summary>
        public abstract void GenerateStructure();

        public string TaskType
        {
            get { return m_TaskType; }
            set { m_TaskType = value; }
        }

        public string TaskName
        {
            get { return m_TaskName; }
            set { m_TaskName = value; }
        }

        [XmlAttribute]
        public bool CreatedThroughReimportFeature
        {
            get { return _createdThroughReimportFeature; }
            set { _createdThroughReimportFeature = value; }
        }

        [XmlAttribute]
        public string SourceTaskName
        {
            get { return _source; }
            set { _source = value; }
        }

        /// <summary>
        /// Category name attribute
        /// </summary>
        [XmlAttribute]
        public string CategoryName
        {
            get { return _categoryName; }
            set { _categoryName = value; }
        }

        /// <summary>
        /// Description attribute
        /// </summary>
        [XmlAttribute]
        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }

        /// <summary>
        /// Validation last run attribute
        /// </summary>
        [XmlAttribute]
        public string ValidationLastRun
        {
            get { return _validationLastRun; }
            set { _validationLastRun = value; }
        }

        [XmlAttribute]
        public string SourceTotalSize
        {
            get { return _sourceTotalSize; }
            set { _sourceTotalSize = value; }
        }

        [XmlAttribute]
        public bool IsRunRequires
        {
            get { return _IsRunRequires; }
            set { _IsRunRequires = value; }
        }

        [XmlAttribute]
        public bool IsScheduleTask
        {
            get { return _IsScheduleTask; }
            set { _IsScheduleTask = value; }
        }

        /// <summary>
        /// Setting this rebuilds the history set and table from the file under the new path, so
        /// any rows not yet saved are dropped. Set it before reading history, not after.
        /// </summary>
        [XmlIgnore]
        public string HistoryPath
        {
            get { return _historyPath; }
            set
            {
                _historyPath = value;
                // After this rebuild, a later SaveHistory also writes into the new folder.
                PrepareTaskHistory();
            }
        }

        #region Additional properties (Statistics)

        [XmlIgnore]
        public string CreatedOn
        {
            get
            {
                try
                {
                    // Builds the path from the shared tasks folder rather than TaskSettingsFile,
                    // so a custom TaskSettingsPath is not used here; any error is logged and the
                    // unknown string is returned instead.
                    DateTime createdOn = Directory.GetCreationTime(GetTaskSettingsFile(m_TaskName));
                    return createdOn.ToString();
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.GetCreationTimeError,
                        ex.Message);
                    return Constants.UnKnowString;
                }
            }
        }

        [XmlIgnore]
        public string LastModified
        {
            get
            {
                try
                {
                    DateTime lastModified = Directory.GetLastWriteTime(GetTaskSettingsFile(m_TaskName));
                    // Uses the same path rule as CreatedOn; ToString formats the date with the
                    // current culture.
                    return lastModified.ToString();
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.GetLastWriteTimeError,
                        ex.Message);
                    return Constants.UnKnowString;
                }
            }
        }

        [XmlIgnore]
        public string TotalDataTransferred
        {
            get
            {
                try
                {
                    // Loads the statistics by passing the task name and the CreatedOn text, which
                    // is the unknown string if CreatedOn failed.
                    ProductStatisticsManager.Read(TaskName, CreatedOn);
                    return ProductStatisticsManager.TotalDataTransferred;
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.GetTotalDataTransferrError,
                        ex.Message);
                }
                // A failure gives an empty string here, not the unknown string that CreatedOn and
                // LastModified return.
                return "";
            }
        }

        [XmlIgnore]
        public string TotalItemsProcessed
        {
            get
            {
                try
                {
                    // Reloads the statistics just as TotalDataTransferred does, so each of these
                    // two getters performs its own read.
                    ProductStatisticsManager.Read(TaskName, CreatedOn);
                    return ProductStatisticsManager.TotalItemProcessed;
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.GetTotalItemsProcessedError,
                        ex.Message);
                }
                return "";
            }
        }

        [XmlIgnore]
        public string TotalFilesProcessed
        {
            get
            {
                try
                {
                    // Does not call Read, so the value is whatever the last Read loaded; read
                    // TotalDataTransferred or TotalItemsProcessed first to get this task's
                    // figures.
                    return ProductStatisticsManager.TotalFilesProcessed;
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.GetTotalFilesProcessedError,
                        ex.Message);
                }
                return "";
            }
        }

        [XmlIgnore]
        public string TotalFoldersProcessed
        {
            get
            {
                try
                {
                    return ProductStatisticsManager.TotalFoldersProcessed;
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.GetTotalFoldersProcessedError,
                        ex.Message);
                }
                return "";
            }
        }

        [XmlIgnore]
        public string ProductTotalDataTransferred
        {
            get
            {
                try
                {
                    // The product totals also come from the last loaded statistics and are not
                    // read again here.
                    return ProductStatisticsManager.ProductTotalDataTransferred;
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.GetProductTotalDataTransferrError,
                        ex.Message);
                }
                return "";
            }
        }

        [XmlIgnore]
        public string ProductTotalItemsProcessed
        {
            get
            {
                try
                {
                    return ProductStatisticsManager.ProductTotalItemsProceeded;
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.GetProductTotalItemsProcessedError,
                        ex.Message);
                }
                return "";
            }
        }

        [XmlIgnore]
        public string ProductTotalFilesProcessed
        {
            get
            {
                try
                {
                    return ProductStatisticsManager.ProductTotalFilesProcessed;
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.GetProductTotalFilesProcessedError,
                        ex.Message);
                }
                return "";
            }
        }

        [XmlIgnore]
        public string ProductTotalFoldersProcessed
        {
            get
            {
                try
                {
                    return ProductStatisticsManager.ProductTotalFoldersProceeded;
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.GetProductTotalFoldersProcessedError,
                        ex.Message);
                }
                return "";
            }
        }

        #endregion

        #region Task History Properties

        [XmlIgnore]
        public DataSet TaskHistorySet
        {
            // Builds the history set the first time it is used, with the runs already in the
            // history file.
            get
            {
                if (_taskHistorySet == null || _taskHistoryTable == null)
                {
                    PrepareTaskHistory();
                }

                return _taskHistorySet;
            }
        }

        [XmlIgnore]
        public DataTable TaskHistoryTable
        {
            get
            {
                // Follows the same lazy rule as TaskHistorySet, so either getter can be used
                // first; both return objects from the same preparation.
                if (_taskHistorySet == null || _taskHistoryTable == null)
                {
                    PrepareTaskHistory();
                }
                return _taskHistoryTable;
            }
        }

        #endregion

        #region Public Properties

        public DataSet Dataset
        {
            get { return m_Dataset; }
        }

        public ScheduleTaskSettings ScheduleSettings
        {
            get { return _scheduleSettings; }
        }
        #endregion

        #region Constructors

        /// <summary>
        /// Order matters here: schedule settings load first, the details table is added to Dataset
        /// next, and GenerateStructure runs last so it can already see that table.
        /// </summary>
        public TaskBase(string taskName, string taskType)
        {
            m_TaskName = taskName;
            m_TaskType = taskType;
            // This default holds until Read and RetrieveTaskDetailsFromDataSet replace it with the
            // value from the details row.
            _source = Constants.DefaultSourceTaskName;


            _scheduleSettings = new ScheduleTaskSettings();
            _scheduleSettings.ScheduleTaskName = taskName;
            _scheduleSettings = _scheduleSettings.LoadScheduleSettings(taskName);
            // The description is set after loading, so the loaded settings get this value whatever
            // the stored file held.
            _scheduleSettings.ScheduleTaskDescription = Constants.ScheduleTaskDescription;

            m_Dataset = new DataSet(Constants.TaskDefinition);
            _taskDetailsTable = new DataTable(Constants.TaskDetails);
            // Save fills the row by positions 0 to 9, so adding or reordering columns here needs
            // the same change there. MappingType.Attribute writes each value as an XML attribute
            // of the details element.
            _taskDetailsTable.Columns.Add(new DataColumn(Constants.Name, typeof(string), "",
                MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn(Constants.Type, typeof(string), "",
                MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn(Constants.SourceTaskName, typeof(string), "",
                MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn(Constants.CreatedThroughReimportFeature, typeof(bool), "",
                MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn(Constants.CategoryName, typeof(string), "",
                MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn(Constants.Description, typeof(string), "",
                MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn(Constants.ValidationLastRun, typeof(string), "",
                MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn(Constants.IsRunRequired, typeof(bool), "",
                MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn(Constants.SourceTotalSize, typeof(string), "",
                MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn(Constants.IsSchedule, typeof(bool), "",
                MappingType.Attribute));
            m_Dataset.Tables.Add(_taskDetailsTable);

            GenerateStructure();
        }

        #endregion

        #region TaskSettingsPath

        public string TaskSettingsPath
        {
            get
            {
                // Any non-null value overrides the shared folder, even an empty string.
                if (_taskSettingsPath != null)
                    return _taskSettingsPath;
                return TaskManager.TasksFolderPath;
            }
            set { _taskSettingsPath = value; }
        }

        public string TaskSettingsFolderPath
        {
            get
            {
                // A custom path is used as the task folder itself; only the shared folder gets the
                // task name appended. For example, shared folder C:\Tasks and task Alpha with no
                // custom path give C:\Tasks\Alpha. A custom path equal to the shared folder counts
                // as not custom.
                if (TaskManager.TasksFolderPath != TaskSettingsPath)
                    return TaskSettingsPath;
                return TaskSettingsPath + "\\" + m_TaskName;
            }
        }

        /// <summary>
        /// The extension string is appended straight to the folder path, with no separator added
        /// here; every file property below follows the same rule.
        /// </summary>
        public string TaskSettingsFile => TaskSettingsFolderPath + Constants.DEFINITION_FILE_EXTENSION;

        public string PermissionMappingSettingsFile => TaskSettingsFolderPath + Constants.PERMISSION_FILE_EXTENSION;
        public string ScheduleTaskSettingsFile => TaskSettingsFolderPath + Constants.SCHEDULETASK_FILE_EXTENSION;
        public string TaskSettingsCSVFile => TaskSettingsFolderPath + Constants.CSV_FILE_EXTENSION;
        #endregion

        #region Reimport,Activity,ErrorActivity,ProcessedItmes,SkippedItems filefolder

        public string TaskSettingsReimportCSVFile
        {
            get { return TaskSettingsFolderPath + Constants.Reimport_CSV_FILE_EXTENSION; }
        }

        public string TaskSettingsErrorItemsToFixOnReimportCSVFile
        {
            get { return TaskSettingsFolderPath + Constants.RerunError_CSV_FILE_EXTENSION; }
        }

        /// <summary>
        /// Uses the same suffix as TaskSettingsReimportCSVFile, so both properties return the same
        /// path.
        /// </summary>
        public string TaskSettingReimportXMLFile => TaskSettingsFolderPath + Constants.Reimport_CSV_FILE_EXTENSION;
        public string TaskSettingReimportActivityFile => TaskSettingsFolderPath + Constants.Reimport_Activity_EXTENSION;
        public string TaskSettingReimportErrorActivityFile => TaskSettingsFolderPath + Constants.Reimport_ErrorActivity_EXTENSION;
        public string TaskSettingsProcessedItemsFile => TaskSettingsFolderPath + Constants.Processeditems_FILE_EXTENSION;
        #endregion

        /// <summary>
        /// Reloads the schedule settings, then reads TaskSettingsFile into Dataset. ReadXml adds
        /// rows to the existing tables without clearing them, and its exceptions reach the caller.
        /// Copying values into the fields is left to RetrieveTaskDetailsFromDataSet.
        /// </summary>
        public virtual bool Read()
        {
            _scheduleSettings.ScheduleTaskName = m_TaskName;
            _scheduleSettings = _scheduleSettings.LoadScheduleSettings(m_TaskName);
            m_Dataset.ReadXml(TaskSettingsFile);



            return true;
        }

        /// <summary>
        /// Optionally saves the schedule, rebuilds the single details row from the properties and
        /// writes Dataset to TaskSettingsFile. Errors are logged, not thrown, and every path
        /// returns true, so the result does not report a failure.
        /// </summary>
        public virtual bool Save(bool includeSvaeScheduleTask)
        {
            try
            {
                if (includeSvaeScheduleTask)
                {
                    // get schedule settings

                    if (string.IsNullOrEmpty(_scheduleSettings.Password) && !string.IsNullOrEmpty(_scheduleSettings.UserName))
                    {
                        // A blank stored password is filled from the credential saved for the user
                        // name; a credential without a password leaves it blank.
                        var userCredentials = ProfileManagerBase.GetNetworkCredential((_scheduleSettings.UserName));
                        if (userCredentials != null && !string.IsNullOrEmpty((userCredentials).Password))
                        {
                            _scheduleSettings.Password = userCredentials.Password;
                        }
                    }

                    _scheduleSettings.ScheduleTaskName = m_TaskName;
                    var scheduleTaskErrorMessage = string.Empty;

                    // The schedule is saved only when it is enabled; otherwise the error message
                    // stays empty and no message box appears.
                    if (_scheduleSettings.EnableSchedule)
                    {
                        _scheduleSettings.SaveSettings(ref scheduleTaskErrorMessage);
                    }

                    if (!string.IsNullOrEmpty(scheduleTaskErrorMessage))
                    {
                        // The user sees the error, but Save carries on and still writes the task
                        // file.
                        MessageBox.Show(Constants.SCHEDULE_TASK_ERROR + scheduleTaskErrorMessage, Product.ShortName,
                            MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }

                if (_taskDetailsTable != null)
                {
                    // Clearing first leaves exactly one details row, whatever Read loaded earlier.
                    _taskDetailsTable.Rows.Clear();
                    var dataRow = _taskDetailsTable.NewRow();
                    // These indexes follow the constructor's column order: 0 is Name, 1 is Type, 2
                    // is SourceTaskName, and so on up to 9, IsSchedule.
                    dataRow[0] = TaskName;
                    dataRow[1] = TaskType;
                    dataRow[2] = SourceTaskName;
                    dataRow[3] = CreatedThroughReimportFeature;
                    dataRow[4] = CategoryName;
                    dataRow[5] = Description;
                    dataRow[6] = ValidationLastRun;
                    dataRow[7] = IsRunRequires;
                    dataRow[8] = SourceTotalSize;
                    dataRow[9] = IsScheduleTask;
                    _taskDetailsTable.Rows.Add(dataRow);
                    _taskDetailsTable.AcceptChanges();
                }

                // Commits pending changes in every table, including those added by
                // GenerateStructure, before the set is written.
                m_Dataset.AcceptChanges();

                // Creates the task folder that the settings file path is built from; the writer
                // below creates the file itself.
                if (!Directory.Exists(TaskSettingsFolderPath))
                {
                    Directory.CreateDirectory(TaskSettingsFolderPath);
                }


                XmlTextWriter xmlWriter = null;
                try
                {
                    // Writes UTF-16 text. If opening the file fails, the catch skips the schedule
                    // file below as well.
                    xmlWriter = new XmlTextWriter(TaskSettingsFile, System.Text.Encoding.Unicode);
                    m_Dataset.WriteXml(xmlWriter);
                    
                    // The schedule file is written or deleted here according to EnableSchedule,
                    // even when includeSvaeScheduleTask is false.
                    SerializeScheduleTaskSettings(ScheduleTaskSettingsFile);
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.SaveFileError, ex.Message);
                }
                finally
                {
                    // Flush and Close run even after a write error, which releases the file
                    // handle.
                    if (xmlWriter != null)
                    {
                        xmlWriter.Flush();
                        xmlWriter.Close();
                        xmlWriter = null;
                    }
                }

            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.SaveFileError, ex.Message);
            }
            return true;
        }

        /// <summary>
        /// Copies the first details row back into the fields and leaves them unchanged when there
        /// is no table or no row. TaskName is not taken from the row.
        /// </summary>
        protected void RetrieveTaskDetailsFromDataSet()
        {
            if (_taskDetailsTable != null)
            {
                DataRow row = null;
                if (_taskDetailsTable.Rows.Count > 0)
                    row = _taskDetailsTable.Rows[0];
                if (row != null)
                {
                    m_TaskType = row[Constants.Type].ToString();
                    _source = row[Constants.SourceTaskName].ToString();
                    // bool.Parse throws on an empty or non-boolean value, unlike the TryParse
                    // fields below, and nothing here catches that exception.
                    _createdThroughReimportFeature = bool.Parse(row[Constants.CreatedThroughReimportFeature].ToString());
                    // A missing attribute reads as DBNull, whose ToString is empty, so it ends up
                    // as an empty string.
                    _categoryName = row[Constants.CategoryName] != null &&
                                    !string.IsNullOrEmpty(row[Constants.CategoryName].ToString())
                        ? row[Constants.CategoryName].ToString()
                        : "";
                    _description = row[Constants.Description] != null &&
                                   !string.IsNullOrEmpty(row[Constants.Description].ToString())
                        ? row[Constants.Description].ToString()
                        : "";
                    _validationLastRun = row[Constants.ValidationLastRun] != null &&
                                         !string.IsNullOrEmpty(row[Constants.ValidationLastRun].ToString())
                        ? row[Constants.ValidationLastRun].ToString()
                        : "";
                    // A missing or unparsable value defaults to true. For example, "false" parses
                    // and stays false, while an empty value or "yes" yields true, even though
                    // TryParse has already written false into the field before the choice.
                    _IsRunRequires = (row[Constants.IsRunRequired] != null &&
                                     !string.IsNullOrEmpty(row[Constants.IsRunRequired].ToString()) &&
                                     bool.TryParse(row[Constants.IsRunRequired].ToString(), out _IsRunRequires))
                        ? _IsRunRequires
                        : true;
                    _sourceTotalSize = row[Constants.SourceTotalSize] != null &&
                                       !string.IsNullOrEmpty(row[Constants.SourceTotalSize].ToString())
                        ? row[Constants.SourceTotalSize].ToString()
                        : "";
                    _IsScheduleTask = (row[Constants.IsSchedule] != null &&
                                     !string.IsNullOrEmpty(row[Constants.IsSchedule].ToString()) &&
                                     bool.TryParse(row[Constants.IsSchedule].ToString(), out _IsScheduleTask))
                        ? _IsScheduleTask
                        : true;
                }
            }
        }

        /// <summary>
        /// Writes the schedule settings as XML when scheduling is enabled and deletes the file when
        /// it is not, so whether the file exists follows EnableSchedule. Failures are logged with
        /// their stack trace and not thrown.
        /// </summary>
        protected void SerializeScheduleTaskSettings(string absoluteFilePath)
        {
            if (ScheduleSettings.EnableSchedule)
            {
                try
                {
                    // Truncate empties an existing file, so no longer old content is left behind
                    // after the new XML.
                    using (
                        FileStream fs = new FileStream(absoluteFilePath,
                            File.Exists(absoluteFilePath) ? FileMode.Truncate : FileMode.Create))
                    {
                        XmlSerializer serializer = new XmlSerializer(typeof(ScheduleTaskSettings));
                        serializer.Serialize(fs, _scheduleSettings);
                        fs.Close();
                    }
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.SerializationError,
                        new object[] { Constants.SerializeFileError, ex.Message, ex.StackTrace });
                }
            }
            else
            {
                try
                {
                    if (File.Exists(absoluteFilePath))
                        File.Delete(absoluteFilePath);
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.SerializationError,
                        new object[] { Constants.DeleteFileError, ex.Message, ex.StackTrace });
                }
            }
        }

        #region Static definition

        /// <summary>
        /// Gives the definition file path under the shared tasks folder; it matches
        /// TaskSettingsFile only when no custom path is set.
        /// </summary>
        public static string GetTaskSettingsFile(string taskName)
        {
            return Path.Combine(TaskManager.TasksFolderPath, taskName) + Constants.DEFINITION_FILE_EXTENSION;
        }

        public static string GetTaskSettingsFile(string taskName, string taskSettingsPath)
        {
            // A custom folder holds a file with a fixed name, so the task name is not used in that
            // case.
            if (TaskManager.TasksFolderPath != taskSettingsPath)
                return Path.Combine(taskSettingsPath, Constants.TASKNAME_XML);

            return GetTaskSettingsFile(taskName);
        }

        public static string GetTaskHistoryFile(string taskName)
        {
            // PrepareTaskHistory and SaveHistory use a different file, HISTORY_XML in the chosen
            // folder, rather than this path.
            return Path.Combine(TaskManager.TaskHistoryFolderPath, taskName) + Constants.HISTORY_FILE_EXTENSION;
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Creates the history tables, picks the history file and reads the runs already saved in
        /// it, so a save keeps them. Without a history path, the file is the shared history file.
        /// </summary>
        void PrepareTaskHistory()
        {
            _taskHistorySet = new DataSet(Constants.HistoryDetails);
            _taskHistoryTable = new DataTable(Constants.HistoryDetails);

            _taskHistoryTable.Columns.Add(new DataColumn(Constants.Name, typeof(string), "",
               MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(Constants.Type, typeof(string), "",
                MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(Constants.StartDateTime, typeof(DateTime), "",
                MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(Constants.EndDateTime, typeof(DateTime), "",
                MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(Constants.Status, typeof(string), "",
                MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(Constants.HistoryPath, typeof(string), "",
                MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(Constants.IsMigrationType, typeof(bool), "",
                MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(Constants.IsReimportType, typeof(bool), "",
                MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(Constants.ReimportTaskId, typeof(string), "",
                MappingType.Attribute));
            // The pair of Name and StartDateTime identifies a run, so adding a second row with the
            // same pair throws a ConstraintException.
            _taskHistoryTable.PrimaryKey = new DataColumn[]
            {
                _taskHistoryTable.Columns[Constants.Name],
                _taskHistoryTable.Columns[Constants.StartDateTime]
            };
            _taskHistorySet.Tables.Add(_taskHistoryTable);

            _taskHistoryFilePath = string.IsNullOrEmpty(_historyPath)
                ? Path.Combine(TaskManager.TaskHistoryFolderPath, Constants.HISTORY_XML)
                : Path.Combine(_historyPath, Constants.HISTORY_XML);
            // A missing file leaves the tables empty. ReadXml errors are not caught here, so they
            // reach the caller, which may be a property getter.
            if (File.Exists(_taskHistoryFilePath))
            {
                _taskHistorySet.ReadXml(_taskHistoryFilePath);
            }
        }

        /// <summary>
        /// Requires PrepareTaskHistory to have run, through HistoryPath or either history getter;
        /// otherwise the set is null and AcceptChanges throws outside the try block.
        /// </summary>
        public void SaveHistory()
        {

            _taskHistorySet.AcceptChanges();

            // This folder is named after the task under the history root, while the file written
            // below is HISTORY_XML in the folder PrepareTaskHistory chose, so the two paths need
            // not match.
            if (!Directory.Exists(Path.Combine(TaskManager.TaskHistoryFolderPath, m_TaskName)))
            {
                Directory.CreateDirectory(Path.Combine(TaskManager.TaskHistoryFolderPath, m_TaskName));
            }

            XmlTextWriter xmlWriter = null;
            try
            {
                // Overwrites the whole history file with every row in the set, including the rows
                // read from it during preparation.
                xmlWriter = new XmlTextWriter(_taskHistoryFilePath, System.Text.Encoding.Unicode);
                _taskHistorySet.WriteXml(xmlWriter);

            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Constants.LogFileName, Constants.SaveHistoryError, ex.Message);
            }
            finally
            {
                if (xmlWriter != null)
                {
                    xmlWriter.Flush();
                    xmlWriter.Close();
                    xmlWriter = null;
                }
            }
        }
        #endregion
    }
}
