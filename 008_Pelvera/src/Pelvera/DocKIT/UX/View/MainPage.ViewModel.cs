using System.Windows;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    public partial class MainPage
    {
        /// <summary>The wizard's state, shared by every screen shown in this page.</summary>
        public MainViewModel _mainViewModel;

        /// <summary>The project history list the dashboard opens.</summary>
        public ProjectHistoriesView projectHistoriesView = new ProjectHistoriesView();

        partial void CreateViewModel()
        {
            _mainViewModel = new MainViewModel();
            DataContext = _mainViewModel;
            // The history tab shows the project history list; the dashboard fills it for a job.
            projectHistoriesView.DataContext = _mainViewModel.ProjectHistoryVModel = new ProjectHistoriesViewModel(new ProjectHistoriesModel(), null);
            hlbPreMigration.Content = projectHistoriesView;
            Loaded += (s, e) => { if (Application.Current.MainWindow != null) Application.Current.MainWindow.DataContext = _mainViewModel; };
        }
    }
}
