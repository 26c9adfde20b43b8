using System;
using System.Diagnostics;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Runs the open project, or a project of the dashboard, in the job runner.
    /// </summary>
    public partial class MainViewModel
    {
        private ICommand _uploadFilesCommand, _runJob;
        private Visibility _uploadFilesCancelButton = Visibility.Collapsed;

        /// <summary>
        /// Follows the runs through the program's hub: a runner's arrival shows the uploading
        /// activity, its progress goes to the task progress display, and its exit saves the
        /// project and ends the run.
        /// </summary>
        public MainViewModel()
        {
            JobRun.Join(this,
                name => Dispatcher.BeginInvoke((Action)(() => ShowJobUploading())),
                name => Dispatcher.BeginInvoke((Action)OnJobcompleteEvent));
        }

        partial void ShowJobUploading();

        public Visibility UploadFilesCancelButton { get => _uploadFilesCancelButton; set { _uploadFilesCancelButton = value; OnPropertyChanged(); } }

        /// <summary>Runs the open project again, from the activity views.</summary>
        public ICommand UploadFilesCommand => _uploadFilesCommand ?? (_uploadFilesCommand = new RelayCommand(_ => RunProject(), _ => _settings != null));

        /// <summary>Runs the project of the dashboard row given.</summary>
        public ICommand RunJob => _runJob ?? (_runJob = new RelayCommand(async item =>
        {
            DashBoardModel row = item as DashBoardModel;
            if (row == null)
                return;
            _settings = await ProjectSettings.LoadProjectAsync(row.ProjectName);
            row.CurrentState = "Running";
            RunProject();
        }));

        /// <summary>Starts the runner on the open project; a runner that cannot start is shown on the error page.</summary>
        private void RunProject()
        {
            try
            {
                IsEnabled = false;
                StatusText = _settings.Name;
                StatusBarVisiblity = Visibility.Visible;
                string name = _settings.Name;
                Process runner = JobRun.Start(name);
                runner.EnableRaisingEvents = true;
                runner.Exited += (s, e) => Dispatcher.BeginInvoke((Action)(() => OnRunnerExited(name)));
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.GuiLogSource, Constants.ERROR_CATEGORY, new string[1] { ex.Message });
                ResetProgressIndicatorProperties();
                ReportRunFailure(ex.Message);
            }
        }

        /// <summary>
        /// Gives the screens back their controls once the runner has gone, and shows the outcome
        /// of a run that did not complete, such as one the licence stopped before it began.
        /// </summary>
        private void OnRunnerExited(string projectName)
        {
            ResetProgressIndicatorProperties();
            JobExecutionInformation outcome = JobRun.LastOutcome(projectName);
            if (outcome != null && outcome.Result != ExecutionResult.Completed)
                ReportRunFailure(outcome.Result.ToString());
        }

        /// <summary>Shows why the runner could not start or its run did not complete.</summary>
        partial void ReportRunFailure(string message);
    }
}
