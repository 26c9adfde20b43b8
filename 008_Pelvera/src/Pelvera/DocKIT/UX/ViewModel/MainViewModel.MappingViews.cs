using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>
        /// Shows the user mapping screen in the main page's frame, on the connected sites' users;
        /// the rows of the job's template are read while the list is empty.
        /// </summary>
        public void DisplayUserMappingView()
        {
            if (!((Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is MainPage page))
                return;
            UserMappingVM = UserMappingVM ?? new UserMappingViewModel();
            UserMappingVM._mainViewModel = this;
            UserMappingVM._context = SPConnectionViewModel?._context;
            UserMappingVM._spContext = SPConnectionViewModel?._spContext;
            UserMappingView view = new UserMappingView();
            view.DataContext = UserMappingVM;
            page.MainPageFrame.Navigate(view);
            Task.Run(() =>
            {
                if (UserMappingVM.UserMappingItems.Count == 0)
                    UserMappingVM.Load();
            });
        }

        /// <summary>
        /// Shows the permission mapping screen in the main page's frame, the rows offered the
        /// connected sites' permission levels.
        /// </summary>
        public void DisplayPermissionMappingView()
        {
            if (!((Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is MainPage page))
                return;
            PermissionMappingVM = PermissionMappingVM ?? new PermissionMappingViewModel();
            PermissionMappingVM.MainViewModel = this;
            PermissionMappingVM._context = SPConnectionViewModel?._context;
            PermissionMappingVM._spContext = SPConnectionViewModel?._spContext;
            PermissionMappingView view = new PermissionMappingView();
            view.DataContext = PermissionMappingVM;
            page.MainPageFrame.Navigate(view);
            if (PermissionMappingVM.PermissionItems.Count == 0)
                PermissionMappingVM.Load();
            PermissionMappingVM.LoadChildren(false);
        }
    }
}
