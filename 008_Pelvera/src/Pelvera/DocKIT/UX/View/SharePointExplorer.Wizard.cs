using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    public partial class SharePointExplorer
    {
        /// <summary>
        /// The form the wizard and planner pages call, with whether the explorer shows a target;
        /// the category already chooses the target or source layout, so the load is the same.
        /// </summary>
        public void Load(SPOnlineClaimsContext context, SharePointExplorerCategory explorerCategory, bool isTarget)
        {
            Load(context, explorerCategory);
        }
    }
}
