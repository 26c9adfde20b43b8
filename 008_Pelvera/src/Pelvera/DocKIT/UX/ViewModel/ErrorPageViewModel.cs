using System.Windows;
using System.Windows.Input;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The error page shown when a job stops: the job's error and the way to the licence page,
    /// where a job stopped by the licence can be activated.
    /// </summary>
    public class ErrorPageViewModel : ViewModelBase
    {
        private string _errorMsg;

        public ErrorPageViewModel()
        {
            GetLicenseComponent = new RelayCommand(_ => OpenLicensePage());
        }

        public string errorMsg { get => _errorMsg; set { _errorMsg = value; OnPropertyChanged(); } }

        public ICommand GetLicenseComponent { get; }

        private static void OpenLicensePage()
        {
            if (Application.Current?.MainWindow is DockitMigrator.MainWindow mainWindow)
                mainWindow.RootFrame.Navigate(new System.Uri("/DockIT_Migrator;component/DockitMigrator/View/DMSHome/MainPage.xaml", System.UriKind.Relative));
        }
    }
}
