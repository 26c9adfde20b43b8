using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>
        /// Shows the user mapping screen in the main page's frame, its pickers on the users of the
        /// connected target site; the rows of the job's template are read while the list is empty.
        /// </summary>
        public void DisplayUserMappingView()
        {
            if (!((Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is MainPage page))
                return;
            UserMappingVM = UserMappingVM ?? new UserMappingViewModel();
            UserMappingVM._mainViewModel = this;
            UserMappingVM._context = UserMappingVM._context ?? ExplorerViewModel?._currentOnlineContext;
            UserMappingView view = new UserMappingView();
            view.DataContext = UserMappingVM;
            page.MainPageFrame.Navigate(view);
            Task.Run(() =>
            {
                if (UserMappingVM.UserMappingItems.Count == 0)
                    UserMappingVM.Load();
            });
        }
    }
}
