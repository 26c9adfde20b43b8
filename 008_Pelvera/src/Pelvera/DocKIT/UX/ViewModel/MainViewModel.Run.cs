using System;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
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
                JobRun.Start(_settings.Name);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.GuiLogSource, Constants.ERROR_CATEGORY, new string[1] { ex.Message });
                ResetProgressIndicatorProperties();
                ReportRunFailure(ex.Message);
            }
        }

        /// <summary>Shows why the runner could not start.</summary>
        partial void ReportRunFailure(string message);
    }
}
