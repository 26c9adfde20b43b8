// The online client library's request manager and site, as 012's traversal page calls them:
// Filter opens the site an address lies in through the SharePoint client and gives its address.
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.ExchangeOnline.Client
{
    public class RequestManager
    {
        /// <summary>The site the address lies in; webUrl gets the site's own address.</summary>
        public Web Filter(string url, ref string webUrl)
        {
            using (SP.ClientContext context = new SP.ClientContext(url))
            {
                SP.Web web = context.Web;
                context.Load(web, w => w.Url);
                context.ExecuteQuery();
                webUrl = web.Url;
            }
            return new Web(webUrl);
        }
    }

    /// <summary>A site a request manager opened.</summary>
    public class Web
    {
        public Web(string url)
        {
            Url = url;
        }

        public string Url { get; }
    }
}
