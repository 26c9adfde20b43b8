using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The dashboard: one row per saved project (each project folder under the projects folder
    /// that holds its settings file), read back from the settings the job screens saved.
    /// </summary>
    public class DashBoardViewModel : ViewModelBase
    {
        /// <summary>Set while the dashboard itself opens a project, so the history page does not reload it.</summary>
        public static bool _isFromDashBoard;

        private DashBoardModel _selectedJob;
        private string _selectedJobName = string.Empty;
        private MigrationType _grdMigrationType = MigrationType.NULL;
        private Visibility _grdMigrationTypeVisibility = Visibility.Collapsed;

        public DashBoardViewModel()
        {
            GetProjectSettings = new RelayCommand(param => LoadProjectSettings(param as DashBoardModel), param => param is DashBoardModel);
            GetJobDetailsCommand = new RelayCommand(GetProjectDetails, param => param is DashBoardModel);
        }

        public CancellationTokenSource CancelTokenForJobs { get; set; } = new CancellationTokenSource();

        /// <summary>The saved projects, in name order.</summary>
        public ObservableCollection<DashBoardModel> ProjectItems { get; } = new ObservableCollection<DashBoardModel>();

        /// <summary>The runs of every project, as their history folders record them.</summary>
        public List<ProjectHistoryRun> jobs { get; set; } = new List<ProjectHistoryRun>();

        /// <summary>Loads the chosen project's saved settings.</summary>
        public ICommand GetProjectSettings { get; }

        /// <summary>Opens the chosen project's details.</summary>
        public ICommand GetJobDetailsCommand { get; }

        /// <summary>The settings of the project last opened through <see cref="GetProjectSettings"/>.</summary>
        public ProjectSettings SelectedProjectSettings { get; private set; }

        public DashBoardModel SelectedJob
        {
            get { return _selectedJob; }
            set { _selectedJob = value; OnPropertyChanged(); }
        }

        public string SelectedJobName
        {
            get { return _selectedJobName; }
            set { _selectedJobName = value; OnPropertyChanged(); }
        }

        public MigrationType GrdMigrationType
        {
            get { return _grdMigrationType; }
            set { _grdMigrationType = value; OnPropertyChanged(); }
        }

        public Visibility GrdMigrationTypeVisibility
        {
            get { return _grdMigrationTypeVisibility; }
            set { _grdMigrationTypeVisibility = value; OnPropertyChanged(); }
        }

        /// <summary>Fills <see cref="ProjectItems"/> from the project folders.</summary>
        public void EnumerateJobs()
        {
            ProjectItems.Clear();
            foreach (DashBoardModel row in SavedProjects.Read(CancelTokenForJobs.Token)) ProjectItems.Add(row);
        }

        /// <summary>The runs of every saved project, read from the histories folder.</summary>
        public List<ProjectHistoryRun> GetJobHistoryRecrds()
        {
            if (!Directory.Exists(Product.HistoriesFolderPath)) return new List<ProjectHistoryRun>();
            return Directory.GetDirectories(Product.HistoriesFolderPath)
                .SelectMany(dir => ProjectHistoryRun.Read(Path.GetFileName(dir)))
                .OrderBy(run => run.StartDate)
                .ToList();
        }

        /// <summary>Removes the project's folder and its row.</summary>
        public void DeleteJob(string projectName)
        {
            if (string.IsNullOrWhiteSpace(projectName)) return;
            string folder = Path.Combine(Product.ProjectsFolderPath, projectName);
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
            DashBoardModel row = ProjectItems.FirstOrDefault(p => string.Equals(p.ProjectName, projectName, StringComparison.InvariantCultureIgnoreCase));
            if (row != null) ProjectItems.Remove(row);
            if (SelectedJob == row) SelectedJob = null;
        }

        /// <summary>
        /// Makes the given row the selected job; a saved project also has its settings read back,
        /// a new one starts with none.
        /// </summary>
        public void GetProjectDetails(object item)
        {
            DashBoardModel project = item as DashBoardModel;
            if (project == null) return;
            SelectedJobName = project.ProjectName;
            if (project.IsNewProject)
            {
                SelectedJob = project;
                SelectedProjectSettings = null;
            }
            else LoadProjectSettings(project);
        }

        /// <summary>
        /// Shows the new-job screen of the chosen <see cref="GrdMigrationType"/> in the migration
        /// area's frame in place of the dashboard: OneDrive's, else SharePoint's (Office 365 and
        /// on-premises jobs).
        /// </summary>
        public void GetViewToNewJob()
        {
            if (!((Application.Current.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is View.MainPage page))
                return;
            page._mainViewModel.dashBoardVisiblity = Visibility.Collapsed;
            page.MainPageFrame.Navigate(GrdMigrationType == MigrationType.OneDrive ? (object)new View.NewJobODView() : new View.NewJobSPOView());
        }

        private void LoadProjectSettings(DashBoardModel project)
        {
            if (project == null) return;
            SelectedJob = project;
            SelectedProjectSettings = ProjectSettings.LoadProjectAsync(project.ProjectName).GetAwaiter().GetResult();
        }
    }

    /// <summary>
    /// The saved projects: each folder under the projects folder that holds a readable settings
    /// file, as the job screens saved it, is one dashboard row.
    /// </summary>
    public static class SavedProjects
    {
        public static List<DashBoardModel> Read(CancellationToken token)
        {
            var rows = new List<DashBoardModel>();
            if (!Directory.Exists(Product.ProjectsFolderPath)) return rows;
            foreach (string folder in Directory.GetDirectories(Product.ProjectsFolderPath).OrderBy(d => d, StringComparer.OrdinalIgnoreCase))
            {
                if (token.IsCancellationRequested) break;
                string file = Path.Combine(folder, ProjectSettings.PROJECT_FILE_NAME);
                if (!File.Exists(file)) continue;
                try
                {
                    ProjectSettings settings = ProjectSettings.LoadAsync(folder).GetAwaiter().GetResult();
                    if (settings == null) continue;
                    rows.Add(new DashBoardModel
                    {
                        ProjectName = settings.Name,
                        Description = settings.Description,
                        SiteName = settings.SiteName,
                        TargetURL = settings.Url,
                        JobType = settings.MigrationJobType,
                        ProjectFilePath = folder,
                        CreatedDate = Directory.GetCreationTime(folder),
                        ModifiedDate = File.GetLastWriteTime(file)
                    });
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "DashBoardViewModel", "EnumerateJobs", ex.Message);
                }
            }
            return rows;
        }
    }
}
