using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// What the new job and connection screens ask of the main view model: the stages of the
    /// open job, a clean start for a new job, and the explorer's cache of the open project.
    /// </summary>
    public partial class MainViewModel
    {
        /// <summary>The history of the users of the project whose history is open.</summary>
        public UsersHistoryViewModel UsersHistoryViewModel { get; set; }

        /// <summary>
        /// The stage bar's stages for the open job, in order: configuration, preparation and
        /// execution, the scheduler for timer jobs, and the run.
        /// </summary>
        public List<string> GetStages()
        {
            List<string> stages = new List<string> { StageInformation.ProjectConfigurationTitle, StageInformation.PreparationTitle, StageInformation.ExecutionTitle };
            if (_settings != null && _settings.MigrationJobType == JobType.Timer)
                stages.Add(StageInformation.SchedulerLabel);
            stages.Add(StageInformation.FinalStageLabel);
            return stages;
        }

        /// <summary>Drops what the last job left on the page before a new job starts.</summary>
        public void ClearContents()
        {
            ClearCollecction();
            JobCategoryText = string.Empty;
            TabHeader = string.Empty;
            StatusText = string.Empty;
            PageViewModel = new MigrationPageViewModel();
        }

        /// <summary>The open job's settings page, made once per job and shown again from the validation page.</summary>
        public Page _settingsView;

        /// <summary>Makes the settings page of the open job, unless it is made already.</summary>
        public void LoadSettings()
        {
            if (_settingsView == null)
                CreateSettingsView();
        }

        partial void CreateSettingsView();

        /// <summary>Shows the open job's settings page in the main page's frame.</summary>
        public void DisplaySettingsView()
        {
            LoadSettings();
            if (_settingsView != null && (Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is View.MainPage page)
                page.MainPageFrame.Navigate(_settingsView);
        }

        /// <summary>Puts the item named, such as a history's log, into the page's trail, or gives the one there the new address.</summary>
        public void AddOrUpdateUcrNavigationItem(string url, object item, string name)
        {
            MainViewModelMenu menu = LeftMenuItems.FirstOrDefault(m => m.MetroMenuName == name);
            if (menu == null)
                LeftMenuItems.Add(new MainViewModelMenu(name, url));
            else
                menu.ImagePath = url;
        }

        /// <summary>Reads the items the explorer already took to the target, kept in the open project's folder.</summary>
        public async Task ReadExplorerCache()
        {
            if (_settings != null && File.Exists(_settings.ExplorerCacheFile))
                SourceCacheItems = (await ExplorerCache.LoadAsync(_settings.ExplorerCacheFile)).Lists;
        }
    }
}
