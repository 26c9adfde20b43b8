using System.Threading.Tasks;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    public partial class Explorer
    {
        /// <summary>The right-hand panel, where the SharePoint explorer sits, under the names the mapping screens read it by.</summary>
        public System.Windows.Controls.Grid ExplorerRegion => Explorer_ViewColumn;
        public System.Windows.Controls.Grid PathBorder => Explorer_ViewColumn;

        public Task<bool> ConnectWithEditModeAsync()
        {
            return ConnectWithEditMode(true);
        }

        /// <summary>
        /// Signs in again to the site of the project being edited and, for the sites pane, shows it
        /// in the right-hand panel as the connection screen does for a new project; false when no
        /// site is known or the sign-in gives no context.
        /// </summary>
        public async Task<bool> ConnectWithEditMode(bool sitesPane)
        {
            ExplorerViewModel viewModel = _explorerViewModel ?? DataContext as ExplorerViewModel;
            MainViewModel main = viewModel?.mainViewModel;
            string url = main?._settings?.Url ?? viewModel?.Url;
            if (string.IsNullOrEmpty(url))
                return false;
            SPOnlineClaimsContext context = await SPOnlineClaimsContext.CreateContextAsync(url, true);
            if (context == null)
                return false;
            if (main != null)
                main.ProjectLoginState = MainViewModel.ProjectState.EditMode;
            viewModel._currentOnlineContext = context;
            if (!sitesPane)
                return true;
            SharePointExplorer explorer = new SharePointExplorer { _mainViewModel = main, DataContext = new SharePointExplorerViewModel() };
            Explorer_ViewColumn.Children.Clear();
            Explorer_ViewColumn.Children.Insert(0, explorer);
            explorer.Load(context, SharePointExplorerCategory.Office365);
            return true;
        }
    }
}
