using System;

namespace Pelvera.DocKIT.Core.SharePoint
{
    // The list details the pre-migration checks read beside the cached list information.
    public partial class SPListCache
    {
        public bool EnableAttachment {
            get {
                var value = _cachedListInformation?.SelectSingleNode("d:EnableAttachments", SPOnlineClaimsContext.DefaultNamespaces)?.Value;
                return String.Equals(value, "true", StringComparison.OrdinalIgnoreCase);
            }
        }

        public string AbsoluteUrl => new Uri(new Uri(ParentWeb.Url), ServerRelativeUrl).ToString();
    }
}
