/*
 * A dialog that, on load, binds a new element-list view model built from the project settings with
 * seven of its options switched off. On OK it loads the project history for the dashboard's
 * selected job and generates the migrated file-system items for the latest matching history entry,
 * then closes with a true result. Cancel closes with a false result, and the toggle button closes
 * without setting one.
 */
namespace DockitMigrator.View.DMSHome
{
    using DockitMigrator.View.Planner;
    using System;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using Pelvera.DocKIT.Core.Settings;
    using Pelvera.DocKIT.UX.Model;
    using Pelvera.DocKIT.UX.ViewModel;

    public partial class IncrementalElementSetting : Window
    {
        private ProjectSettings projectSettings;
        private DashBoardViewModel viewModel;
        /// <summary>
        /// Both arguments are only stored here; the Loaded handler reads the settings and the OK
        /// handler reads the selected job from the view model.
        /// </summary>
        public IncrementalElementSetting(ProjectSettings settings, DashBoardViewModel viewModel)
        {
            this.InitializeComponent();
            projectSettings = settings;
            this.viewModel = viewModel;
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {

        }
        private void IncrementalElementSetting_Loaded(object sender, RoutedEventArgs e)
        {
            // The flags are set after the view model becomes the DataContext, so any bindings see
            // the new values only if the view model raises change notifications for them.
            var spElementsListVModel = new SPElementsListViewModel(projectSettings);

            this.DataContext = spElementsListVModel;
            spElementsListVModel.SitePermission = false;
            spElementsListVModel.ListPerMissions = false;
            spElementsListVModel.ActivateSiteFeatures = false;
            spElementsListVModel.includeListViews = false;
            spElementsListVModel.Views = false;
            spElementsListVModel.SetHomePage = false;
            spElementsListVModel.WebParts = false;

        }

        private void ToggleButton_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private async void btnOk_Click(object sender, RoutedEventArgs e)
        {
            var mainWindow = App.Current.MainWindow as MainWindow;
            var currentPage = mainWindow.fraMain.Content;
            var projectHistoriesModel = new ProjectHistoriesViewModel(new ProjectHistoriesModel(), null);
            // The history load is awaited first, since the lookup below reads ProjectHistortItems
            // from the same view model.
            await projectHistoriesModel.GetSelectedJobHistory(viewModel.SelectedJob.ProjectName);

            // Names are compared after trimming. With no matching history entry this is null, and
            // that null goes on to GenerateFSItemsMigrated.
            projectHistoriesModel.SelectedHistoryJob = projectHistoriesModel.ProjectHistortItems.Where(item => item.JobName.Trim().Equals(viewModel.SelectedJob.ProjectName.Trim())).LastOrDefault();
            // If this call throws, the two lines below never run, so the dialog stays open with no
            // result set.
            await projectHistoriesModel.GenerateFSItemsMigrated(projectHistoriesModel.SelectedHistoryJob, this);

            DialogResult = true;
            this.Close();
        }

        private void CancelBtn_Click(object sender, RoutedEventArgs e)
        {
            DialogResult = false;
            this.Close();
        }

        private void CheckBox_Click(object sender, RoutedEventArgs e)
        {

        }
    }
}
