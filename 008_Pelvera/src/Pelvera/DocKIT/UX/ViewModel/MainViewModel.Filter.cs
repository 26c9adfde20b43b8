using System;
using System.Windows;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>
        /// Opens the permission mapping of the job being edited in the main page's frame. The
        /// permission rows are loaded from the job's settings once, while none are held.
        /// </summary>
        public void DisplayPermissionMappingView()
        {
            try
            {
                MainPage mainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage;
                PermissionMappingView view = new PermissionMappingView();
                if (PermissionMappingVM == null)
                {
                    PermissionMappingVM = new PermissionMappingViewModel();
                }
                view.DataContext = PermissionMappingVM;
                PermissionMappingVM.MapDependentsToo = _settings.PermissionSettings.MapEquivalentPermissions;
                if (PermissionMappingVM.PermissionItems.Count == 0)
                {
                    PermissionMappingVM.MainViewModel = this;
                    PermissionMappingVM.MigratePermission = _settings.PermissionSettings.MigratePermissions;
                    PermissionMappingVM.Clear();
                    PermissionMappingVM.Load();
                }
                mainPage.MainPageFrame.Navigate(view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "MainViewModel", "DisplayPermissionMappingView", new[] { ex.Message });
            }
        }
    }
}
