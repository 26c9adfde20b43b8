using System;
using System.Linq;
using System.Threading.Tasks;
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
    }
}
