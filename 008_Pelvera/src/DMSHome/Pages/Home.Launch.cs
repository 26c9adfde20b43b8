namespace DMSHome.Pages
{
    using System;
    using System.IO;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using Pelvera.DocKIT.UX.ViewModel;
    using Pelvera.Windows.Application.Logging;

    /// <summary>
    /// The job list as the task wizards see it: the launcher they return to, the migration state
    /// their pages share, and the folder and schedule facts the list shows.
    /// </summary>
    public partial class Home : ILaunch
    {
        private readonly string cMSGThreadName = "DMSHome";
        private readonly string cActivityName = "LaunchNewTask";
        private readonly string cActivityTypeName = "Home";
        private static readonly string CountFormat = "0.##";

        /// <summary>The migration state the wizard pages opened from this list read and replace.</summary>
        public MainViewModel MainViewModel { get; set; }

        private ListView lstJobCollection => lvJobs;
        private ComboBox instanceSortComboBox => cboInstanceSortBy;

        /// <summary>
        /// Shows the job list again in the main window, reloads it, selects the named job and runs
        /// it when asked.
        /// </summary>
        public void LoadHome(string jobToSelect, bool isRunRequired)
        {
            DockitMigrator.MainWindow mainWindow = Application.Current.MainWindow as DockitMigrator.MainWindow;
            if (mainWindow != null && mainWindow.Navigation.Content != this)
                mainWindow.Navigation.Navigate(this);
            // A cancelled reload only puts the default panel back; the list is then read again.
            Reload(true, false);
            LoadJobTaskInstanceCollection(string.Empty);
            JobListItem job = JobListItemCollection.FirstOrDefault(item => string.Equals(item.JobName, jobToSelect, StringComparison.InvariantCultureIgnoreCase));
            if (job == null)
                return;
            lvJobs.SelectedItem = job;
            if (isRunRequired)
                DoAction(false, true, job);
        }

        /// <summary>
        /// The scheduled next run of the job as date and time, then the size of its folder in KB,
        /// joined by Text.FileSeparator.
        /// </summary>
        private string GetNextRunAndSize(string jobName)
        {
            string date = "N/A", time = string.Empty;
            QuanoVex.ScheduleTaskSettings schedule = new QuanoVex.ScheduleTaskSettings();
            if (schedule.IsTaskExists(jobName))
            {
                QuanoVex.ScheduleTaskSettings settings = schedule.LoadScheduleSettings(jobName);
                DateTime nextRun;
                if (settings != null && DateTime.TryParse(settings.NextRunTime, out nextRun))
                {
                    date = nextRun.ToShortDateString();
                    time = nextRun.ToShortTimeString();
                }
            }
            long[] measure = MeasureFolder(Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, jobName));
            return date + Text.FileSeparator + time + Text.FileSeparator + (measure[2] / 1024.0).ToString();
        }

        /// <summary>Files, folders and bytes of the job's folder, joined by constants.ForwardSlash.</summary>
        private string GetFolderSize(string jobName)
        {
            long[] measure = MeasureFolder(Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, jobName));
            return measure[0] + constants.ForwardSlash + measure[1] + constants.ForwardSlash + measure[2];
        }

        private static long[] MeasureFolder(string path)
        {
            if (!Directory.Exists(path))
                return new long[3];
            DirectoryInfo folder = new DirectoryInfo(path);
            FileInfo[] files = folder.GetFiles("*", SearchOption.AllDirectories);
            return new long[] { files.Length, folder.GetDirectories("*", SearchOption.AllDirectories).Length, files.Sum(file => file.Length) };
        }

        /// <summary>Shows the totals of the selected job's runs in its details.</summary>
        private void ShowHistoryMoreInfo(JobListItem item)
        {
            if (item == null)
                return;
            string totals = taskSize(item.JobName);
            Dispatcher.Invoke(new Action(() => txtDetailsCount.Text = totals));
        }

        /// <summary>Ends the runner process of the job and takes the job off the running list.</summary>
        public void ExitJob(string jobName)
        {
            foreach (System.Diagnostics.Process process in instanceConnections.Where(pair => pair.Value == jobName).Select(pair => pair.Key).ToList())
            {
                try
                {
                    if (!process.HasExited)
                        process.Kill();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(cMSGThreadName, "ExitJob", ex.Message);
                }
                instanceConnections.Remove(process);
            }
            RemoveTaskFromRunningList(jobName);
        }

        /// <summary>Whether the scheduler reports the job's task as running now.</summary>
        private static bool IsScheduledTaskRunning(string taskName)
        {
            try
            {
                TaskScheduler.ITaskService service = (TaskScheduler.ITaskService)Activator.CreateInstance(Type.GetTypeFromCLSID(new Guid("0F87369F-A4E5-4CFC-BD3E-73E6154572DD")));
                if (!service.Connected)
                    service.Connect();
                return service.GetFolder("\\").GetTask("\\" + taskName).State == TaskScheduler._TASK_STATE.TASK_STATE_RUNNING;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
