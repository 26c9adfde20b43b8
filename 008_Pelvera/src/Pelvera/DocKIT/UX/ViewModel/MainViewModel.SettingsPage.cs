using System.Windows;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The open job's settings page, made once per job and shown again from the validation page.</summary>
    public partial class MainViewModel
    {
        public View.Settings _settingsView;

        /// <summary>Makes the settings page of the open job, unless it is made already.</summary>
        public void LoadSettings()
        {
            if (_settingsView == null)
                _settingsView = new View.Settings { DataContext = this };
        }

        /// <summary>Shows the open job's settings page in the main page's frame.</summary>
        public void DisplaySettingsView()
        {
            LoadSettings();
            if ((Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is View.MainPage page)
                page.MainPageFrame.Navigate(_settingsView);
        }
    }
}
