using System;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext
    {
        /// <summary>
        /// An unconnected context, from which GetCreateContextAsync makes a connected one.
        /// </summary>
        public SPOnlineClaimsContext() : this(null, new HttpClientHandler())
        {
        }

        /// <summary>
        /// The REST interface is there from the 2013 user interface (version 15) on; older sites
        /// are read through the SOAP services.
        /// </summary>
        public static bool IsRestApiAvailable(SPWebCache web) {
            return Int32.TryParse(web?.UIVersion, out var version) && version >= 15;
        }

        /// <summary>Scope of the items a batch task moves, and the list it names, when a task gives them.</summary>
        public string MigrationType { get; set; }
        public string ListTitle { get; set; }

        /// <summary>The local folder the connection keeps its downloaded files in.</summary>
        public string CacheFolder { get; private set; }

        /// <summary>
        /// Connects to the site at url with the given (Windows or network) credentials and reads
        /// its web, site and user as the other factories do; the new context becomes the current one.
        /// </summary>
        public async Task<SPOnlineClaimsContext> GetCreateContextAsync(string url, ICredentials credentials, string cacheFolder, bool isBatch)
        {
            var handler = new HttpClientHandler { Credentials = credentials, CookieContainer = new CookieContainer() };
            // The REST reads take the server's address from this cookie, which a sign-in would set.
            var site = new Uri(url);
            handler.CookieContainer.Add(site, new Cookie(Globals.DockitSPWeburl, site.GetLeftPart(UriPartial.Authority) + "/") { Path = "/" });
            var context = new SPOnlineClaimsContext(new Uri(url), handler) { _credentials = credentials, CacheFolder = cacheFolder };
            await context.GetFullVersion();
            await context.CompleteInitialization();
            CurrentContext = context;
            return context;
        }
    }
}
