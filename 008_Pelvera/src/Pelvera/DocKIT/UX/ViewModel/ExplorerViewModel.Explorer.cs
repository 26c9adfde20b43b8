using System;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class ExplorerViewModel
    {
        /// <summary>
        /// Keeps a SharePoint place the explorer went to, once per target address, so the
        /// SharePoint side's breadcrumb can lead back to it.
        /// </summary>
        public Task AddExplorerCache(SharePointBreadCrumbTreeItemDataModel item, Guid targetItemGUID = default(Guid))
        {
            return System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                if (!SharePointBreadCrumbItems.Any(i => string.Equals(i.TargetUrl, item.TargetUrl, StringComparison.InvariantCultureIgnoreCase)))
                {
                    SharePointBreadCrumbItems.Add(item);
                }
            })).Task;
        }

        /// <summary>
        /// Shows the explorer of a site signed in to through the sign-in dialog (which its caller
        /// closes): a new explorer view on the main page's tab, the site in its target panel.
        /// </summary>
        public Task NavigateToExplorer(SPOnlineClaimsContext context, CredentialDialog credentialDialog)
        {
            _currentOnlineContext = context;
            return System.Windows.Application.Current.Dispatcher.InvokeAsync(() =>
            {
                var explorer = new Explorer { _explorerViewModel = this, DataContext = this };
                ExplorerView = explorer;
                CurrentSiteUrl = context.Web.Url;
                mainViewModel.ExplorerView = explorer;
                mainViewModel.ExplorerViewModel = this;
                explorer.LoadTarget(context, mainViewModel);
                if ((System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is MainPage page)
                {
                    mainViewModel.TabHeader = _projectSettings?.Name;
                    page.TabPanel.Navigate(explorer);
                }
            }).Task;
        }
    }
}
