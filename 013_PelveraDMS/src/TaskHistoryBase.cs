/*
 * Keeps the run history of one named task as a keyed DataTable inside a DataSet, built lazily when
 * either TaskHistorySet or TaskHistoryTable is first read. With no file path given, building scans
 * each subfolder of the task's folder under TaskManager.TaskHistoryFolderPath and merges every
 * history XML file it finds. With a path, it reads only that file. SaveHistory writes the whole
 * set back to the given path. UnlockTaskHistory marks every row archived in the per-subfolder
 * files and rewrites them, and Dispose drops the cached set and table so the next property read
 * rebuilds them from disk.
 */
using System;
using System.IO;
using System.Data;
using System.Xml;
using System.Xml.Schema;
using System.Text;
using Pelvera.Common;
using Pelvera.Windows.Application.Logging;

#pragma warning disable 618 //Disable Compiler directive Warning for Obsolete

namespace Pelvera.DMS
{
    #region TaskHistoryBase Class
    /// <summary>
    /// Provides the base implementation for a Task History
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlType("TaskHistoryBase")]
    public class TaskHistoryBase : IDisposable
    {
        #region Fields

        private string _taskType;
        private string _taskName;
        /// <summary>
        /// Null or empty selects the subfolder-scan mode when loading; otherwise this is both the
        /// single file loaded and the file SaveHistory writes.
        /// </summary>
        private string _taskHistoryFilePath;
        /// <summary>
        /// Built together with the table by PrepareTaskHistory; both stay null until first property
        /// access and return to null after Dispose.
        /// </summary>
        private DataSet _taskHistorySet;
        private DataTable _taskHistoryTable;
        #endregion

        #region Properties

        /// <summary>
        /// Getter and Setter for the Task Type
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public string TaskType
        {
            get { return _taskType; }
            set { _taskType = value; }
        }

        /// <summary>
        /// Getter and Setter for the Task Name
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public string TaskName
        {
            get { return _taskName; }
            set { _taskName = value; }
        }

        /// <summary>
        /// Readonly property for Task History Dataset
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public DataSet TaskHistorySet
        {
            get
            {
                // Rebuilding when either field is null keeps the set and table paired. After
                // Dispose the next read reloads from disk, so edits not saved before disposing are
                // gone.
                if (_taskHistorySet == null || _taskHistoryTable == null)
                {
                    this.PrepareTaskHistory();
                }
                return _taskHistorySet;
            }
        }

        /// <summary>
        /// Readonly property for Task History Datatable
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public DataTable TaskHistoryTable
        {
            get
            {
                // Same lazy check as TaskHistorySet, so whichever property is read first builds
                // both.
                if (_taskHistorySet == null || _taskHistoryTable == null)
                {
                    this.PrepareTaskHistory();
                }
                return _taskHistoryTable;
            }
        }
        #endregion

        #region Constructors

        /// <summary>
        /// Intializes a new instance of TaskHistoryBase Class
        /// </summary>
        /// <param name="TaskName">Specify the Task Name</param>
        /// <param name="TaskType">Specify the Task Type</param>
        public TaskHistoryBase(string taskName, string taskType)
        {
            _taskName = taskName;
            _taskType = taskType;
            // A null path makes PrepareTaskHistory merge the subfolder files instead of reading
            // one file.
            _taskHistoryFilePath = null;
        }

        /// <summary>
        /// Initializes a new instance of TaskHistoryBase Class with task history
        /// details
        /// </summary>
        /// <param name="TaskName">Specify the Task Name</param>
        /// <param name="TaskType">Specify the Task Type</param>
        /// <param name="TaskHistoryFilePath">Specify the Task History File Path</param>
        public TaskHistoryBase(string taskName, string taskType, string taskHistoryFilePath)
        {
            _taskName = taskName;
            _taskType = taskType;
            _taskHistoryFilePath = taskHistoryFilePath;
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Returns the default task history file for the specified task name.
        /// </summary>
        /// <param name="taskName">Specify the Task Name</param>
        /// <returns>Returns the default Task History File</returns>
        public static string GetTaskHistoryFile(string taskName)
        {
            // The suffix is concatenated, not path-combined, so for history root R and task "Sync"
            // the result is R\Sync followed directly by DMSConstants.cXML, a sibling of the R\Sync
            // folder that the scan mode reads.
            return (Path.Combine(TaskManager.TaskHistoryFolderPath, taskName) + DMSConstants.cXML);
        }

        /// <summary>
        /// Prepares the Task History for the specified task
        /// </summary>
        private void PrepareTaskHistory()
        {
            //Preparing the Task History
            _taskHistorySet = new DataSet(DMSConstants.TASKHISTORY);
            // Every column maps as an XML attribute, so each row is stored as one element with
            // attribute values, and the reads and writes elsewhere in this class use the same
            // column set.
            _taskHistoryTable = new DataTable(DMSConstants.TASKHISTORY);
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THTASKNAME, typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSOURCE, typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSTARTTIME, typeof(DateTime), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THENDTIME, typeof(DateTime), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSTATUS, typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSTATISTICS, typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THARCHIVED, typeof(bool), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THUNREAD, typeof(bool), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THEXCEPTION, typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSERVERS, typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THRUNNINGSERVER, typeof(string), "", MappingType.Attribute));
            // The key of task name plus start time lets merged loads replace a run already present
            // instead of adding a second row for it.
            _taskHistoryTable.PrimaryKey = new DataColumn[] { _taskHistoryTable.Columns[DMSConstants.THTASKNAME],
                    _taskHistoryTable.Columns[DMSConstants.THSTARTTIME] };
            _taskHistorySet.Tables.Add(_taskHistoryTable);

            // The table is created empty before this branch, so a missing folder, missing file or
            // read failure still leaves callers with a usable, empty keyed table.
            if (string.IsNullOrEmpty(_taskHistoryFilePath))
            {
                try
                {
                    // A scratch table with the same columns but no key receives each file's raw
                    // rows before they are merged into the keyed table.
                    DataSet taskHistorySet = new DataSet(DMSConstants.TASKHISTORY);
                    DataTable taskHistoryTable = new DataTable(DMSConstants.TASKHISTORY);
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THTASKNAME, typeof(string), "", MappingType.Attribute));
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSOURCE, typeof(string), "", MappingType.Attribute));
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSTARTTIME, typeof(DateTime), "", MappingType.Attribute));
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THENDTIME, typeof(DateTime), "", MappingType.Attribute));
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSTATUS, typeof(string), "", MappingType.Attribute));
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSTATISTICS, typeof(string), "", MappingType.Attribute));
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THARCHIVED, typeof(bool), "", MappingType.Attribute));
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THUNREAD, typeof(bool), "", MappingType.Attribute));
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THEXCEPTION, typeof(string), "", MappingType.Attribute));
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSERVERS, typeof(string), "", MappingType.Attribute));
                    taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THRUNNINGSERVER, typeof(string), "", MappingType.Attribute));
                    taskHistorySet.Tables.Add(taskHistoryTable);

                    string taskHistoryFolder = Path.Combine(TaskManager.TaskHistoryFolderPath, _taskName);
                    // A task with no history folder simply yields no rows.
                    if (Directory.Exists(taskHistoryFolder))
                    {
                        //Get the New Task History Structure, for loading OLD Task History
                        String[] taskHistoryDateFolders = Directory.GetDirectories(taskHistoryFolder);
                        // Only immediate subfolders are visited, each expected to hold one history
                        // file. Directory order is not guaranteed, so when two files hold the same
                        // task name and start time, the row loaded last wins.
                        foreach (string taskHistoryDateFolder in taskHistoryDateFolders)
                        {
                            //Check whether Task History File exists
                            string taskHisory = Path.Combine(taskHistoryDateFolder, DMSConstants.XMLFILENAME);
                            // Per-file try: one unreadable file is logged with its path and the
                            // remaining folders still load.
                            try
                            {
                                if (File.Exists(taskHisory))
                                {
                                    //Read the task history
                                    if (File.Exists(taskHisory))
                                        taskHistoryTable.ReadXml(taskHisory);

                                    //Load Task History Data
                                    if (taskHistoryTable != null)
                                    {
                                        // The scratch table is never cleared between folders, so
                                        // each pass reloads earlier rows too; the primary key and
                                        // OverwriteChanges make those repeats overwrite rather
                                        // than duplicate.
                                        using (DataTableReader taskHistoryTableReader = taskHistoryTable.CreateDataReader())
                                        {
                                            if (taskHistoryTableReader != null)
                                                _taskHistoryTable.Load(taskHistoryTableReader, LoadOption.OverwriteChanges);
                                            // Marks the merged rows as unchanged, so they count as
                                            // loaded data rather than pending additions.
                                            _taskHistoryTable.AcceptChanges();
                                        }
                                        taskHistoryTable.Dispose();
                                    }
                                }
                            }
                            catch (Exception wException)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(DMSConstants.PRODUCTNAME, "PrepareTaskHistory", wException.Message, taskHisory);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Reached for failures outside the per-file block, such as listing the
                    // subfolders; these are logged without a file path.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DMSConstants.PRODUCTNAME, "PrepareTaskHistory", ex.Message);
                }
            }
            else
            {
                try
                {
                    if (File.Exists(_taskHistoryFilePath))
                    {
                        // Reads straight into the keyed table; a missing file is skipped silently
                        // and leaves it empty.
                        _taskHistoryTable.ReadXml(_taskHistoryFilePath);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(DMSConstants.PRODUCTNAME, "PrepareTaskHistory", new String[] { DMSConstants.CANNOTLOADFILE, ex.Message });
                }
            }
        }

        /// <summary>
        /// Saves the Task History for the specified task
        /// </summary>
        public void SaveHistory()
        {
            // Runs outside the try and uses the field directly, so the set must already have been
            // built by reading one of the properties, otherwise the exception reaches the caller.
            // It commits pending edits so the saved set is left with only unchanged rows.
            _taskHistorySet.AcceptChanges();
            #region Fix to resolve overwrite issue in XML Format
            // Ensures the per-task folder under the history root exists; the file actually written
            // is _taskHistoryFilePath, whose own directory this step does not create.
            if (!Directory.Exists(Path.Combine(TaskManager.TaskHistoryFolderPath, _taskName)))
                Directory.CreateDirectory(Path.Combine(TaskManager.TaskHistoryFolderPath, _taskName));

            XmlTextWriter writer = null;

            try
            {
                // Creates or overwrites the file in UTF-16. If the path is null or cannot be
                // opened, the constructor throws inside the try and the failure is only logged.
                writer = new XmlTextWriter(_taskHistoryFilePath, Encoding.Unicode);
                _taskHistorySet.WriteXml(writer);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(DMSConstants.PRODUCTNAME, "SaveHistory", ex.Message);
            }
            finally
            {
                // Flushing and closing in finally releases the file handle even when WriteXml
                // fails partway.
                if (writer != null)
                {
                    writer.Flush();
                    writer.Close();
                    writer = null;
                }
            }
            #endregion
        }

        /// <summary>
        /// Unlocks the Selected Task History(Disables Mark As Unread context Menu option on
        /// Tstartup).
        /// </summary>
        public void UnlockTaskHistory()
        {
            // One try covers the whole scan, so an exception in any folder stops processing of the
            // folders after it and is only logged.
            try
            {
                #region Backward Compatibility

                //Preparing the Task History
                DataSet taskHistorySet = new DataSet(DMSConstants.TASKHISTORY);
                // This schema matches the main task history schema, so every stored attribute is
                // read and written back.
                DataTable taskHistoryTable = new DataTable(DMSConstants.TASKHISTORY);
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THTASKNAME, typeof(string), "", MappingType.Attribute));
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSOURCE, typeof(string), "", MappingType.Attribute));
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSTARTTIME, typeof(DateTime), "", MappingType.Attribute));
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THENDTIME, typeof(DateTime), "", MappingType.Attribute));
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSTATUS, typeof(string), "", MappingType.Attribute));
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSTATISTICS, typeof(string), "", MappingType.Attribute));
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THARCHIVED, typeof(bool), "", MappingType.Attribute));
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THUNREAD, typeof(bool), "", MappingType.Attribute));
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THEXCEPTION, typeof(string), "", MappingType.Attribute));
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THSERVERS, typeof(string), "", MappingType.Attribute));
                taskHistoryTable.Columns.Add(new DataColumn(DMSConstants.THRUNNINGSERVER, typeof(string), "", MappingType.Attribute));
                taskHistorySet.Tables.Add(taskHistoryTable);

                // Uses the same task folder layout that PrepareTaskHistory scans.
                string taskHistoryFolder = Path.Combine(TaskManager.TaskHistoryFolderPath, _taskName);
                if (Directory.Exists(taskHistoryFolder))
                {
                    //Get the New Task History Structure, for loading OLD Task History
                    String[] taskHistoryDateFolders = Directory.GetDirectories(taskHistoryFolder);
                    foreach (string taskHistoryDateFolder in taskHistoryDateFolders)
                    {
                        //Check whether Task History File exists
                        string taskHisory = Path.Combine(taskHistoryDateFolder, DMSConstants.XMLFILENAME);
                        if (File.Exists(taskHisory))
                        {
                            //Read the task history
                            if (File.Exists(taskHisory))
                                taskHistoryTable.ReadXml(taskHisory);
                            if (taskHistoryTable != null)
                            {
                                // Sets the archived flag on every row in the file, whatever its
                                // current value.
                                foreach (DataRow taskHistoryRow in taskHistoryTable.Rows)
                                {
                                    taskHistoryRow[DMSConstants.THARCHIVED] = true;
                                    taskHistoryRow.AcceptChanges();
                                }
                                taskHistoryTable.AcceptChanges();
                                taskHistorySet.AcceptChanges();

                                // Rewrites the same file in place in UTF-16 with the updated rows.
                                using (XmlTextWriter writer = new XmlTextWriter(taskHisory, Encoding.Unicode))
                                {
                                    taskHistorySet.WriteXml(writer);
                                    writer.Flush();
                                    writer.Close();
                                }

                                // Clearing here keeps each file's rows from being written into the
                                // next folder's file. The cached _taskHistoryTable is not touched,
                                // so it keeps its old archived values until it is rebuilt.
                                taskHistoryTable.Clear();
                            }
                        }
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(DMSConstants.PRODUCTNAME, "UnlockTaskHistory", ex.Message);
            }
        }

        /// <summary>
        /// Releases all the resources used TaskHistory Instance 
        /// </summary>
        #region IDisposable Members
        public void Dispose()
        {
            // Setting both fields to null lets the lazy properties rebuild from disk if the
            // instance is used again after disposal.
            try
            {
                if (_taskHistoryTable != null)
                {
                    _taskHistoryTable.Dispose();
                    _taskHistoryTable = null;
                }
                if (_taskHistorySet != null)
                {
                    _taskHistorySet.Dispose();
                    _taskHistorySet = null;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(DMSConstants.PRODUCTNAME, "Dispose", ex.Message);
            }
        }
        #endregion
        #endregion
    }
    #endregion
}
