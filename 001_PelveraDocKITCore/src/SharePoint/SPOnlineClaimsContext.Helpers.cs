using System;
using System.Net.Http;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext
    {
        private static bool IsXmlResponse(HttpContent content) => IsTextContent(content);

        private static bool IsValidClaimsResponse(HttpContent content) => IsTextContent(content);

        /// <summary>The url without its query and trailing slash.</summary>
        private static string GetRootUrl(string url)
        {
            int query = url.IndexOf('?');
            return (query > -1 ? url.Substring(0, query) : url).TrimEnd('/');
        }

        /// <summary>The url one path segment up; false when the url is a host's root.</summary>
        private static bool TryFindParentWebUrl(string url, out string parentUrl)
        {
            var uri = new Uri(url);
            string path = uri.AbsolutePath.TrimEnd('/');
            if (path.Length == 0)
            {
                parentUrl = url;
                return false;
            }
            parentUrl = uri.GetLeftPart(UriPartial.Authority) + path.Substring(0, path.LastIndexOf('/'));
            return true;
        }
    }
}
