using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;

namespace Pelvera.DMS
{
    /// <summary>
    /// The folders the program keeps its tasks, histories, settings and logs in, and the history
    /// of every task run (<see cref="TaskHistoryTable"/>, kept in the history folder).
    /// </summary>
    public class TaskManager
    {
        /// <summary>The history column that names a run's history folder.</summary>
        public const string TASK_ID_COLUMN_NAME = Constants.HistoryPath;
        public const string ArgumentQuotationMark = "\"";
        public const string InvalidFileNameChars = "\\ / : * ? \" < > |";

        /// <summary>Why the data folders could not be read; empty when they could.</summary>
        public static string DataRetrieveError => Pelvera.XPlica.TaskManagerBase.DataRetrieveError;

        /// <summary>Raised by <see cref="OnProcessStatusUpdate"/> with the status text.</summary>
        public static event EventHandler<string> ProcessStatusUpdate;

        // The program keeps one data folder, which the product configuration can move.
        public static string ProgramFilesPath => Pelvera.XPlica.TaskManagerBase.ProgramFilesPath;
        public static string CommonAppDataPath => Pelvera.XPlica.TaskManagerBase.CommonAppDataPath;
        public static string CommonUserDataPath => Pelvera.XPlica.TaskManagerBase.CommonUserDataPath;
        public static string LogFolderPath => Pelvera.XPlica.TaskManagerBase.LogFolderPath;

        /// <summary>Ends with a separator: callers add file names to it.</summary>
        public static string ConfigFolderPath => Path.Combine(CommonUserDataPath, "Config") + Path.DirectorySeparatorChar;
        public static string TasksFolderPath => Path.Combine(CommonUserDataPath, "Tasks");
        public static string TaskHistoryFolderPath => Path.Combine(CommonUserDataPath, "History");
        public static string BackupFolderPath => Path.Combine(CommonUserDataPath, "Backup");
        public static string CategoryFilePath => ConfigFolderPath + "Categories.xml";
        static string HistoryFile => Path.Combine(TaskHistoryFolderPath, Constants.HISTORY_XML);

        /// <summary>Reads the data folder setting again, after it was changed.</summary>
        public static void RefreshConfigurationData()
        {
            Pelvera.XPlica.TaskManagerBase.RefreshConfigurationData();
        }

        public static void OnProcessStatusUpdate(string status)
        {
            ProcessStatusUpdate?.Invoke(null, status);
        }

        /// <summary>Whether a task of this name has a definition file in the tasks folder.</summary>
        public static bool IsTaskExists(string taskName)
        {
            return File.Exists(Path.Combine(TasksFolderPath, taskName) + Constants.DEFINITION_FILE_EXTENSION);
        }

        public static bool IsValidFileName(string name)
        {
            return !string.IsNullOrWhiteSpace(name) && name.IndexOfAny(Path.GetInvalidFileNameChars()) < 0
                && name.IndexOfAny(new[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' }) < 0;
        }

        /// <summary>
        /// Deletes a run's history folder with all it holds. Returns whether the folder is gone;
        /// with <paramref name="showMessage"/> a failure is also shown to the user.
        /// </summary>
        public static bool DeleteTaskHistoryFolder(string folderPath, bool showMessage)
        {
            try
            {
                if (Directory.Exists(folderPath))
                {
                    Directory.Delete(folderPath, true);
                }
                return true;
            }
            catch (Exception ex)
            {
                if (showMessage)
                {
                    System.Windows.Forms.MessageBox.Show(ex.Message, Constants.ModuleName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }
                return false;
            }
        }

        /// <summary>Removes a run from the history and saves the history.</summary>
        public static void DeleteTaskHistory(string taskName, DateTime runDate, DataTable taskHistoryTable, DataRow row)
        {
            taskHistoryTable.Rows.Remove(row);
            Directory.CreateDirectory(TaskHistoryFolderPath);
            using (var writer = new XmlTextWriter(HistoryFile, Encoding.Unicode))
            {
                (taskHistoryTable.DataSet ?? new DataSet(Constants.HistoryDetails)).WriteXml(writer);
            }
        }

        /// <summary>
        /// Counts the items of an activity file that failed or were not processed. False when the
        /// file cannot be read.
        /// </summary>
        public static bool IsActivityErrorsAndUnProcessedItems(string activityFile, out long count)
        {
            count = 0;
            try
            {
                var activity = new DataSet();
                activity.ReadXml(activityFile);
                count = activity.Tables.Cast<DataTable>().SelectMany(t => t.Rows.Cast<DataRow>())
                    .Count(r => r.Table.Columns.Contains(Constants.Status) && !string.Equals(r[Constants.Status].ToString(), "Success", StringComparison.OrdinalIgnoreCase));
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        DataSet _dataset;

        /// <summary>The history of every task run, read from the history folder.</summary>
        public DataSet Dataset
        {
            get
            {
                if (_dataset == null)
                {
                    _dataset = new DataSet(Constants.HistoryDetails);
                    var table = new DataTable(Constants.HistoryDetails);
                    table.Columns.Add(new DataColumn(Constants.Name, typeof(string), "", MappingType.Attribute));
                    table.Columns.Add(new DataColumn(Constants.Type, typeof(string), "", MappingType.Attribute));
                    table.Columns.Add(new DataColumn(Constants.StartDateTime, typeof(DateTime), "", MappingType.Attribute));
                    table.Columns.Add(new DataColumn(Constants.EndDateTime, typeof(DateTime), "", MappingType.Attribute));
                    table.Columns.Add(new DataColumn(Constants.Status, typeof(string), "", MappingType.Attribute));
                    table.Columns.Add(new DataColumn(Constants.HistoryPath, typeof(string), "", MappingType.Attribute));
                    _dataset.Tables.Add(table);
                    if (File.Exists(HistoryFile))
                    {
                        _dataset.ReadXml(HistoryFile);
                    }
                }
                return _dataset;
            }
        }

        public DataTable TaskHistoryTable => Dataset.Tables[Constants.HistoryDetails];
    }
}
