using Microsoft.AspNet.SignalR.Client;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client.UserProfiles;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Security;
using System.Threading.Tasks;
using System.Web;
using System.Xml;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.DocKIT.Utilities.SoapServiceHandlers;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext : HttpClient, ISoapWebRequestConfigurator
    {
        public ICredentials _credentials;

        private string _fullVersion = string.Empty;

        private SPVersionFamily _version = SPVersionFamily.SharePointOnline;

        private readonly ConcurrentDictionary<Guid, string> _cachedTermsByTermSet;

        public readonly HttpClientHandler _handler;

        private static Dictionary<string, string> OneDriveTransformCache;

        private bool IsRelativeUrl;

        private readonly Lazy<List<TermSet>> _termSetCache;

        private readonly ConcurrentQueue<FormDigestCache> _formDigestCache;

        private SPWebCache _web;

        private SPSiteCache _site;

        public SPAuthenticationMode _authenticationMode = SPAuthenticationMode.ClaimsBased;

        private string clientId;

        public ConcurrentDictionary<int, SPPrincipalCache> _allPrincipalsCache;

        /// <summary>
        /// Private so instances come only from the CreateContextAsync factories, which also fill
        /// the server version. The handler is kept so its CookieContainer can be shared with child
        /// contexts, CSOM requests and SOAP proxies.
        /// </summary>
        private SPOnlineClaimsContext(Uri siteUri, HttpClientHandler httpMessageHandler) : base(httpMessageHandler)
        {
            base.BaseAddress = siteUri;
            _handler = httpMessageHandler;
            _cachedTermsByTermSet = new ConcurrentDictionary<Guid, string>();
            // The term-set walk is deferred until the cache is first read. Lazy runs it at most
            // once, so a failed walk that returned null stays cached as null for the life of this
            // instance.
            _termSetCache = new Lazy<List<TermSet>>(()=> {
                return GetTermsetsInternal();
            });
            _formDigestCache = new ConcurrentQueue<FormDigestCache>();
        }

        /// <summary>
        /// Runs one CSOM round trip to read ServerVersion. Any failure is logged and swallowed, so
        /// _fullVersion stays empty and _version keeps its Modern default.
        /// </summary>
        private async Task GetFullVersion()
        {
            try
            {
                using (ClientContext ctx = CreateClientContext(base.BaseAddress.ToString()))
                {
                    Microsoft.SharePoint.Client.Web web = ctx.Web;
                    ctx.Load(web);
                    await ctx.ExecuteQueryAsync();
                    _fullVersion = ctx.ServerVersion.ToString();
                    SetVersionFamily(_fullVersion, this);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitSharePoint, new string[]
                {
                    ex.Message
                });
            }
        }

        /// <summary>
        /// Walks every term store, then every group, then every term set, with one ExecuteQuery per
        /// level. Each level has its own catch, so a failing store, group or set is logged and
        /// skipped while the rest are still collected. Null is returned only when the outer store
        /// query fails.
        /// </summary>
        private List<TermSet> GetTermsetsInternal()
        {
            try
            {
                using (ClientContext ctx = CreateClientContext())
                {
                    TermStoreCollection stores = TaxonomySession.GetTaxonomySession(ctx).TermStores;
                    ctx.Load(stores);
                    ctx.ExecuteQuery();
                    List<TermSet> termSets = new List<TermSet>();
                    using (IEnumerator<TermStore> enumerator = stores.GetEnumerator())
                    {
                        while (enumerator.MoveNext())
                        {
                            TermStore store = enumerator.Current;
                            try
                            {
                                // The message is built inside the delegate, so the string work
                                // happens only when tracing is active.
                                LogService.Trace(delegate
                                {
                                    LogService.ActiveLogWriter.Write(LogLevel.Trace, $"TermStore: {store.Name}");
                                });
                                TermGroupCollection groups = store.Groups;
                                ctx.Load(groups);
                                ctx.ExecuteQuery();
                                using (IEnumerator<TermGroup> enumerator2 = groups.GetEnumerator())
                                {
                                    while (enumerator2.MoveNext())
                                    {
                                        TermGroup group = enumerator2.Current;
                                        try
                                        {
                                            LogService.Trace(delegate
                                            {
                                                LogService.ActiveLogWriter.Write(LogLevel.Trace, $"Group: {group.Name}");
                                            });
                                            TermSetCollection termsets = group.TermSets;
                                            ctx.Load(termsets);
                                            ctx.ExecuteQuery();
                                            using (IEnumerator<Microsoft.SharePoint.Client.Taxonomy.TermSet> enumerator3 = termsets.GetEnumerator())
                                            {
                                                while (enumerator3.MoveNext())
                                                {
                                                    Microsoft.SharePoint.Client.Taxonomy.TermSet termSet = enumerator3.Current;
                                                    try
                                                    {
                                                        LogService.Trace(delegate
                                                        {
                                                            LogService.ActiveLogWriter.Write(LogLevel.Trace, $"Group: {group.Name} TermSetName: {termSet.Name}");
                                                        });
                                                        termSets.Add(new TermSet(termSet.Id, store.Id) { TermSetName = termSet.Name });
                                                    }
                                                    catch (Exception ex3)
                                                    {
                                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitSharePoint, new string[]
                                                        {
                                                            group.Name,
                                                            store.Name,
                                                            termSet.Name,
                                                            ex3.Message
                                                        });
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception ex2)
                                        {
                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitSharePoint, new string[]
                                            {
                                                group.Name,
                                                store.Name,
                                                ex2.Message
                                            });
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitSharePoint, new string[]
                                {
                                    store.Name,
                                    ex.Message
                                });
                            }
                        }
                    }
                    return termSets;
                }
            }
            catch (Exception ex4)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitSharePoint, new string[]
                {
                    ex4.Message
                });
            }
            return null;
        }

        /// <summary>
        /// Posts an empty body to contextinfo. The returned digest is what write requests need.
        /// </summary>
        public async Task<ContextInformation> GetContextInformationAsync()
        {
            // The site's own address leads, so a base address without a closing slash keeps its last segment.
            HttpResponseMessage returnMessage = await PostAsync(BaseAddress.ToString().TrimEnd('/') + "/_api/contextinfo", new StringContent(""));
            HttpContent response = returnMessage.Content;
            return new ContextInformation(new XPathDocument(await response.ReadAsStreamAsync()));
        }

        /// <summary>
        /// Returns a cached digest while it is still valid, otherwise asks the server for one.
        /// Returns null when the request fails.
        /// </summary>
        public async Task<string> GetFormDigestAsync()
        {
            try
            {
                if (_formDigestCache != null)
                {
                    _formDigestCache.TryPeek(out var fcItem);
                    if (fcItem != null)
                    {
                        // A cached digest is valid for Timeout seconds after Time. For example,
                        // one stored at 10:00:00 with a Timeout of 1800 is reused until 10:30:00
                        // UTC.
                        DateTime validUntilTime = fcItem.Time.AddSeconds(fcItem.Timeout.Value);
                        if (validUntilTime > DateTime.UtcNow)
                        {
                            return fcItem.ToString();
                        }
                        // Only the head of the queue is examined. An expired head is dropped, and
                        // the call then falls through to a fresh contextinfo request instead of
                        // trying the next queued entry.
                        _formDigestCache.TryDequeue(out FormDigestCache fcItem2);
                    }
                }
                ContextInformation cInformation = await GetContextInformationAsync();
                // The freshly fetched digest is returned without being enqueued, so only
                // CacheFormDigestIfAvailable ever fills the cache.
                return cInformation.FormDigestValue;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitGetFormDigest, new string[]
                {
                    ex.Message
                });
            }
            return null;
        }
        /// <summary>
        /// Harvests a digest header from successful responses so later writes can skip a
        /// contextinfo call. Failures are only logged.
        /// </summary>
        public void CacheFormDigestIfAvailable(HttpResponseMessage response)
        {
            try
            {
                if (response != null && response.IsSuccessStatusCode)
                {
                    IEnumerable<string> values = null;
                    if (response.Headers.TryGetValues(Globals.DockitResponseFormDigest, out values))
                    {
                        string x = values.FirstOrDefault();
                        if (!string.IsNullOrWhiteSpace(x))
                        {
                            // Digests are appended in arrival order, while GetFormDigestAsync
                            // reads only the oldest. A newer digest is therefore used only after
                            // every older one has expired and been dequeued.
                            _formDigestCache.Enqueue(new FormDigestCache(x));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitProcessContextInfoFailed, new string[]
                {
                    ex.Message
                });
            }
        }

        public static XmlNamespaceManager DefaultNamespaces { get; private set; }

        /// <summary>
        /// Fills the shared namespace table used for XPath over SOAP responses. IntializeNamespaces
        /// rebuilds it with the same prefixes.
        /// </summary>
        static SPOnlineClaimsContext()
        {
            OneDriveTransformCache = new Dictionary<string, string>();
            DefaultNamespaces = new XmlNamespaceManager(new NameTable());
            DefaultNamespaces.AddNamespace(Globals.DockitSpsoap0, Globals.DockitSspurlspsoap0);
            DefaultNamespaces.AddNamespace(Globals.DockitSpsoap1, Globals.DockitSspurlspsoap0);
            DefaultNamespaces.AddNamespace(Globals.DockitSps0, Globals.DockitSsps0);
            DefaultNamespaces.AddNamespace(Globals.DockitSpd, Globals.DockitA);
            DefaultNamespaces.AddNamespace(Globals.DockitSpst0, Globals.DockitSsst0);
            DefaultNamespaces.AddNamespace(Globals.DockitSpud, Globals.DockitSspudurldspl0);
            DefaultNamespaces.AddNamespace(Globals.DockitSpatom, Globals.DockitSatom);
        }

        public static Task<SPOnlineClaimsContext> CreateContextAsync(string url, bool showLoginDialog = true)
        {
            return CreateContextAsync(url, null, showLoginDialog);
        }

        /// <summary>
        /// Replaces the shared manager, so any caller still holding the old instance keeps the old
        /// table.
        /// </summary>
        public static void IntializeNamespaces()
        {
            DefaultNamespaces = new XmlNamespaceManager(new NameTable());
            DefaultNamespaces.AddNamespace(Globals.DockitSpsoap0, Globals.DockitSspurlspsoap0);
            DefaultNamespaces.AddNamespace(Globals.DockitSpsoap1, Globals.DockitSspurlspsoap0);
            DefaultNamespaces.AddNamespace(Globals.DockitSps0, Globals.DockitSsps0);
            DefaultNamespaces.AddNamespace(Globals.DockitSpd, Globals.DockitA);
            DefaultNamespaces.AddNamespace(Globals.DockitSpst0, Globals.DockitSsst0);
            DefaultNamespaces.AddNamespace(Globals.DockitSpud, Globals.DockitSspudurldspl0);
            DefaultNamespaces.AddNamespace(Globals.DockitSpatom, Globals.DockitSatom);
        }

        public string FullVersion => _fullVersion;

        public SPVersionFamily Version => _version;

        /// <summary>
        /// Every context created here authenticates only through cookies in this container.
        /// Awaiting the version probe means Version and FullVersion are set before the instance is
        /// returned.
        /// </summary>
        public static async Task<SPOnlineClaimsContext> CreateContextAsync(string url, CookieContainer cookieContainer)
        {
            HttpClientHandler baseHandler = new HttpClientHandler();
            baseHandler.CookieContainer = cookieContainer;
            // The REST reads take the server's address from this cookie, as the other factory sets it.
            var site = new Uri(url);
            if (cookieContainer != null && cookieContainer.GetCookies(site)[Globals.DockitSPWeburl] == null)
                cookieContainer.Add(site, new Cookie(Globals.DockitSPWeburl, site.GetLeftPart(UriPartial.Authority) + "/") { Path = "/" });
            SPOnlineClaimsContext newInstance = new SPOnlineClaimsContext(new Uri(url), baseHandler);
            await newInstance.GetFullVersion();
            // As the other factories do, the new context becomes the one the REST helpers use.
            CurrentContext = newInstance;
            return newInstance;
        }

        private void SetVersionFamily(string fullVersion, SPOnlineClaimsContext spcontext)
        {
            // Prefixes are tested from newest to oldest, and the first match wins. A version
            // string that matches none of them falls back to Modern, the same family as the
            // field's initial value.
            if (fullVersion.StartsWith(Globals.DockitN160) || fullVersion.StartsWith(Globals.DockitModernVersion))
            {
                spcontext._version = SPVersionFamily.SharePointOnline;
            }
            else if (fullVersion.StartsWith(Globals.DockitN150))
            {
                spcontext._version = SPVersionFamily.SharePointOnline;
            }
            else if (fullVersion.StartsWith(Globals.DockitN140))
            {
                spcontext._version = SPVersionFamily.SharePoint2013;
            }
            else if (fullVersion.StartsWith(Globals.DockitN120))
            {
                spcontext._version = SPVersionFamily.SharePoint2010;
            }
            else if (fullVersion.StartsWith(Globals.DockitN110))
            {
                spcontext._version = SPVersionFamily.SharePoint2007;
            }
            else if (fullVersion.StartsWith(Globals.DockitN100))
            {
                spcontext._version = SPVersionFamily.SharePoint2003;
            }
            else
            {
                spcontext._version = SPVersionFamily.SharePointOnline;
            }
        }

        /// <summary>
        /// A child context reuses the parent's cookie jar, so it needs no new sign-in. Without a
        /// parent, a cookie failure is logged and a context is still built with a null container.
        /// </summary>
        public static async Task<SPOnlineClaimsContext> CreateContextAsync(string url, SPOnlineClaimsContext parentContext, bool showLoginDialog = true)
        {
            CookieContainer cookieContainer3 = null;
            if (parentContext == null)
            {
                try
                {
                    cookieContainer3 = await GetCookiesAsync(url, showLoginDialog);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitSharePointCookieRetrieval, new string[]
                    {
                        ex.Message
                    });
                }
            }
            else
            {
                cookieContainer3 = parentContext._handler.CookieContainer;
            }
            SPOnlineClaimsContext remoteSiteContext = await CreateContextAsync(url, cookieContainer3);
            return remoteSiteContext;
        }

        /// <summary>
        /// The same token value is stored under both cookie names. The trailing slash is trimmed
        /// before the container is keyed by the URL.
        /// </summary>
        public static async Task<CookieContainer> GetCookiesAsync(string url, bool showLoginDialog = true)
        {
            string spoAuthValue = await GetSpoAdfsAuthTermAsync(url, showLoginDialog);
            CookieContainer cookieJar = new CookieContainer();
            CookieCollection theCookie = new CookieCollection();
            theCookie.Add(new Cookie("SPOIDCRL", spoAuthValue));
            theCookie.Add(new Cookie("FedAuth", spoAuthValue));
            url = url.TrimEnd('/');
            cookieJar.Add(new Uri(url), theCookie);
            return cookieJar;
        }

        /// <summary>
        /// The result dictionary receives "false" before the request and "true" only after it
        /// completes, so callers read the outcome from there. The returned bool is always true.
        /// </summary>
        public async Task<bool> CreateAlert(string listGUID, Dictionary<string, string> result, string alertTitle, string alertDeliveryChannel, string alertEventType, string AlertFilter, string alertAlwaysNotify, string alertFreq, string day, string time)
        {
            try
            {
                string url = this.BaseAddress.ToString();
                string mainURl = string.Concat(new string[]
                {
                    url,
                    "/",
                    Globals.DockitApi,
                    "/",
                    Globals.DockitN93recipientsmailcc,
                    listGUID
                });
                result[Globals.DockitN94] = "false";
                string jsonAlert = JsonSender.CreateJSonAlert(result, _handler.CookieContainer, url, alertTitle, alertDeliveryChannel, alertEventType, alertAlwaysNotify, alertFreq, day, time);
                if (AlertFilter != Globals.DockitN95)
                {
                    jsonAlert = JsonSender.SetAlertFilter(result, AlertFilter, jsonAlert);
                }
                // The reply text is not inspected. Success means only that no exception was
                // thrown.
                string text = await MoveRenameDocument.MakeRequest(mainURl, jsonAlert, _handler.CookieContainer, null);
                result[Globals.DockitN94] = "true";
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitJsonCreateAlertFailed, new string[]
                {
                    ex.Message
                });
            }
            return true;
        }

        /// <summary>
        /// Redirects are not followed, so a redirecting reply is read as it is instead of the final
        /// target. Cookies from the container carry the sign-in.
        /// </summary>
        private static async Task<string> GetDownloadWebContentAsync(string url, CookieContainer container)
        {
            HttpWebRequest request = WebRequest.Create(url) as HttpWebRequest;
            request.Method = "GET";
            request.UserAgent = DocKITVersion.VersionHeader;
            request.Accept = Globals.DockitNTextPlainTextHtml;
            request.AllowAutoRedirect = false;
            request.ContentType = Globals.DockitNApplicationX;
            request.Headers.Add(Globals.DockitN96, Globals.DockitX502);
            request.AutomaticDecompression = DecompressionMethods.GZip | DecompressionMethods.Deflate;
            request.Headers.Add(Globals.DockitN98, Globals.DockitN99);
            request.CookieContainer = container;
            using (HttpWebResponse response = (await request.GetResponseAsync()) as HttpWebResponse)
            using (StreamReader reader = new StreamReader(response.GetResponseStream()))
            {
                return await reader.ReadToEndAsync();
            }
        }

        private static bool IsTextContent(HttpContent content)
        {
            bool flag = false;
            try
            {
                if (content != null)
                {
                    // Matches any media type containing the configured substring, ignoring case. A
                    // missing Content-Type header throws, and that is logged as false.
                    return content.Headers.ContentType.MediaType.IndexOf(Globals.DockitXml, StringComparison.InvariantCultureIgnoreCase) > -1;
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitIsTextError, new string[]
                {
                    e.Message
                });
            }
            return flag;
        }

        private static bool TrimAccessUrlIfExists(string targetValue, out string sanitizedValue)
        {
            int index = targetValue.LastIndexOf(Globals.DockitAngleSlash);
            if (index > 7)
            {
                sanitizedValue = targetValue.Substring(0, index);
                return true;
            }
            sanitizedValue = string.Empty;
            return false;
        }

        /// <summary>
        /// Drops everything from the first occurrence of the configured scheme text, then trims
        /// trailing slashes.
        /// </summary>
        private static string StripImplicitFilesPartUrl(string relativeUrl)
        {
            int indexOf = relativeUrl.IndexOf(Globals.DockitHttpSchema, StringComparison.InvariantCultureIgnoreCase);
            if (indexOf > -1)
            {
                relativeUrl = relativeUrl.Substring(0, indexOf);
            }
            return relativeUrl.TrimEnd('/');
        }

        public static SPOnlineClaimsContext CurrentContext { get; private set; }

        public async Task<XPathDocument> GetDocumentAsync(string relativeUrl, bool throwException = true)
        {
            // Callers that give the full address of the context's own site are read by its path.
            if (Uri.TryCreate(relativeUrl, UriKind.Absolute, out Uri absolute) && (absolute.Scheme == Uri.UriSchemeHttp || absolute.Scheme == Uri.UriSchemeHttps))
                relativeUrl = absolute.PathAndQuery;
            // The base URL comes from a cookie rather than from BaseAddress. Its last character is
            // cut off before relativeUrl is appended.
            string url = _handler.CookieContainer.GetCookies(new Uri(base.BaseAddress.ToString()))[Globals.DockitSPWeburl].Value;
            url = url.Replace(Globals.DockitIdin0, Globals.DockitLocalhost);
            url = url.Substring(0, url.Length - 1) + relativeUrl;
            try
            {
                LogService.ActiveLogWriter.Write(LogLevel.Information, Globals.DockitMcsPortDownloadDownstream, new string[]
                {
                    url
                });
                string responseMessage = await GetDownloadWebContentAsync(url, _handler.CookieContainer);
                if (!string.IsNullOrEmpty(responseMessage))
                {
                    XmlNodeReader xRead = new XmlNodeReader(XmlHelper.ToXmlDocument(responseMessage));
                    return new XPathDocument(xRead);
                }
            }
            catch (Exception ex)
            {
                if (ex.StackTrace.Contains(Globals.DockitGetDocumentAsync))
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitGetDocumentAsyncFailed, new string[]
                    {
                        ex.Message
                    });
                }
                else
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitGetDocumentError, new string[]
                    {
                        ex.Message
                    });
                }
            }
            // Retry path: it runs whenever the first attempt failed or returned empty text. It
            // rebuilds the URL without the replace and the last-character cut. This attempt is not
            // wrapped, so its exceptions reach the caller whatever throwException says.
            url = _handler.CookieContainer.GetCookies(new Uri(base.BaseAddress.ToString()))[Globals.DockitSPWeburl].Value;
            if (!url.EndsWith(Globals.DockitAngleSlash))
            {
                url += Globals.DockitAngleSlash;
            }
            string responseMessage2 = await GetDownloadWebContentAsync(url + relativeUrl, _handler.CookieContainer);
            LogService.ActiveLogWriter.Write(LogLevel.Information, Globals.DockitMcsPortDownloadDocumentFileResponse, new string[]
            {
                responseMessage2
            });
            if (!string.IsNullOrEmpty(responseMessage2))
            {
                LogService.ActiveLogWriter.Write(LogLevel.Information, Globals.DockitMcsPortDownloadDocumentResponse, new string[]
                {
                    url + relativeUrl
                });
                XmlNodeReader xRead2 = new XmlNodeReader(XmlHelper.ToXmlDocument(responseMessage2));
                return new XPathDocument(xRead2);
            }
            return null;
        }

        /// <summary>
        /// True only for a success status. The URL is built from the same web-URL cookie as
        /// GetDocumentAsync.
        /// </summary>
        public async Task<bool> EnsureAvailablityAsync(string relativeUrl)
        {
            string text = _handler.CookieContainer.GetCookies(new Uri(base.BaseAddress.ToString()))[Globals.DockitSPWeburl].Value;
            if (!text.EndsWith(Globals.DockitGlobalAngleSlash))
            {
                text += Globals.DockitAngleSlash;
            }
            HttpRequestMessage message = new HttpRequestMessage(HttpMethod.Get, $"{text}{relativeUrl}");
            HttpResponseMessage responseMessage = await SendAsync(message);
            HttpResponseMessage httpResponseMessage = responseMessage;
            if (!httpResponseMessage.IsSuccessStatusCode)
            {
                return false;
            }
            return true;
        }

        public async Task<string> GetPersonalSiteUrl(string accountName)
        {
            string personalSiteWrapper = (await GetPersonalSiteInformation(accountName))?.PersonalSite;
            return personalSiteWrapper;
        }

        // A repeat of GetPersonalSiteInformation in SPOnlineClaimsContext.UsersAndDocuments.cs, left out of the build: it reads the answer in a form PersonalSiteInformation does not take.
#if SPONLINECLAIMSCONTEXT_REPEATS
        public async Task<PersonalSiteInformation> GetPersonalSiteInformation(string accountName)
        {
            // The account name is URL-encoded before it is put into the query string.
            string url = this.BaseAddress.ToString() + $"{Globals.DockitPersonalSiteUrl}{Globals.DockitAccountName}{HttpUtility.UrlEncode(accountName)}{Globals.DockitOptions}{1}";
            if (!url.EndsWith(Globals.DockitGlobalAngleSlash))
            {
                url += Globals.DockitAngleSlash;
            }
            PersonalSiteInformation result = null;
            try
            {
                // Forces https before the request is sent. Any failure yields a null result.
                url = url.Replace(Globals.DockitHttp, Globals.DockitHttps);
                string text = await GetDownloadWebContentAsync(url, _handler.CookieContainer);
                result = new PersonalSiteInformation(text);
                return result;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitGetAccNameFailed, new string[]
                {
                    ex.Message
                });
                return result;
            }
        }
#endif

        /// <summary>
        /// Queues creation of the personal site and does not wait for the site to exist. Returns
        /// true even when the request fails.
        /// </summary>
        public bool CreatePersonalSiteEnqueue(string accountName)
        {
            try
            {
                using (ClientContext ctx = CreateClientContext())
                {
                    ProfileLoader profileLoadeer = ProfileLoader.GetProfileLoader(ctx);
                    profileLoadeer.CreatePersonalSiteEnqueueBulk(new string[]
                    {
                            accountName
                    });
                    profileLoadeer.Context.ExecuteQuery();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitEnsureUserFailed, new string[]
                {
                    ex.Message
                });
            }
            return true;
        }

        /// <summary>
        /// A subweb is reported as a OneDrive user when its URL contains the personal-site marker.
        /// The Url is used as both the account name and the personal URL.
        /// </summary>
        public async Task EnumerateOneDriveUsers(Action<SpoUserInformation> userCallback)
        {
            try
            {
                using (ClientContext ctx = CreateClientContext())
                {
                    Web web = ctx.Web;
                    WebCollection webCollection = web.Webs;
                    ctx.Load(webCollection, (IQueryable<Web> wc) => wc.Include((Web w) => w.Url, (Web w) => w.Title));
                    ctx.ExecuteQuery();
                    IEnumerator<Web> enumerator = webCollection.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            Web onedriveWeb = enumerator.Current;
                            if (onedriveWeb.Url.IndexOf(Globals.DockitNPersonalS, StringComparison.InvariantCultureIgnoreCase) > -1)
                            {
                                userCallback(new SpoUserInformation
                                {
                                    DisplayName = onedriveWeb.Title,
                                    AccountName = onedriveWeb.Url,
                                    PersonalURL = onedriveWeb.Url,
                                    Title = onedriveWeb.Title
                                });
                            }
                        }
                    }
                    finally
                    {
                        if (enumerator != null)
                        {
                            enumerator.Dispose();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitOneDriveUsersError, new string[]
                {
                    ex.Message
                });
            }
        }

        public async Task EnumerateOneDriveUsersAndGroups(Action<SpoUserInformation> userCallback)
        {
            try
            {
                using (ClientContext ctx = CreateClientContext())
                {
                    Web web = ctx.Web;
                    WebCollection webCollection = web.Webs;
                    ctx.Load(webCollection, (IQueryable<Web> wc) => wc.Include((Web w) => w.Url, (Web w) => w.Title));
                    ctx.ExecuteQuery();
                    IEnumerator<Web> enumerator = webCollection.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            Web onedriveWeb = enumerator.Current;
                            if (onedriveWeb.Url.IndexOf(Globals.DockitNPersonalS, StringComparison.InvariantCultureIgnoreCase) > -1)
                            {
                                userCallback(new SpoUserInformation
                                {
                                    DisplayName = onedriveWeb.Title,
                                    AccountName = onedriveWeb.Url,
                                    PersonalURL = onedriveWeb.Url,
                                    Title = onedriveWeb.Title
                                });
                            }
                        }
                    }
                    finally
                    {
                        if (enumerator != null)
                        {
                            enumerator.Dispose();
                        }
                    }
                    ctx.Load(ctx.Web.SiteUsers);
                    ctx.Load(ctx.Web.SiteGroups);
                    ctx.ExecuteQuery();
                    // Marker entries with empty display names split the callback stream into
                    // sections: users by email, then groups, then users by login name.
                    userCallback(new SpoUserInformation { DisplayName = "", AccountName = Globals.DockitSin3 });
                    foreach (User user in ctx.Web.SiteUsers)
                    {
                        // Only user principals with a non-empty email are reported, in both user
                        // sections.
                        if (user.PrincipalType == Microsoft.SharePoint.Client.Utilities.PrincipalType.User && user.Email.Length > 0)
                        {
                            userCallback(new SpoUserInformation
                            {
                                DisplayName = user.Id + Globals.DockitSin1 + user.Title,
                                AccountName = user.Email
                            });
                        }
                    }
                    foreach (Group group in ctx.Web.SiteGroups)
                    {
                        userCallback(new SpoUserInformation
                        {
                            DisplayName = Globals.DockitLisp + group.LoginName ?? string.Empty,
                            AccountName = group.Title
                        });
                    }
                    userCallback(new SpoUserInformation { DisplayName = "", AccountName = Globals.DockitSin2 });
                    foreach (User user2 in ctx.Web.SiteUsers)
                    {
                        if (user2.PrincipalType == Microsoft.SharePoint.Client.Utilities.PrincipalType.User && user2.Email.Length > 0)
                        {
                            userCallback(new SpoUserInformation
                            {
                                DisplayName = user2.Id + Globals.DockitSin1 + user2.Title,
                                AccountName = user2.LoginName.Replace(Globals.DockitRomanI, Globals.DockitBackslash)
                            });
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitOneDriveUsersError, new string[]
                {
                    ex.Message
                });
            }
        }

        /// <summary>
        /// The first call fills a per-instance cache and later calls return it without any request.
        /// A failed first load leaves an empty cache, and every later call then returns an empty
        /// list.
        /// </summary>
        public async Task<List<SPPrincipalCache>> GetSiteUsersAsync()
        {
            if (_allPrincipalsCache != null)
            {
                List<SPPrincipalCache> rt = new List<SPPrincipalCache>();
                foreach (KeyValuePair<int, SPPrincipalCache> pcPair in _allPrincipalsCache)
                {
                    rt.Add(pcPair.Value);
                }
                return rt;
            }
            _allPrincipalsCache = new ConcurrentDictionary<int, SPPrincipalCache>();
            List<SPPrincipalCache> webSitePrincipals = new List<SPPrincipalCache>();
            try
            {
                using (ClientContext ctx = CreateClientContext())
                {
                    UserCollection siteUsers = ctx.Web.SiteUsers;
                    GroupCollection siteGroups = ctx.Web.SiteGroups;
                    ctx.Load(siteUsers, (UserCollection col) => col.Include((User u) => u.Id, (User u) => u.LoginName, (User u) => u.Title, (User u) => u.PrincipalType, (User u) => u.Email));
                    ctx.Load(siteGroups, (GroupCollection col) => col.Include((Group g) => g.Id, (Group g) => g.LoginName, (Group g) => g.Title, (Group g) => g.PrincipalType));
                    ctx.ExecuteQuery();
                    IEnumerator<User> enumerator = siteUsers.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            User user = enumerator.Current;
                            SPPrincipalCache pc = new SPPrincipalCache(user.Id, user.LoginName, user.Title, (SPPrincipalType)user.PrincipalType)
                            {
                                Email = user.Email
                            };
                            // TryAdd skips principals whose Id is already present, so a group that
                            // shares an id with a user is not listed twice.
                            if (_allPrincipalsCache.TryAdd(pc.Id, pc))
                            {
                                webSitePrincipals.Add(pc);
                            }
                        }
                    }
                    finally
                    {
                        if (enumerator != null)
                        {
                            enumerator.Dispose();
                        }
                    }
                    IEnumerator<Group> enumerator2 = siteGroups.GetEnumerator();
                    try
                    {
                        while (enumerator2.MoveNext())
                        {
                            Group group = enumerator2.Current;
                            SPPrincipalCache pc2 = new SPPrincipalCache(group.Id, group.LoginName, group.Title, (SPPrincipalType)group.PrincipalType);
                            if (_allPrincipalsCache.TryAdd(pc2.Id, pc2))
                            {
                                webSitePrincipals.Add(pc2);
                            }
                        }
                    }
                    finally
                    {
                        if (enumerator2 != null)
                        {
                            enumerator2.Dispose();
                        }
                    }
                    return webSitePrincipals;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitGetWebSiteUsersError, new string[]
                {
                    ex.Message
                });
            }
            return webSitePrincipals;
        }

        public SPUserQueryResult QueryUserID(string value)
        {
            return _userInfoListContainer.QueryUserID(value, SPUserQueryType.Auto);
        }

        public SPUserQueryResult QueryUserID(string value, SPUserQueryType queryType)
        {
            return _userInfoListContainer.QueryUserID(value, queryType);
        }

        public SPPrincipalCache GetPrincipalCacheById(int id)
        {
            return _userInfoListContainer.GetPrincipalCacheById(id);
        }

        /// <summary>
        /// Only a Found status resolves to a principal. Every other status gives null.
        /// </summary>
        public SPPrincipalCache GetPrincipalCacheByQueryResult(SPUserQueryResult result)
        {
            if (result.Status == SPUserQueryResultStatus.Found)
            {
                return _userInfoListContainer.GetPrincipalCacheById(result.UserId);
            }
            return null;
        }

        /// <summary>
        /// Uses the cached Web's URL, so GetWebAsync must have run first. Each request made by the
        /// context carries this instance's cookies.
        /// </summary>
        public ClientContext CreateClientContext()
        {
            ClientContext ctx = new ClientContext(Web.Url);
            ctx.ExecutingWebRequest += (object sender, WebRequestEventArgs e) =>
            {
                e.WebRequestExecutor.WebRequest.CookieContainer = _handler.CookieContainer;
            };
            return ctx;
        }
        public ClientContext CreateClientContext(string webUrl)
        {
            ClientContext ctx = new ClientContext(webUrl);
            ctx.ExecutingWebRequest += (object sender, WebRequestEventArgs e) =>
            {
                e.WebRequestExecutor.WebRequest.CookieContainer = _handler.CookieContainer;
            };
            return ctx;
        }
        public void SetCookies(System.Web.Services.Protocols.SoapHttpClientProtocol protocol)
        {
            protocol.CookieContainer = _handler.CookieContainer;
        }

        public SPWebCache Web => _web;

        public SPSiteCache Site => _site;

        /// <summary>
        /// The web at url. The first web read stays as the context's web and answers only for its
        /// own address; another address reads its own web.
        /// </summary>
        public async Task<SPWebCache> GetWebAsync(string url)
        {
            if (_web != null && string.Equals(_web.Url?.TrimEnd('/'), url.TrimEnd('/'), StringComparison.OrdinalIgnoreCase))
                return _web;
            var cache = new SPWebCache(this, new Uri(url));
            cache.ClientContext = CreateClientContext(url);
            Microsoft.SharePoint.Client.Web web = cache.ClientContext.Web;
            cache.ClientContext.Load(web);
            await cache.ClientContext.ExecuteQueryAsync();
            // The cache's id, address and title are read from the web itself.
            await cache.MountAsync();
            if (_web == null)
                _web = cache;
            return cache;
        }

        public Task<SPWebCache> GetWebAsync(string url, string webEntityName) => GetWebAsync(url);

        public string LoginName { get; private set; }

        public int UserID { get; private set; }

        public bool IsSiteAdmin { get; private set; }

        public string UserInfoListId => _userInfoListContainer.Id;

        public string UserInfoListUrl => _userInfoListContainer.ServerRelativeUrl;
        /// <summary>
        /// Tries strict unescaping first, then the more lenient UrlDecode. Returns an empty string
        /// if both throw.
        /// </summary>
        public static string UnescapeDataString(string url)
        {
            string authToken = string.Empty;
            try
            {
                authToken = Uri.UnescapeDataString(url);
                return authToken;
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitUnescapeError, new string[]
                {
                    url,
                    e.Message
                });
                try
                {
                    authToken = HttpUtility.UrlDecode(url);
                    return authToken;
                }
                catch
                {
                    authToken = string.Empty;
                    return authToken;
                }
            }
        }
        public static string GetLeftPart(string url)
        {
            try
            {
                Uri uri = new Uri(url);
                return uri.GetLeftPart(UriPartial.Authority);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Globals.DockitCalculation, Globals.DockitGetLeftPARTERROR, new string[]
                {
                    url,
                    ex.Message
                });
            }
            return url;
        }
    }
}
