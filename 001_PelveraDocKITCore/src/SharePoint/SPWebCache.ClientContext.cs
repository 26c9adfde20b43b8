using Microsoft.SharePoint.Client;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPWebCache
    {
        /// <summary>The client context the claims context opened for this web.</summary>
        public ClientContext ClientContext { get; set; }
    }
}
