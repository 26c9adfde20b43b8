using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Data;
using Pelvera.DocKIT.UX.Model;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The job settings page's tiles and the view models of its editors, kept while the job is
    /// open so a second visit shows what was edited.
    /// </summary>
    public partial class MainViewModel
    {
        private readonly object _settingsItemsLock = new object();
        private ObservableCollection<SettingsModel> _settingsItems;

        /// <summary>The settings page's tiles; the page fills them off the UI thread.</summary>
        public ObservableCollection<SettingsModel> SettingsItems
        {
            get
            {
                if (_settingsItems == null)
                {
                    _settingsItems = new ObservableCollection<SettingsModel>();
                    BindingOperations.EnableCollectionSynchronization(_settingsItems, _settingsItemsLock);
                }
                return _settingsItems;
            }
        }

        public DockitControls.ViewModel.DomainMappingViewModel DomainMappingVM { get; set; }
        public SPElementsListViewModel SPElementsVM { get; set; }

        public void ClearSettingItems()
        {
            SettingsItems.Clear();
        }

        /// <summary>Leaves the settings page for the job's explorer.</summary>
        public void DisplayExplorer()
        {
            if (ExplorerView != null && (Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is View.MainPage page)
                page.MainPageFrame.Navigate(ExplorerView);
        }
    }
}
