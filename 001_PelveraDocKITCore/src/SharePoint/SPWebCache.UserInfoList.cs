using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Xml.XPath;
using Newtonsoft.Json;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPWebCache
    {
        /// <summary>The site's user information list, whose rows the OneDrive user list reads.</summary>
        public SPUserInfoList SiteUserInfoList => new SPUserInfoList(context, this);
    }

    /// <summary>The site's user information list, read with a CAML query through REST.</summary>
    public sealed class SPUserInfoList
    {
        private readonly SPOnlineClaimsContext context;
        private readonly SPWebCache web;

        public SPUserInfoList(SPOnlineClaimsContext context, SPWebCache web)
        {
            this.context = context;
            this.web = web;
        }

        /// <summary>The rows (m:properties) the view's query selects.</summary>
        public XPathNodeIterator GetItems(StringBuilder viewXml)
        {
            string requestUri = string.Format("{0}/_api/web/SiteUserInfoList/GetItems", web.ServerRelativeUrl.TrimEnd('/'));
            var content = new StringContent(JsonConvert.SerializeObject(new
            {
                query = new { __metadata = new { type = "SP.CamlQuery" }, ViewXml = viewXml.ToString() }
            }), Encoding.UTF8, "application/json");
            content.Headers.Add("X-RequestDigest", context.GetFormDigestAsync().GetAwaiter().GetResult());
            content.Headers.ContentType = new MediaTypeHeaderValue("application/json");
            content.Headers.ContentType.Parameters.Add(new NameValueHeaderValue("odata", "verbose"));
            using (var response = context.PostAsync(requestUri, content).GetAwaiter().GetResult())
            {
                response.EnsureSuccessStatusCode();
                var document = new XPathDocument(response.Content.ReadAsStreamAsync().GetAwaiter().GetResult());
                return document.CreateNavigator().Select(SPSchemaConstants.Row, SPOnlineClaimsContext.DefaultNamespaces);
            }
        }
    }
}
