namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// The planner's name for the shared library's online sign-in helper: its CookieContainer
    /// carries the sign-in cookies of the site.
    /// </summary>
    public class MsOnlineClaimsHelper : Pelvera.DocKIT.Utilities.RequestManagement.MsOnlineClaimsHelper
    {
        public MsOnlineClaimsHelper(string url, string userName, string password)
            : base(url, userName, password)
        {
        }
    }
}
