using System.Windows;
using System.Windows.Input;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The main page's commands: open a stage of the job and fold the SharePoint pane.</summary>
    public partial class MainViewModel
    {
        private ICommand _projectConfigurationCommand, _spCollapseBtnCommand1;

        /// <summary>
        /// Opens the stage the stage list names: preparation and execution are the page's first
        /// two tabs; the project configuration, and any other stage, opens the project's
        /// configuration screen with its threshold settings.
        /// </summary>
        public ICommand ProjectConfigurationCommand => _projectConfigurationCommand ?? (_projectConfigurationCommand = new RelayCommand(task => OpenStage(task as string)));

        /// <summary>Folds the SharePoint list away, or shows it again.</summary>
        public ICommand SPCollapseBtnCommand1 => _spCollapseBtnCommand1 ?? (_spCollapseBtnCommand1 = new RelayCommand(_ =>
            SPListViewVisiblity = SPListViewVisiblity == Visibility.Visible ? Visibility.Collapsed : Visibility.Visible));

        private void OpenStage(string task)
        {
            if (!((Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is View.MainPage page))
                return;
            if (task == View.StageInformation.PreparationTask)
                page.MainTabControl.SelectedIndex = 0;
            else if (task == View.StageInformation.ExecutionTask)
                page.MainTabControl.SelectedIndex = 1;
            else
            {
                var configuration = new View.ProjectConfiguration();
                configuration.DataContext = ThresholdSettingsViewModel ?? (ThresholdSettingsViewModel = new ThresholdSettingsViewModel(_settings));
                page.PageFrame.Navigate(configuration);
            }
        }
    }
}
