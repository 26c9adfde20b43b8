using System;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Follows the job runner's run through the program's hub: the runner's arrival shows the
    /// uploading activity, its progress goes to the task progress display, and its exit saves
    /// the project and ends the run.
    /// </summary>
    public partial class MainViewModel
    {
        public MainViewModel()
        {
            JobRun.Join(this,
                name => Dispatcher.BeginInvoke((Action)OnJobUploadingEvent),
                name => Dispatcher.BeginInvoke((Action)OnJobcompleteEvent));
        }

        /// <summary>
        /// Closes the open project, saving its settings, mappings and renaming rules unless they
        /// are discarded, shows the dashboard and, when asked, runs the project.
        /// </summary>
        public async void CloseProjectAndRun(bool discard, bool run)
        {
            try
            {
                if (!discard)
                {
                    await SaveProject();
                    await SaveMappedColumnsAsync();
                    await SaveRenamingRules();
                }
                ProjectLoginState = ProjectState.BeforeLogin;
                DisplayDashBoardView();
                if (run)
                    RunProject();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.GuiLogSource, Constants.ERROR_CATEGORY, new string[1] { ex.Message });
            }
        }

        partial void ReportRunFailure(string message)
        {
            ShowJobErrorPageAsync(message);
        }

        /// <summary>Shows the file share job's uploading activity in the jobs tab.</summary>
        private void DisplayFSUploadingActivity()
        {
            ShowActivity(new View.FSUploadingActivityView { DataContext = new ActivityViewModel() });
        }

        /// <summary>Shows the SharePoint job's uploading activity in the jobs tab.</summary>
        private void DisplaySPUploadingActivity()
        {
            ShowActivity(new SPOnpremises.View.SPOnpremUploadingActivity { DataContext = new ActivityViewModel() });
        }

        private static void ShowActivity(object activity)
        {
            if ((Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is View.MainPage page
                && page.MainTabControl.Items[2] is TabItem jobs)
                jobs.Content = activity;
        }
    }
}
