using System.Threading.Tasks;
using System.Xml.XPath;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>The names the migrator's screens read from the context: personal site states and the sites query.</summary>
    public partial class SPOnlineClaimsContext
    {
        // The personal site states under the screens' names: not made yet, queued, made, and gone
        // (which is made again like a site that never was).
        public const string PERSONAL_SITE_URL_NA = PersonalSiteInformation.UNINITIAZED_STATE;
        public const string PERSONAL_SITE_URL_PENDING = PersonalSiteInformation.ENQUEUED_STATE;
        public const string PERSONAL_SITE_URL_SUCCESS = PersonalSiteInformation.CREATED_STATE;
        public const string PERSONAL_SITE_URL_ERROR = PersonalSiteInformation.DELETED_STATE;

        /// <summary>The feature id a library without a product feature gives.</summary>
        public const string PRODUCT_FEATURE_ID_NA = "00000000-0000-0000-0000-000000000000";

        /// <summary>The sites under a web, appended to its URL, and where each site's values stand.</summary>
        public const string wellKnownSitesQuery = "/_api/web/webs";
        public const string sitesXPath = Constants.Document_XPath_SiteElement;
        public const string UrlXpath = Constants.Document_XPath_UrlAttribute;
        public const string titleXpath = "d:Title";
        public const string GuidPath = Constants.Document_XPath_IdAttribute;

        /// <summary>
        /// The screens' form of GetDocumentAsync: the context keeps no document cache, so every
        /// call reads the document again.
        /// </summary>
        public Task<XPathDocument> GetDocumentAsync(string relativeUrl, bool useCache, bool throwException = true)
        {
            return GetDocumentAsync(relativeUrl, throwException);
        }
    }
}
