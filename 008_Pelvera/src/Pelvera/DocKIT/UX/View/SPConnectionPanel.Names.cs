using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    public partial class SPConnectionPanel
    {
        /// <summary>The panel's hosts of the job details view and of the connection detail view.</summary>
        internal Grid ucAzureConnectionPopup => _jobDetails;
        internal Grid ucAzureConnectionPopup1 => _connectPanel;
    }
}
