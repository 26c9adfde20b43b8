/*
 * Writes activity rows to a CSV log file in a given folder, opening the file lazily on the first
 * WriteActivity call. OpenFile creates the folder if needed, creates the file in UTF-8,
 * overwriting any existing one, and writes a header row. WriteActivity adds a timestamped row
 * under a lock and flushes after each line. Dispose releases the writer and resets it to null, so
 * a later WriteActivity opens the file again; errors are logged instead of thrown.
 */
using System;
using System.Text;

namespace Pelvera.DocKIT.Core
{
    public class StartupActivityTracker
    {
        public const string STARTUP_ACTIVITY_TRACKER_LOGFILE_NAME = "ActivityTrackerLogFile.csv";
        private readonly string _directoryPath;

        /// <summary>
        /// Null until the first successful OpenFile and again after Dispose; a null writer is what
        /// makes WriteActivity call OpenFile.
        /// </summary>
        private System.IO.StreamWriter _logFileStreamWriter;
        /// <summary>
        /// Lets only one WriteActivity call at a time run the open check and write a row, so rows
        /// from different threads don't interleave.
        /// </summary>
        private object _lockObj = new object();
        public StartupActivityTracker(string logFolderPath)
        {
            _directoryPath = logFolderPath;
        }

        /// <summary>
        /// Returns false instead of throwing, so WriteActivity can treat a failed open like blank
        /// input and stop.
        /// </summary>
        private bool OpenFile()
        {
            bool result = true;
            try
            {
                if (!System.IO.Directory.Exists(_directoryPath))
                {
                    System.IO.Directory.CreateDirectory(_directoryPath);
                }
                // append is false, so every open truncates an existing log, including a reopen
                // after Dispose.
                _logFileStreamWriter = new System.IO.StreamWriter(string.Format(Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_78, _directoryPath, DocKIT.Core.StartupActivityTracker.STARTUP_ACTIVITY_TRACKER_LOGFILE_NAME), false, System.Text.Encoding.UTF8);
                var logHeader = string.Format(Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_79, Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_80, Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_81, Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_82, Resources.Views.Popup.AssociateRule.ms_cer, Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_83, Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_84, Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_85, Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_86, Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_87, Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.OpenFilel_88, Resources.Views.Tabbar.StartUpActivityList.ms_cey, Resources.Views.Tabbar.StartUpActivityList.ms_cez);
                _logFileStreamWriter.WriteLine(logHeader);
                _logFileStreamWriter.Flush();
            }
            catch (Exception ex)
            {
                result = false;

                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.Pelvera.DocKIT.Core.LogData.s_2897, Resources.Pelvera.DocKIT.Core.LogData.s_1460, new string[] { ex.Message });
            }
            return result;
        }

        public void WriteActivity(string data)
        {
            try
            {
                lock (_lockObj)
                {
                    // Opens on demand; a failed open, or data that is null, empty or whitespace,
                    // disposes the writer, so blank data also closes the file.
                    if ((_logFileStreamWriter == null && !OpenFile()) || string.IsNullOrWhiteSpace(data))
                    {
                        Dispose();
                        return;
                    }
                    if (_logFileStreamWriter != null)
                    {
                        var actLog = new System.Text.StringBuilder();
                        // The timestamp fills the first placeholder and data the last, with eleven
                        // empty values between them.
                        actLog.AppendFormat(Resources.Views.DMSSettings.DMSSettingsMigrationHelperPage.WriteActivity_1456, DateTime.Now.ToString(), string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, data);
                        _logFileStreamWriter.WriteLine(actLog.ToString());
                        // Flushing each row keeps the file current even if Dispose is never
                        // called.
                        _logFileStreamWriter.Flush();
                    }
                }

            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resources.Pelvera.DocKIT.Core.LogData.s_3210, Resources.Pelvera.DocKIT.Core.LogData.s_3214, new string[] { ex.Message });
            }
        }

        public void Dispose()
        {
            // Once the writer is null, further calls do nothing.
            if (_logFileStreamWriter != null)
            {
                _logFileStreamWriter.Flush();
                _logFileStreamWriter.Close();
                _logFileStreamWriter.Dispose();
                _logFileStreamWriter = null;
            }
        }
    }
}
