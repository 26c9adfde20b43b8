using System.Net;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext
    {
        /// <summary>
        /// The sign-in token of the browser session shared with this machine's browser (its FedAuth
        /// cookie); when there is none and prompting is allowed, the site's login page is shown
        /// and the token it sets is taken. Null when neither gives one.
        /// </summary>
        private static async Task<string> GetSpoAdfsAuthTermAsync(string url, bool showLoginDialog)
        {
            var site = await GetLoginPageUrlAsync(url);
            var enumerator = new CookieEnumerator(url, site.LoginPageUrl);
            CookieCollection cookies = enumerator.GetCookies(url);
            if (cookies == null && showLoginDialog)
                cookies = await enumerator.AuthenticateAsync();

            return cookies?["FedAuth"]?.Value;
        }
    }
}
