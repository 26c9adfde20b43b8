using System;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPConnectionViewModel
    {
        /// <summary>Whether the connect builds the explorer or only refreshes the migration panel.</summary>
        bool isExplorerLoadNeeded;

        /// <summary>The licence is checked anew at each read, as the job runner's check does.</summary>
        ProductLicenseManager _licenseManager => new ProductLicenseManager();

        /// <summary>The main view model carries the expired state that the connect flow updates.</summary>
        MainViewModel _migrationCommand => _mainViewModel;

        bool _isPinned;
        public bool IsPinned
        {
            get { return _isPinned; }
            set { _isPinned = value; OnPropertyChanged("IsPinned"); }
        }

        // Kept as an object (none: visible), so that the view model loads without the window library.
        object _spSiteConnectionTabControlVisibility;
        public Visibility SPSiteConnectionTabControlVisibility
        {
            get { return _spSiteConnectionTabControlVisibility == null ? Visibility.Visible : (Visibility)_spSiteConnectionTabControlVisibility; }
            set { _spSiteConnectionTabControlVisibility = value; OnPropertyChanged("SPSiteConnectionTabControlVisibility"); }
        }

        /// <summary>Tells the user which licence parameter is running out.</summary>
        void OpenNotifyDialog()
        {
            MessageBox.Show(_licenseManager.LicenseParametersValidity.ParameterNameNotify, Product.ShortName, MessageBoxButton.OK, MessageBoxImage.Information);
        }

        /// <summary>Loads the job's stages into the migration panel of the main page.</summary>
        void SetMigrationPanelUI()
        {
            MainPage mainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage;
            mainPage.MigrationActionList.load(_settings, _mainViewModel.GetStages());
            mainPage.MigrationActionList.ChangeSize();
        }

        /// <summary>The user mapping screen takes the new connection's contexts.</summary>
        Task CopyContext()
        {
            LoadContext(_mainViewModel.UserMappingVM);
            return Task.CompletedTask;
        }

        /// <summary>Reads the site's id, address and title again.</summary>
        Task LoadWebContext()
        {
            return _context.Web.MountAsync();
        }

        /// <summary>The main page shows the explorer that was just set up.</summary>
        Task InitializePropertiesInExplorer()
        {
            return UpdateMainApp(_mainViewModel.ExplorerViewModel);
        }
    }

    internal static class Dockit365Constants
    {
        internal const string SPOnlineInvalidUrl = "SharePoint Online site URL";
    }
}
