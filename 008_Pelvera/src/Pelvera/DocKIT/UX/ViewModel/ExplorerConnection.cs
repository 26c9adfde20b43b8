using System.Net;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Signs in again to the target site of a project opened for editing, with the sign-in saved
    /// in its settings, the way a run signs in to its source.
    /// </summary>
    public static class ExplorerConnection
    {
        /// <summary>The target site's context; null when the project names no site or no sign-in works.</summary>
        public static async Task<SPOnlineClaimsContext> ConnectTargetAsync(ProjectSettings settings)
        {
            if (settings == null || string.IsNullOrWhiteSpace(settings.Url))
            {
                return null;
            }
            CookieContainer cookies = await GetTargetCookiesAsync(settings);
            if (cookies == null || cookies.Count == 0)
            {
                return null;
            }
            SPOnlineClaimsContext context = await SPOnlineClaimsContext.CreateContextAsync(settings.Url, cookies);
            // The explorer reads the site's address and title from the context's web.
            return (await context.GetWebAsync(settings.Url))?.Url != null ? context : null;
        }

        /// <summary>
        /// Claims sign-in, or no saved profile, asks the site for cookies; a saved profile signs in
        /// with its account through forms or the online sign-in service.
        /// </summary>
        public static async Task<CookieContainer> GetTargetCookiesAsync(ProjectSettings settings)
        {
            SPAuthenticationMode mode = settings.profileManager.TargetAuthenticationMode;
            string profileName = (settings.profileManager.TargetProfileName ?? string.Empty).Trim();
            if (mode == SPAuthenticationMode.Claims || profileName.Length == 0)
            {
                return await SPOnlineClaimsContext.GetCookiesAsync(settings.Url, false);
            }
            NetworkCredential credentials = ProfileManagerBase.GetNetworkCredential(profileName);
            if (mode == SPAuthenticationMode.Forms)
            {
                Cookie cookie = SPClaimsContext.GetCookie(settings.Url, mode, credentials);
                if (cookie == null)
                {
                    return null;
                }
                var cookies = new CookieContainer();
                cookies.Add(cookie);
                return cookies;
            }
            return new MsOnlineClaimsHelper(settings.Url, credentials.UserName, credentials.Password).CookieContainer;
        }
    }
}
