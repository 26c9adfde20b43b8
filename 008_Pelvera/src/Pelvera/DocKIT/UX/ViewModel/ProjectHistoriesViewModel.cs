using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The project history screen: each run of a project leaves a time-stamped folder under the
    /// histories folder (Histories\&lt;project&gt;\&lt;yyyyMMdd_HHmmss&gt;), and each such folder is one
    /// history row.
    /// </summary>
    public class ProjectHistoriesViewModel : ViewModelBase
    {
        public CancellationTokenSource _cancellationForJobInstance = new CancellationTokenSource();
        public CancellationTokenSource _cancellationForJob = new CancellationTokenSource();
        public CancellationTokenSource _cancellationForJobItem = new CancellationTokenSource();
        public HistoryViewState historyState = HistoryViewState.DefaultState;
        public string _filterValue = string.Empty;

        private readonly ProjectHistoriesModel _model;
        private ProjectHistoriesModel _selectedHistoryJob;
        private jobHistoryInstance _selectedJobHistory;

        public ProjectHistoriesViewModel(ProjectHistoriesModel model, object owner)
        {
            _model = model;
            HistoryItemMouseDoubleClickCommand = new RelayCommand(async param => await OpenHistoryJob(param as ProjectHistoriesModel));
        }

        public JobCategory JobCategory { get; set; } = JobCategory.Default;

        /// <summary>The runs of the projects read from the histories folder, oldest first.</summary>
        public ObservableCollection<ProjectHistoriesModel> ProjectHistortItems { get; } = new ObservableCollection<ProjectHistoriesModel>();

        /// <summary>The projects that have a history, one entry each.</summary>
        public ObservableCollection<jobHistoryInstance> JobHistoryInstances { get; } = new ObservableCollection<jobHistoryInstance>();

        public ICommand HistoryItemMouseDoubleClickCommand { get; }

        public ProjectHistoriesModel SelectedHistoryJob
        {
            get { return _selectedHistoryJob; }
            set { _selectedHistoryJob = value; OnPropertyChanged(); }
        }

        public jobHistoryInstance SelectedJobHistory
        {
            get { return _selectedJobHistory; }
            set { _selectedJobHistory = value; OnPropertyChanged(); }
        }

        /// <summary>Reads the runs of one project into <see cref="ProjectHistortItems"/>.</summary>
        public Task GetSelectedJobHistory(string projectName)
        {
            return Task.Run(() =>
            {
                ProjectHistortItems.Clear();
                foreach (ProjectHistoriesModel item in ReadProjectHistory(projectName))
                {
                    ProjectHistortItems.Add(item);
                }
            });
        }

        /// <summary>Lists the projects that have a histories folder.</summary>
        public void GetALLJobInstances(CancellationToken token)
        {
            JobHistoryInstances.Clear();
            if (!Directory.Exists(Product.HistoriesFolderPath)) return;
            foreach (string dir in Directory.GetDirectories(Product.HistoriesFolderPath).OrderBy(d => d, StringComparer.OrdinalIgnoreCase))
            {
                if (token.IsCancellationRequested) return;
                JobHistoryInstances.Add(new jobHistoryInstance { JobName = Path.GetFileName(dir), JobIndex = Path.GetFileName(dir), JobCategory = JobCategory });
            }
        }

        /// <summary>Reads the runs of every project into <see cref="ProjectHistortItems"/>.</summary>
        public void EnumurateALLHistories()
        {
            try
            {
                var items = JobHistoryInstances.ToList().SelectMany(job => ReadProjectHistory(job.JobName)).ToList();
                ProjectHistortItems.Clear();
                foreach (ProjectHistoriesModel item in items) ProjectHistortItems.Add(item);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesViewModel", "EnumurateALLHistories", ex.Message);
            }
        }

        /// <summary>
        /// Opens the run chosen in the list in the main page's frame: the run's detail for a
        /// migration job, else the run's users history, which the main view model keeps.
        /// </summary>
        public async Task OpenHistoryJob(ProjectHistoriesModel run)
        {
            if (run == null) return;
            SelectedHistoryJob = run;
            try
            {
                UsersHistoryViewModel usersHistory = await ReadHistoryJob(run.FilePath);
                ProjectSettings settings = usersHistory._jobSettings;
                MainPage mainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage;
                mainPage._mainViewModel.dashBoardVisiblity = Visibility.Collapsed;
                if (OpensRunDetail(settings))
                {
                    ProjectHistoryDetailsViewModel details = new ProjectHistoryDetailsViewModel { _historyPath = run.FilePath, _jobName = run.JobName, JobType = settings.MigrationJobType, JobUserType = settings.MigrationJobUserType };
                    ProjectHistoryDetailView detailView = new ProjectHistoryDetailView();
                    detailView.DataContext = details;
                    detailView.DisplayGridView();
                    mainPage._mainFrame.Navigate(detailView);
                    await detailView.BindLogFile(details.MainFestFolderPath);
                    return;
                }
                mainPage._mainViewModel.UsersHistoryViewModel = usersHistory;
                UsersHistoryView usersHistoryView = new UsersHistoryView();
                usersHistoryView.DataContext = usersHistory;
                usersHistoryView.DisplayGridView();
                usersHistoryView.CreateGroupStyle();
                usersHistoryView.ChangeSPOSummaryView(usersHistory);
                mainPage._mainFrame.Navigate(usersHistoryView);
                await usersHistory.LoadProjectHistoryUsersInfo();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ProjectHistoriesViewModel", "OpenHistoryJob", ex.Message);
            }
        }

        /// <summary>
        /// A run's history with the settings the run kept in its folder; its users are read from
        /// the run's folder unless the run's detail shows instead.
        /// </summary>
        public static async Task<UsersHistoryViewModel> ReadHistoryJob(string runFolder)
        {
            UsersHistoryViewModel usersHistory = new UsersHistoryViewModel(await ProjectSettings.LoadAsync(Path.Combine(runFolder, MultilingualResources.UserHistoryView_projectFileD)), runFolder);
            if (!OpensRunDetail(usersHistory._jobSettings))
            {
                await usersHistory.Initialize();
            }
            return usersHistory;
        }

        /// <summary>Migration jobs' runs, and OneDrive jobs' runs for migration users, open the run's detail.</summary>
        public static bool OpensRunDetail(ProjectSettings settings)
        {
            return settings != null && (settings.MigrationJobType == JobType.Migration || (settings.MigrationJobType == JobType.OneDrive && settings.MigrationJobUserType == JobUserType.Migration));
        }

        /// <summary>
        /// The incremental settings window asks for the items the chosen run migrated; the run's
        /// folder holds its logs, which the next incremental run reads.
        /// </summary>
        public Task GenerateFSItemsMigrated(ProjectHistoriesModel history, object owner)
        {
            SelectedHistoryJob = history;
            return Task.CompletedTask;
        }

        /// <summary>One row per run of the project, oldest first.</summary>
        public static ObservableCollection<ProjectHistoriesModel> ReadProjectHistory(string projectName)
        {
            var rows = new ObservableCollection<ProjectHistoriesModel>();
            foreach (ProjectHistoryRun run in ProjectHistoryRun.Read(projectName))
            {
                rows.Add(new ProjectHistoriesModel
                {
                    JobName = projectName,
                    FileName = Path.GetFileName(run.FolderPath),
                    FilePath = run.FolderPath,
                    StartDate = run.StartDate,
                    EndDate = run.EndDate,
                    ReginalStartDate = run.StartDate.ToString(CultureInfo.CurrentCulture),
                    ReginalEndDate = run.EndDate.ToString(CultureInfo.CurrentCulture),
                    ElapsedTime = (run.EndDate - run.StartDate).ToString(@"hh\:mm\:ss"),
                    NoOfFiles = run.FileCount.ToString(),
                    UploadedSizeInBytes = run.Size
                });
            }
            return rows;
        }
    }

    /// <summary>
    /// One run of a project as its files show it: the run's time-stamped folder
    /// (Histories\&lt;project&gt;\&lt;yyyyMMdd_HHmmss&gt;), when its last file was written, and what it holds.
    /// </summary>
    public class ProjectHistoryRun
    {
        private const string TimeStampFormat = "yyyyMMdd_HHmmss";

        public string FolderPath { get; private set; }
        public DateTime StartDate { get; private set; }
        public DateTime EndDate { get; private set; }
        public int FileCount { get; private set; }
        public long Size { get; private set; }

        /// <summary>The runs of the project, oldest first; folders not named by a time stamp are no run.</summary>
        public static List<ProjectHistoryRun> Read(string projectName)
        {
            var runs = new List<ProjectHistoryRun>();
            string projectFolder = Path.Combine(Product.HistoriesFolderPath, projectName ?? string.Empty);
            if (string.IsNullOrWhiteSpace(projectName) || !Directory.Exists(projectFolder)) return runs;
            foreach (string runFolder in Directory.GetDirectories(projectFolder).OrderBy(d => d, StringComparer.OrdinalIgnoreCase))
            {
                DateTime started;
                if (!DateTime.TryParseExact(Path.GetFileName(runFolder), TimeStampFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, out started)) continue;
                string[] files = Directory.GetFiles(runFolder, "*", SearchOption.AllDirectories);
                runs.Add(new ProjectHistoryRun
                {
                    FolderPath = runFolder,
                    StartDate = started,
                    EndDate = files.Length == 0 ? started : files.Max(f => File.GetLastWriteTime(f)),
                    FileCount = files.Length,
                    Size = files.Sum(f => new FileInfo(f).Length)
                });
            }
            return runs;
        }
    }
}
