using System;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext
    {
        /// <summary>The address of the web application the target site lives in, once it is known.</summary>
        public string WebAppUrl { get; set; }

        /// <summary>A context on the web application's root site, when one was opened beside this one.</summary>
        public SPOnlineClaimsContext WebAppContext { get; set; }
    }

    public partial class SPWebCache
    {
        /// <summary>The web application's address: the scheme and authority of this web's address.</summary>
        public string GetWebApplicationUrl() => new Uri(Url).GetLeftPart(UriPartial.Authority);
    }
}
