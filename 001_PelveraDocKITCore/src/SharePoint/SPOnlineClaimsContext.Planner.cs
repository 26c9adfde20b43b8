using System;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext
    {
        /// <summary>
        /// The REST interface is there from the 2013 user interface (version 15) on; older sites
        /// are read through the SOAP services.
        /// </summary>
        public static bool IsRestApiAvailable(SPWebCache web) {
            return Int32.TryParse(web?.UIVersion, out var version) && version >= 15;
        }
    }
}
