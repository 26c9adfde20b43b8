/*
 * Hosts a Windows Forms activity log viewer inside a WPF page and acts as that viewer's controller
 * and task history source. The constructor builds a TaskActivityViewer for the task name and type,
 * wraps it in an ActivityLogViewerDialog that receives this page, and places the dialog in the
 * host control. Through explicit interface members the page reports its task name and type and a
 * log path, and answers navigation requests. Of the history values, only the log path is computed,
 * found by LatestRunFolder from the task history table.
 */
namespace DMSHome.Pages
{
    #region Using Directives

    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Forms;
    using Microsoft.Win32;
    using Pelvera.DMS;
    using DMSHome.Pages;
    using System.Windows.Forms.Integration;
    using TaskActivityViewer = global::TaskManager.TaskActivityViewer;
    using ActivityLogViewerDialog = global::TaskManager.Dialogs.ActivityLogViewerDialog;
    #endregion

    /// <summary>
    /// Interaction logic for ViewActivityPage.xaml
    /// </summary>
    public partial class ViewActivityPage : Page, ITaskActivityController, ITaskHistory
    {

        private string taskname = "";
        private string tasktype = "";
        public ViewActivityPage(string taskName, string taskType)
        {
            InitializeComponent();
            taskname = taskName;
            tasktype = taskType;
            // The page's Height and Width are read before layout, so the grid gets the sizes set
            // in XAML, or NaN (auto sizing) if none were set.
            this.grdViewActivity.Height = this.Height;
            this.grdViewActivity.Width = this.Width;
            ITaskActivityViewer activityViewer = new TaskActivityViewer(taskname, tasktype);
            // The dialog receives this page as its first argument, so the explicit interface
            // members below are what it sees.
            ActivityLogViewerDialog activityLogViewerDialog = new ActivityLogViewerDialog(this, activityViewer);
            taskActivityHost.Child = activityLogViewerDialog;


        }
        private void ViewActivityPage_Loaded(object sender, RoutedEventArgs e)
        {




        }


        #region ITaskActivityController Members

        /// <summary>
        /// CanMoveNext, CanMovePrevious, DoNext and DoPrevious each report true without changing
        /// any state.
        /// </summary>
        bool ITaskActivityController.CanMoveNext()
        {
            return true;
        }

        bool ITaskActivityController.CanMovePrevious()
        {
            return true;
        }

        bool ITaskActivityController.DoNext()
        {
            return true;
        }

        bool ITaskActivityController.DoPrevious()
        {
            return true;
        }
        void ITaskActivityController.SetFlagAsRead()
        {
        }
        /// <summary>
        /// Always zero, with every item read as unread and unlocked, and every history field but
        /// the run's folder empty, whatever the log holds.
        /// </summary>
        int ITaskActivityController.UnreadItemCount
        {
            get { return 0; }
        }

        #endregion

        #region ITaskHistory Members

        string ITaskHistory.StartTime
        {
            get { return ""; }
        }

        string ITaskHistory.EndTime
        {
            get { return ""; }
        }

        string ITaskHistory.ElapsedTime
        {
            get { return ""; }
        }

        string ITaskHistory.Remarks
        {
            get { return ""; }
        }

        string ITaskHistory.DomainUserName
        {
            get { return ""; }
        }

        string ITaskHistory.ActivityLogPath
        {
            get
            {
                return LatestRunFolder(taskname);
            }
        }

        /// <summary>
        /// The folder of a task's latest run in the task history, as the job list names a run's
        /// folder; empty while the task has no run.
        /// </summary>
        internal static string LatestRunFolder(string taskName)
        {
            // Builds a new TaskManager on each call and reads its history table. It keeps rows
            // whose TaskName text equals taskName exactly, including case, and orders them newest
            // first by ExecutedOn. A value that is not a DateTime, such as DBNull, becomes null
            // and sorts after every dated row.
            DataRow run = new Pelvera.DMS.TaskManager().TaskHistoryTable.Rows.Cast<DataRow>()
                .Where(row => row[constants.TaskName].ToString() == taskName)
                .OrderByDescending(row => row[constants.ExecutedOn] as System.DateTime?)
                .FirstOrDefault();
            // Path.Combine joins the row's folder under TaskHistoryFolderPath; if the stored
            // folder is a rooted path, Combine returns it unchanged.
            return run == null ? "" : Path.Combine(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, run[constants.InstanceFolderPath].ToString());
        }

        bool ITaskHistory.Unread
        {
            get
            {
                return true;
            }
            set
            {
            }
        }

        bool ITaskHistory.Unlock
        {
            get
            {
                return true;
            }
            set
            {
            }
        }

        #endregion

        #region ITask Members

        /// <summary>
        /// The class lists no ITask directly, so ITaskActivityController or ITaskHistory must
        /// inherit it. These members return the constructor's values.
        /// </summary>
        string ITask.TaskName
        {
            get { return taskname; }
        }

        string ITask.TaskType
        {
            get { return tasktype; }
        }

        bool ITask.IsManagementTaskType
        {
            get { return false; }
        }

        #endregion
    }
}
