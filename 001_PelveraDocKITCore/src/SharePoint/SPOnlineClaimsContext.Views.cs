using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Xml;
using System.Xml.XPath;
using Newtonsoft.Json;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext
    {
        /// <summary>The web service at the given views address, through which a source view is created on the target list.</summary>
        public SPWebServiceResolver WebSvcResolver(string requestUri) => new SPWebServiceResolver(requestUri);
    }

    /// <summary>
    /// Creates a list's view through the list's views address from the view's SOAP schema element.
    /// A view whose title the target list already has is read back instead of created again. The
    /// answer is the created or found view; a refused request answers a Fault document.
    /// </summary>
    public sealed class SPWebServiceResolver
    {
        private readonly string _requestUri;

        public SPWebServiceResolver(string requestUri)
        {
            _requestUri = requestUri;
        }

        /// <summary>
        /// The view element's title, query, row limit and paging become the new view. The view's
        /// address is the target's own: the extension kind and source address given are not sent.
        /// </summary>
        public XPathDocument CreateXPathDocument(XmlElement view, IList<string> existingTitles, string extension, string defaultViewUrl)
        {
            string title = view.GetAttribute("DisplayName");
            try
            {
                HttpResponseMessage response;
                if (existingTitles != null && existingTitles.Contains(title, StringComparer.OrdinalIgnoreCase))
                {
                    response = SPOnlineClaimsContext.CurrentContext.GetAsync(string.Format("{0}/GetByTitle('{1}')", _requestUri, title.Replace("'", "''"))).GetAwaiter().GetResult();
                }
                else
                {
                    XmlNode query = view.SelectSingleNode("*[local-name()='Query']");
                    XmlNode rowLimit = view.SelectSingleNode("*[local-name()='RowLimit']");
                    string body = JsonConvert.SerializeObject(new
                    {
                        __metadata = new { type = "SP.View" },
                        Title = title,
                        ViewQuery = query?.InnerXml ?? string.Empty,
                        RowLimit = int.TryParse(rowLimit?.InnerText, out int limit) ? limit : 30,
                        Paged = string.Equals((rowLimit as XmlElement)?.GetAttribute("Paged"), "TRUE", StringComparison.OrdinalIgnoreCase),
                        PersonalView = false,
                        SetAsDefaultView = string.Equals(view.GetAttribute("DefaultView"), "TRUE", StringComparison.OrdinalIgnoreCase)
                    });
                    response = RestApiHelper.CreateContentRequestAsync(body, _requestUri).GetAwaiter().GetResult();
                }
                using (response)
                {
                    string content = response.Content.ReadAsStringAsync().GetAwaiter().GetResult();
                    if (response.IsSuccessStatusCode)
                    {
                        SPOnlineClaimsContext.CurrentContext.CacheFormDigestIfAvailable(response);
                        return new XPathDocument(new StringReader(content));
                    }
                    return Fault(string.Format("{0} {1}", (int)response.StatusCode, response.ReasonPhrase));
                }
            }
            catch (Exception ex)
            {
                return Fault(ex.Message);
            }
        }

        private static XPathDocument Fault(string message)
        {
            var document = new XmlDocument();
            document.AppendChild(document.CreateElement("Fault")).InnerText = message;
            return new XPathDocument(new XmlNodeReader(document));
        }
    }
}
