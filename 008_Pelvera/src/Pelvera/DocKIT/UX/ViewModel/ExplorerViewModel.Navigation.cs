using System.Threading.Tasks;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class ExplorerViewModel
    {
        /// <summary>
        /// Opens this explorer on the main page once the sign-in dialog has connected to the site;
        /// the dialog closes itself when its success handler returns.
        /// </summary>
        public Task NavigateToExplorer(SPOnlineClaimsContext context, CredentialDialog credentialDialog)
        {
            _currentOnlineContext = context;
            return mainViewModel.SPConnectionViewModel._spConnectionViewModel.UpdateMainApp(this);
        }
    }
}
