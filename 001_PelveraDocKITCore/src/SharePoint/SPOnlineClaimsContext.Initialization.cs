#region using directives
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Threading.Tasks;
using System.Web;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities; 
using Pelvera.DocKIT.Utilities.SoapServiceHandlers; 
#endregion

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Represents <see cref="HttpClient"/> that is used to talk to sharepoint online sites.
    /// </summary>
    public partial class SPOnlineClaimsContext : HttpClient, ISoapWebRequestConfigurator
    {
        /// <summary>
        /// Mounts the web before the site, because the user lookup below builds its address from
        /// Web.ServerRelativeUrl.
        /// </summary>
        private async Task CompleteInitialization()
        {
            _web = new SPWebCache(this, BaseAddress);
            await _web.MountAsync();
            // The mounted web can report a different address than the one requested; this is only
            // traced, and BaseAddress keeps its value.
            if (BaseAddress != new Uri(_web.Url))
            {
                LogService.Trace(TraceWebAddressHasChanged);
            }
            _site = new SPSiteCache(this);
            await _site.MountAsync().ConfigureAwait(false);
            XPathDocument userIDDoc = await GetDocumentAsync(String.Format(Pelvera.DocKIT.UX.View.ata.kxk(), Web.ServerRelativeUrl.TrimEnd('/')), true);

            // Each of the three values below goes through EnsureAvailability, so a missing user
            // node stops initialization instead of leaving a default value.
            XPathNavigator userXPath = userIDDoc.CreateNavigator().SelectSingleNode(Pelvera.DocKIT.UX.View.ata.к(), DefaultNamespaces);
            UserID = userXPath.SelectSingleNode(Pelvera.DocKIT.UX.View.ata.л(), DefaultNamespaces).EnsureAvailability(Pelvera.DocKIT.UX.View.ata.ф()).ValueAsInt;
            IsSiteAdmin = userXPath.SelectSingleNode(Pelvera.DocKIT.UX.View.ata.є(), DefaultNamespaces).EnsureAvailability(Pelvera.DocKIT.UX.View.ata.kxl()).ValueAsBoolean;
            LoginName = userXPath.SelectSingleNode(Pelvera.DocKIT.UX.View.ata.н(), DefaultNamespaces).EnsureAvailability(Pelvera.DocKIT.UX.View.ata.ѓ()).Value;
            // The quota is only requested for site admins.
            if (IsSiteAdmin)
            {
                await _site.GetSiteQuota().ConfigureAwait(false);
            }

            _userInfoListContainer = new SPPrincipalManager(this);
            // The principals cache is taken from the term store only when mounting succeeds. On
            // failure it is logged and _allPrincipalsCache keeps its previous value.
            if (await _userInfoListContainer.MountAsync())
            {
                _allPrincipalsCache = _userInfoListContainer._allPrincipalsCache;
            }
            else
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, Pelvera.DocKIT.UX.View.ata.kus(), Pelvera.DocKIT.UX.View.ata.hwc(), Pelvera.DocKIT.UX.View.ata.kxm(), _web.Url);
            }
        }

        /// <summary>
        /// Walks store, then groups, then term sets, and only writes trace output. Nothing is
        /// changed or returned.
        /// </summary>
        private void IterateTermStore(Microsoft.SharePoint.Client.Taxonomy.TermStore store)
        {
            LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty,
                                                 Pelvera.DocKIT.UX.View.ata.kus(),
                                                 Pelvera.DocKIT.UX.View.ata.kxe(),
                                                 Pelvera.DocKIT.UX.View.ata.kxj(),
                                                 store.Name));
            foreach (var group in store.Groups)
            {
                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty,
                                                     Pelvera.DocKIT.UX.View.ata.kus(),
                                                     Pelvera.DocKIT.UX.View.ata.kxe(),
                                                     Pelvera.DocKIT.UX.View.ata.kxh(),
                                                     String.Format(Pelvera.DocKIT.UX.View.ata.kxi(),
                                                                   store.Name,
                                                                   group.Name)));
                foreach (var termSet in group.TermSets)
                {

                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty,
                                                         Pelvera.DocKIT.UX.View.ata.kus(),
                                                         Pelvera.DocKIT.UX.View.ata.kxe(),
                                                         Pelvera.DocKIT.UX.View.ata.kxf(),
                                                         String.Format(Pelvera.DocKIT.UX.View.ata.kxg(),
                                                                       store.Name,
                                                                       group.Name,
                                                                       termSet.Name)));
                }
            }
        }

        // A repeat of GetContextInformationAsync in SPOnlineClaimsContext.cs, left out of the build: its endpoint comes from the hidden string table.
#if SPONLINECLAIMSCONTEXT_REPEATS
        /// <summary>
        /// Posts an empty body to the context info endpoint. Returns null on a non-success status
        /// or an exception; both are logged, not thrown.
        /// </summary>
        private async Task<ContextInformation> GetContextInformationAsync()
        {
            try
            {
                String contextInfoUrl = String.Format(Pelvera.DocKIT.UX.View.ata.kxb(), Web.ServerRelativeUrl.TrimEnd('/'));
                using (HttpResponseMessage response = await PostAsync(contextInfoUrl, new StringContent(String.Empty)))
                {
                    if (response.IsSuccessStatusCode)
                    {
                        using (Stream stream = await response.Content.ReadAsStreamAsync())
                        {
                            return new ContextInformation(new XPathDocument(stream));
                        }
                    }
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.kus(), Pelvera.DocKIT.UX.View.ata.kxc(), Pelvera.DocKIT.UX.View.ata.kxd(), response.ReasonPhrase);
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.kus(), Pelvera.DocKIT.UX.View.ata.kxc(), e.Message);
            }
            return null;
        }
#endif

        #region public members
        /// <summary>
        /// Ensures the current context's RequestFormDigest is valid.
        /// </summary>
        /// <returns>A string containing the current context's RequestFormDigest</returns>
        public async Task<string> EnsureFormDigest()
        {
           // The result is never null: a failure gives String.Empty, so callers must check for an
           // empty digest.
           try
            {
                FormDigestCache peek = null;
                // Dequeuing drops expired or blank entries. The valid entry is removed as well, so
                // a cached digest is handed out once and not put back here.
                while (_caches.TryDequeue(out peek))
                {
                    if (!peek.IsExpired && !String.IsNullOrWhiteSpace(peek.FormDigestValue))
                    {
                        return peek.FormDigestValue;
                    }
                }
                // A freshly fetched digest is returned without being added to _caches.
                var contextInfo = await GetContextInformationAsync().ConfigureAwait(false);
                if (contextInfo != null && !String.IsNullOrWhiteSpace(contextInfo.FormDigestValue))
                {
                    return contextInfo.FormDigestValue;
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.kus(), Pelvera.DocKIT.UX.View.ata.kxa(), e.Message);
            }
            return String.Empty;
        }

        /// <summary>
        /// Parses the input <paramref name="url"/> and establishes a connection to the site and returns a instance of <see cref="SPOnlineClaimsContext"/>.
        /// </summary>
        /// <param name="url">Web Url to connect.</param>
        /// <param name="cookieContainer">Cookies used for the connection.</param>
        /// <returns>A awaitable <see cref="Task"/> of type <see cref="SPOnlineClaimsContext"/></returns>
        public static async Task<SPOnlineClaimsContext> GetSPOnlineClaimsContextAsync(String url, CookieContainer cookieContainer)
        {
            // Namespaces must be set before any XPath query below uses DefaultNamespaces.
            IntializeNamespaces();
            String expandedUrl = UnescapeDataString(url);
            // The base address and the login page lookup both use the full unescaped url, before
            // it is cut at the marker below.
            String baseAddress = GetLeftPart(expandedUrl);
            SiteInformation siteInformation = await GetLoginPageUrlAsync(expandedUrl);
            int startIndex = expandedUrl.IndexOf(Pelvera.DocKIT.UX.View.ata.hsm(), StringComparison.InvariantCultureIgnoreCase);
            if (startIndex > -1)
            {
                expandedUrl = expandedUrl.Substring(0, startIndex);
            }
            // Trailing slashes are removed so the path can be joined without a double slash.
            expandedUrl = expandedUrl.TrimEnd('/');
            String path = await GetUnauthUrlAsync(expandedUrl, cookieContainer);
            if (!String.IsNullOrWhiteSpace(path))
            {
                expandedUrl = baseAddress + path;
            }
            HttpClientHandler handler = new HttpClientHandler()
            {
                CookieContainer = cookieContainer,
            };
            SPOnlineClaimsContext context = new SPOnlineClaimsContext(new Uri(expandedUrl), handler)
            {
                IncludeFormsAuthHeaders = siteInformation.IncludeFormsAuthHeaders,
            };
            // Version is read from siteInformation both for the client context and for the
            // property.
            context.IntializeCleintContext(siteInformation.Version, context);
            context._onlineVersion = siteInformation.Version;
           
            if (_cookieNames != null && _cookieNames.Count > 0)
            {
                // Cookie names are keyed by the url exactly as passed in, not the expanded one.
                // With no match the value is null.
                context.XsrfCookieName = _cookieNames.Where(c => c.Key == url).Select(c => c.Value).FirstOrDefault<String>();
            }
            await context.CompleteInitialization();
            // CurrentContext is only assigned after initialization completes. If an exception is
            // thrown during initialization, it keeps its earlier value.
            CurrentContext = context;
                     
            return context;
        }
        #endregion
    }
}
