/*
 * Holds the nested helper types of the SharePoint claims client, along with its term-set cache,
 * SOAP request configuration and error-message helpers. Sign-in runs through CookieEnumerator.
 * AuthenticateAsync shows a modal browser window on the WPF dispatcher. Each navigation to the
 * login host then asks BrowserSessionCookies to read the WinInet cookie store, until a FedAuth
 * cookie turns up. GetLoginPageUrlAsync posts to a site's _api/contextinfo endpoint and turns the
 * response headers into SiteInformation. ContextInformation and FormDigestCache each keep a form
 * digest with their creation time so that expiry can be judged later.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Runtime;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Windows;
using System.Windows.Controls;
using System.Xml.Linq;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.DocKIT.Utilities.SoapServiceHandlers;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext : HttpClient, ISoapWebRequestConfigurator
    {
        #region Nested classes

        /// <summary>
        /// Static wrappers over WinInet, the cookie store that the hosted browser control writes
        /// to. This is how cookies set during the interactive login become readable from managed
        /// code.
        /// </summary>
        private sealed class BrowserSessionCookies
        {
            #region Constants

            /// <summary>
            /// Passing this flag to InternetGetCookieEx makes HttpOnly cookies part of the result;
            /// without it the FedAuth cookie would not be returned.
            /// </summary>
            private const int INTERNET_COOKIE_HTTPONLY = 0x00002000;
            private const int INTERNET_OPTION_END_BROWSER_SESSION = 42;

            #endregion Constants

            #region PInvoke

            [DllImport("wininet.dll", SetLastError = true)]
            private static extern bool InternetGetCookieEx(
                string lpszUrl,
                string lpszCookieName,
                StringBuilder lpszCookieData,
                ref int lpdwSize,
                int dwFlags,
                IntPtr lpReserved);

            [DllImport("wininet.dll", SetLastError = true)]
            private static extern bool InternetSetOption(
                IntPtr hInternet,
                int dwOption,
                IntPtr lpBuffer,
                int lpdwBufferLength);

            #endregion PInvoke

            #region Instance methods

            /// <summary>
            /// Returns every cookie WinInet holds for the URL as one "name=value; name=value"
            /// string, or null when none can be read.
            /// </summary>
            public static string GetCookieHeader(string url)
            {
                // Initial buffer size in characters. The same variable is passed by reference, so
                // on failure it comes back holding the size the second attempt uses.
                int dwSize = 512;
                var strBuilder = new StringBuilder(dwSize);
                if (!InternetGetCookieEx(
                    url,
                    null,
                    strBuilder,
                    ref dwSize,
                    INTERNET_COOKIE_HTTPONLY,
                    IntPtr.Zero))
                {
                    // A negative size leaves nothing to allocate a retry buffer with, so the
                    // lookup gives up.
                    if (dwSize < 0)
                    {
                        return null;
                    }
                    // Retries exactly once with a buffer of the reported size. For example, a
                    // 1,800-character cookie string fails the 512-character first call and
                    // succeeds here.
                    strBuilder = new StringBuilder(dwSize);
                    if (!InternetGetCookieEx(
                        url,
                        null,
                        strBuilder,
                        ref dwSize,
                        INTERNET_COOKIE_HTTPONLY,
                        IntPtr.Zero))
                    {
                        return null;
                    }
                }
                return strBuilder.ToString();
            }

            /// <summary>
            /// Tells WinInet to end the current browser session for this process. Returns false and
            /// logs when the call fails or throws.
            /// </summary>
            public static bool EndBrowserSession()
            {
                bool success = true;
                try
                {
                    success = InternetSetOption(IntPtr.Zero, INTERNET_OPTION_END_BROWSER_SESSION, IntPtr.Zero, 0);
                }
                catch (Exception ex)
                {
                    success = false;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "BrowserSessionCookies", "EndBrowserSession", new string[] { ex.Message });
                }

                return success;
            }

            #endregion Instance methods
        }

        /// <summary>
        /// Runs the interactive login and extracts the resulting FedAuth cookies. _cookies stays
        /// null until a navigation yields a valid FedAuth cookie, and that null/non-null state
        /// drives both browser event handlers.
        /// </summary>
        private sealed class CookieEnumerator
        {
            #region Constants

            private const string AUTH_POST_VERB = "OPTIONS";
            private const string FED_AUTH_COOKIE_NAME = "FedAuth";
            private const string FORMS_AUTH_RETURN_URL_HEADER = "X-Forms_Based_Auth_Return_Url";
            private const string FORMS_AUTH_REQUIRED_HEADER = "X-FORMS_BASED_AUTH_REQUIRED";
            private const string WWW_AUTHENTICATE_HEADER = "WWW-Authenticate";
            private const string SERVER_HEADER = "Server";
            private const string MS_TEAM_SERVICES_HEADER = "MicrosoftSharePointTeamServices";
            private const string INVALID_ARGUMENT_EXCEPTION = "The Site URL is required.";
            private const string INVALID_LOGIN_URL_EXCEPTION = "The requested site does not appear to have claims enabled or the Login Url been set.";
            private const int WINDOW_WIDTH = 700;
            private const int WINDOW_HEIGHT = 500;
            #endregion Constants

            #region Instance construction

            public CookieEnumerator(string siteUrl, string loginPageUrl)
            {
                _siteUrl = siteUrl;
                _loginPageUrl = loginPageUrl;
            }

            #endregion Instance construction

            #region Instance methods

            /// <summary>
            /// Throws when no login page URL was supplied. Otherwise it blocks on the modal login
            /// window on the UI thread and returns whatever cookies it captured, which is null if
            /// the window closed before FedAuth appeared.
            /// </summary>
            public async Task<CookieCollection> AuthenticateAsync()
            {
                if (string.IsNullOrEmpty(_loginPageUrl))
                {
                    throw new ApplicationException(INVALID_LOGIN_URL_EXCEPTION);
                }
                // WPF windows must be created on the dispatcher thread, so the window is built
                // there and awaited rather than opened on the calling thread.
                var task = Application.Current.Dispatcher.InvokeAsync(DisplayLoginWindow);
                await task;
                return _cookies;
            }

            /// <summary>
            /// Returns the cookies for the root of the URL's host, but only when a FedAuth cookie
            /// is present. Empty input, a missing header, a missing FedAuth cookie and any
            /// exception all yield null.
            /// </summary>
            public CookieCollection GetCookies(string url)
            {
                if (string.IsNullOrWhiteSpace(url))
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "CookieEnumerator", "GetCookies", new string[] { "The Link is not valid." });
                    return null;
                }
                try
                {
                    var uri = new Uri(new Uri(url), "/");
                    //4. Try the InternetGetCookieEx function first.
                    var cookieHeader = BrowserSessionCookies.GetCookieHeader(uri.ToString());
                    if (string.IsNullOrEmpty(cookieHeader))
                    {
                        Logging.LogService.Trace(() => Logging.LogService.ActiveLogWriter.WriteLine(Guid.Empty, "CookieEnumerator", "GetCookies", new string[] { "InternetGetCookieEx() returned null. Cookies may not be available yet to the WinInet session." }));
                        return null;
                    }
                    //5. If the function succeeds with this method, try to find the Cookie that represents the STS token. This can be distinguished by the 'FedAuth' prefix at the beginning of the Cookie token. If found, break from the function.
                    // The 'FedAuth' cookie can be distributed between multiple cookie values
                    if (string.IsNullOrEmpty(cookieHeader.Split(';').FirstOrDefault(c => c.Trim().StartsWith(FED_AUTH_COOKIE_NAME))))
                    {
                        Logging.LogService.Trace(() => Logging.LogService.ActiveLogWriter.WriteLine(Guid.Empty, "CookieEnumerator", "GetCookies", new string[] { string.Format("'FedAuth' Token not found. The required cookie token is not valid.") }));
                        return null;
                    }
                    // Strips the HttpOnly and Secure words from the header before it is handed to
                    // CookieContainer.SetCookies.
                    cookieHeader = cookieHeader.Replace("HttpOnly", string.Empty).Replace("Secure", string.Empty);
                    // Kept so callers can read the raw header through CookieHeader after a
                    // successful lookup.
                    _retrievedCookieHeader = cookieHeader;
                    var container = new CookieContainer();
                    container.SetCookies(uri, cookieHeader);
                    return container.GetCookies(uri);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "CookieEnumerator", "GetCookies", new string[] { url, ex.Message });
                }
                return null;
            }


            public string CookieHeader
            {
                get { return _retrievedCookieHeader; }
            }

            /// <summary>
            /// Builds and shows the modal login window. ShowDialog blocks until the window is
            /// closed by the user or by the Navigated handler once cookies are captured.
            /// </summary>
            private void DisplayLoginWindow()
            {
                try
                {
                    var loginWindow = new Window();
                    loginWindow.Width = WINDOW_WIDTH;
                    loginWindow.Height = WINDOW_HEIGHT;
                    loginWindow.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                    loginWindow.Title = _siteUrl;
                    loginWindow.WindowState = WindowState.Normal;

                    var loginPageUri = new Uri(_loginPageUrl);
                    var browser = new WebBrowser();

                    // Cookies are only checked after a page on the login host has loaded. Pages on
                    // other hosts, such as identity-provider redirects, are passed through without
                    // a lookup.
                    browser.Navigated += (sender, navArg) =>
                    {
                        if (string.Equals(navArg.Uri.Host, loginPageUri.Host, StringComparison.InvariantCultureIgnoreCase))
                        {
                            _cookies = GetCookies(_loginPageUrl);
                        }

                        // Closing here ends ShowDialog, which returns control to AuthenticateAsync
                        // with the captured cookies.
                        if (_cookies != null)
                        {

                            loginWindow.Close();
                        }
                    };
                    // Once cookies are captured, any further navigation is cancelled so the
                    // browser does not keep redirecting while the window closes.
                    browser.Navigating += (o, e) =>
                    {
                        if (_cookies != null)
                        {
                            e.Cancel = true;
                        }
                    };
                    // Navigation starts only after the window has loaded, so the browser is
                    // already part of the displayed window when the first page arrives.
                    loginWindow.Loaded += (o, e) =>
                    {
                        browser.Navigate(_loginPageUrl);
                    };

                    DockPanel panel = new DockPanel();
                    panel.Children.Add(browser);
                    loginWindow.Content = panel;
                    loginWindow.ShowDialog();
                    // The browser is disposed only after ShowDialog returns, so it stays alive for
                    // every navigation event.
                    browser.Dispose();
                    browser = null;
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "CookieEnumerator", "GetCookies", new string[] { ex.Message });
                }
            }

            #endregion Instance methods

            #region Instance member variables

            /// <summary>
            /// Window title and login URL are fixed at construction. _cookies and
            /// _retrievedCookieHeader are filled by GetCookies.
            /// </summary>
            private readonly string _siteUrl;
            private readonly string _loginPageUrl;
            private CookieCollection _cookies;
            private string _retrievedCookieHeader;

            #endregion Instance member variables
        }

        private sealed partial class SPPrincipalManager
        {
            #region Instance construction

            /// <summary>
            /// Both lookups are concurrent dictionaries, so they can be read and written from
            /// several threads without extra locking.
            /// </summary>
            public SPPrincipalManager(SPOnlineClaimsContext context)
            {
                _context = context;
                _principalIdsByKey = new ConcurrentDictionary<string, int>();
                _allPrincipalsCache = new ConcurrentDictionary<int, SPPrincipalCache>();
            }

            #endregion Instance construction

            #region Instance methods

            /// <summary>
            /// Ids of zero or below are never looked up. Those ids and unknown ids both return
            /// null.
            /// </summary>
            public SPPrincipalCache GetPrincipalCacheById(int id)
            {
                SPPrincipalCache principal = null;
                if (id > 0)
                {
                    _allPrincipalsCache.TryGetValue(id, out principal);
                }
                return principal;
            }

            #endregion Instance methods

            #region Instance member variables

            private readonly SPOnlineClaimsContext _context;
            private readonly ConcurrentDictionary<string, int> _principalIdsByKey;
            public readonly ConcurrentDictionary<int, SPPrincipalCache> _allPrincipalsCache;

            #endregion Instance member variables
        }

        #endregion Nested classes

        #region Internal classes

        #region SiteInformation

        /// <summary>
        /// Values read from the response headers of an unauthenticated contextinfo request. Either
        /// property stays null when its header is absent.
        /// </summary>
        public sealed class SiteInformation
        {
            #region Instance construction

            public SiteInformation(HttpResponseHeaders headers)
            {
                // Header names are matched case-insensitively. When no header matches,
                // FirstOrDefault returns a default pair whose Value is null, which the following
                // check relies on.
                var loginPageUrlHeader = headers.FirstOrDefault(h => h.Key.Equals("X-FORMS_BASED_AUTH_REQUIRED", StringComparison.InvariantCultureIgnoreCase));
                if (loginPageUrlHeader.Value != null)
                {
                    LoginPageUrl = loginPageUrlHeader.Value.FirstOrDefault();
                }
                var versionHeader = headers.FirstOrDefault(h => h.Key.Equals("MicrosoftSharePointTeamServices", StringComparison.InvariantCultureIgnoreCase));
                if (versionHeader.Value != null)
                {
                    Version = versionHeader.Value.FirstOrDefault();
                }
            }

            #endregion Instance construction

            #region Instance properties

            public string LoginPageUrl { get; private set; }

            public string Version { get; private set; }

            /// <summary>
            /// Gets or sets whether the forms authentication headers are included.
            /// </summary>
            public bool IncludeFormsAuthHeaders { get; set; }

            #endregion Instance properties
        }

        #endregion SiteInformation

        #region ContextInformation

        /// <summary>
        /// Parsed result of a contextinfo call. The digest's age is measured from the moment this
        /// object is constructed, not from when the server issued the digest.
        /// </summary>
        public sealed class ContextInformation
        {
            #region Instance construction

            public ContextInformation(XPathDocument document)
            {
                var navigator = document.CreateNavigator();

                // Element paths use the "d" prefix, resolved through DefaultNamespaces. A blank or
                // missing library version is replaced by Constants.UNKNOWN.
                var libraryVersion = navigator.SelectSingleNode(@"/d:GetContextWebInformation/d:LibraryVersion", DefaultNamespaces).GetNodeValueOrEmpty();
                if (string.IsNullOrWhiteSpace(libraryVersion))
                {
                    LibraryVersion = Constants.UNKNOWN;
                }
                else
                {
                    LibraryVersion = libraryVersion;
                }
                FormDigestValue = navigator.SelectSingleNode(@"/d:GetContextWebInformation/d:FormDigestValue", DefaultNamespaces).GetNodeValueOrEmpty();
                FormDigestTimeoutSeconds = navigator.SelectSingleNode(@"/d:GetContextWebInformation/d:FormDigestTimeoutSeconds", DefaultNamespaces).ValueAsInt;
            }

            #endregion Instance construction

            #region Instance properties

            public string LibraryVersion { get; private set; }

            public string FormDigestValue { get; private set; }

            public double FormDigestTimeoutSeconds { get; private set; }

            public bool IsExpired
            {
                // Expired once no seconds remain. For example, a 1,800-second timeout created
                // 1,800 or more seconds ago reports expired.
                get { return GetRemainingExpirationSeconds <= 0; }
            }

            public double GetRemainingExpirationSeconds
            {
                get
                {
                    // Timeout minus elapsed time since construction. With a timeout of 1,800 and
                    // an object age of 600 seconds, this gives 1,200.
                    return FormDigestTimeoutSeconds - (DateTime.UtcNow.Subtract(_timeStamp).TotalSeconds);
                }
            }

            #endregion Instance properties

            #region Instance member variables

            private readonly DateTime _timeStamp = DateTime.UtcNow;

            #endregion Instance member variables
        }

        #endregion ContextInformation

        #region FormDigestValueCache

        public sealed partial class FormDigestCache
        {
            #region Instance construction

            /// <summary>
            /// Unlike ContextInformation, this cache ignores the server's timeout and applies a
            /// fixed lifetime counted from construction.
            /// </summary>
            public FormDigestCache(string formDigest)
            {
                FormDigestValue = formDigest;
            }

            #endregion Instance construction

            #region Instance properties

            public string FormDigestValue { get; private set; }

            public bool IsExpired
            {
                // Fixed lifetime of 1,500 seconds. A digest cached 1,499 seconds ago is still
                // valid, and at 1,500 seconds it is expired.
                get { return DateTime.UtcNow.Subtract(_timeStamp).TotalSeconds >= 1500; }
            }

            #endregion Instance properties

            #region Instance member variables

            private readonly DateTime _timeStamp = DateTime.UtcNow;

            #endregion Instance member variables
        }

        #endregion FormDigestValueCache

        #region GSpoUserInfo

        public sealed partial class SpoUserInformation
        {
            #region Instance construction

            /// <summary>
            /// Each "//" path takes the first matching element anywhere in the document. UserName
            /// is filled from the PersonalUrl element.
            /// </summary>
            public SpoUserInformation(XPathNavigator navigator)
            {
                UserName = navigator.SelectSingleNode(@"//d:PersonalUrl", DefaultNamespaces).GetNodeValueOrEmpty();
                AccountName = navigator.SelectSingleNode(@"//d:AccountName", DefaultNamespaces).GetNodeValueOrEmpty();
                SipAddress = navigator.SelectSingleNode(@"//d:SipAddress", DefaultNamespaces).GetNodeValueOrEmpty();
                UserProfileId = navigator.SelectSingleNode(@"//d:UserInfoPersonalSiteUniqueID", DefaultNamespaces).GetNodeValueOrEmpty();
            }

            public SpoUserInformation(string userName, string accountName, string sipAddress, string userProfileId)
            {
                UserName = userName;
                AccountName = accountName;
                SipAddress = sipAddress;
                UserProfileId = userProfileId;
            }

            #endregion Instance construction

            #region Global data members

            public string UserName { get; private set; }

            /// <summary>
            /// AccountName is the only property with a public setter, so it can be changed after
            /// construction while the others cannot.
            /// </summary>
            public string AccountName { get; set; }

            public string SipAddress { get; private set; }

            public string UserProfileId { get; private set; }

            #endregion Global data members
        }

        #endregion GSpoUserInfo

        #region PersonalSiteInformation

        public sealed partial class PersonalSiteInformation
        {
            #region Constants

            /// <summary>
            /// State holds the raw element text, so these values are strings meant for comparison
            /// against State rather than numbers.
            /// </summary>
            public const string UNINITIAZED_STATE = "0";
            public const string ENQUEUED_STATE = "1";
            public const string CREATED_STATE = "2";
            public const string DELETED_STATE = "3";

            #endregion Constants

            #region Instance construction

            /// <summary>
            /// Reads profile fields from anywhere in the document, taking the first match of each
            /// element.
            /// </summary>
            public PersonalSiteInformation(XPathNavigator navigator)
            {
                Url = navigator.SelectSingleNode(@"//d:PersonalUrl", DefaultNamespaces).GetNodeValueOrEmpty();
                State = navigator.SelectSingleNode(@"//d:PersonalSiteInstantiationState", DefaultNamespaces).GetNodeValueOrEmpty();
                ProfileID = navigator.SelectSingleNode(@"//d:UserInfoPersonalSiteUniqueID", DefaultNamespaces).GetNodeValueOrEmpty();
                LoginName = navigator.SelectSingleNode(@"//d:AccountName", DefaultNamespaces).GetNodeValueOrEmpty();
                EmailID = navigator.SelectSingleNode(@"//d:WorkEmail", DefaultNamespaces).GetNodeValueOrEmpty();
                DisplayName = navigator.SelectSingleNode(@"//d:PreferredName", DefaultNamespaces).GetNodeValueOrEmpty();
            }

            #endregion Instance construction

            #region Instance properties

            public string Url { get; private set; }

            public string State { get; private set; }

            public string ProfileID { get; private set; }

            public string LoginName { get; private set; }

            public string EmailID { get; private set; }

            public string DisplayName { get; private set; }

            #endregion Instance properties
        }

        #endregion PersonalSiteInformation

        #endregion Internal classes

        #region Properties

        /// <summary>
        /// Each read goes through _termSetCache.Value, so the list comes from that field rather
        /// than from a copy held here.
        /// </summary>
        public List<TermSet> AllTermSets
        {
            get
            {
                return _termSetCache.Value;
            }
        }
        #endregion Properties

        #region Methods

        #region Public methods

        /// <summary>
        /// Posts an empty JSON body to the site's _api/contextinfo endpoint without credentials. It
        /// builds SiteInformation from the response headers whatever the status code, so a 401
        /// response still yields the login page URL and version.
        /// </summary>
        public static async Task<SiteInformation> GetLoginPageUrlAsync(string url)
        {
            // Avoid the 500 Error
            url = url.Replace("%20", " ");
            using (var httpClient = new HttpClient())
            {
                var submissionResult = await httpClient.PostAsync(StringExtension.AppendPath(url, @"_api/contextinfo"), new StringContent("{}"));
                // On a 401 response the forms-auth flag is set explicitly to false before
                // returning.
                if (!submissionResult.IsSuccessStatusCode && submissionResult.StatusCode == HttpStatusCode.Unauthorized)
                {
                    var siteInformation = new SiteInformation(submissionResult.Headers);
                    siteInformation.IncludeFormsAuthHeaders = false;
                    return siteInformation;
                }
                return new SiteInformation(submissionResult.Headers);
            }
        }

        /// <summary>
        /// Lookups, updates and removals all key cached term data by term set id.
        /// </summary>
        public bool TryGetTermSetCache(Guid termSetId, out string value)
        {
            return _cachedTermsByTermSet.TryGetValue(termSetId, out value);
        }

        public void UpdateTermSetCache(Guid termSetId, string value)
        {
            // An existing entry is replaced by the new value, so the last update for a term set
            // wins.
            _cachedTermsByTermSet.AddOrUpdate(termSetId, value, (termId, data) => value);
        }

        public bool TryRemoveTermSetCache(Guid termSetId)
        {
            string value = null;
            // Returns false when nothing was cached for the id, so removal can be called without
            // checking first.
            return _cachedTermsByTermSet.TryRemove(termSetId, out value);
        }

        /// <summary>
        /// Gives a SOAP proxy the same credentials and cookies as this client, so SOAP calls share
        /// the authenticated session. The proxy's own cookie container is kept when the handler has
        /// none.
        /// </summary>
        public void Configure(SoapHttpClientProtocol protocol)
        {
            protocol.Credentials = _handler.Credentials;
            if (_handler.CookieContainer != null)
            {
                protocol.CookieContainer = _handler.CookieContainer;
            }
            // Only proxies implementing IHttpWebRequestConfiguration receive the forms-auth
            // setting; other proxies get credentials and cookies only.
            var configurable = protocol as IHttpWebRequestConfiguration;
            if (configurable != null)
            {
                configurable.IncludeFormsAuthAcceptedHeader = IncludeFormsAuthHeaders;
            }
        }

        /// <summary>
        /// Always adds the X-FORMS_BASED_AUTH_ACCEPTED header. Its value is "f" when
        /// IncludeFormsAuthHeaders is true and "t" otherwise.
        /// </summary>
        public void Configure(WebRequest request)
        {
            if (IncludeFormsAuthHeaders)
            {
                request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f");
            }
            else
            {
                request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t");
            }
        }

        /// <summary>
        /// Reads the text of the error/message element from a response body. Content that is not
        /// XML, or that lacks either element, makes this throw.
        /// </summary>
        public async Task<string> GetMessage(HttpResponseMessage response)
        {
            string content = await response.Content.ReadAsStringAsync();
            // Removing default namespace declarations lets the unqualified names "error" and
            // "message" match the elements.
            var replaceXmlns = Regex.Replace(content, @"xmlns="".*?""", "");
            var msg = XDocument.Parse(replaceXmlns);
            var value = msg.Element("error").Element("message").Value;
            return value;
        }

        /// <summary>
        /// Returns the part of the value after the last match of the search string, or the whole
        /// value when there is no match. Any exception is logged and the input returned unchanged.
        /// </summary>
        public static string GetTrimmedLoginName(string value)
        {
            try
            {
                int index = value.LastIndexOf("");
                if (index > -1)
                {
                    return value.Substring(index + 1);
                }
                return value;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPOnlineClaimsContext", "", new string[] { ex.Message });
            }
            return value;
        }

        #endregion Public methods

        #region Private methods

        /// <summary>
        /// Logs the client's BaseAddress next to _web.Url so the two addresses can be compared in
        /// the log.
        /// </summary>
        private void PrintLog()
        {
            LogService.ActiveLogWriter.WriteLine(Guid.Empty, "SPOnlineClaimsContext", "ControlTemplate", new string[] { "BaseAddress and Url : ", this.BaseAddress.ToString(), _web.Url });
        }


        #endregion Private methods

        #endregion Methods
    }
}
