/*
 * Builds authenticated SharePoint Online contexts and posts list alerts through them. CreateAsync
 * resolves the site's login page, gets claims cookies either from a fresh sign-in or from a parent
 * context, then walks the url back to the web's root before building the context and storing it in
 * CurrentContext. GetCookieContainer runs the same sign-in on its own and records the cookie
 * header in CookieHeaders. SetAlertAsync reuses the context's cookie container and a form digest
 * to send a form POST to the web's Updates.ashx handler.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities.SoapServiceHandlers;
using System.Net.Http;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Data;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Disposable HTTP client for accessing SharePoint Online claims auth sites
    /// </summary>
    public partial class SPOnlineClaimsContext : HttpClient, ISoapWebRequestConfigurator

    {
        #region Public Static Methods

        /// <summary>
        /// Builds a ready context for a url; when parentContext is given, its authentication is
        /// reused and no new sign-in happens.
        /// </summary>
        public static async Task<SPOnlineClaimsContext> CreateAsync(string url, SPOnlineClaimsContext parentContext, bool showLoginDialog)

        {
            // The url is unescaped first, so the login lookup, the path search and the web-url
            // probe all see the same decoded form.
            url = UnescapeDataString(url);
            var siteUrl = GetLeftPart(url);

            // siteInfo supplies the login page url and the version and forms-auth flag copied onto
            // the new context at the end.
            var siteInfo = await GetLoginPageUrlAsync(url);

            var cookieContainer = new CookieContainer();
            var cookieHeader = default(String);

            // With no parent, a sign-in session is opened against the login page found for this
            // url.
            if (parentContext == default(SPOnlineClaimsContext))
            {
                var authSession = new CookieEnumerator(url, siteInfo.LoginPageUrl);
                // When showLoginDialog is true the user signs in interactively; otherwise the
                // session's existing cookies for the login page are read.
                var cookies = showLoginDialog ? await authSession.AuthenticateAsync() : authSession.GetCookies(siteInfo.LoginPageUrl);

                // A null collection only logs a warning, and creation goes on with an empty cookie
                // container.
                if (cookies == default(CookieCollection))
                    LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Resources.Text.SharePointContext, Resources.Text.MsOnlineLoginFailed, Resources.Text.MsOnlineLoginFailedHint);
                else
                    cookieContainer.Add(cookies);

                // The session's cookie header is kept so it can become the new context's FedAuth
                // value.
                cookieHeader = authSession.CookieHeader;
                authSession = null;
            }
            else
            {
                // A parent signed in with credentials is re-authenticated from its stored user
                // name and password, and the helper's container replaces the empty one.
                if (parentContext._authenticationMode == SPAuthenticationMode.MsOnlineWithCredentials)
                {
                    var networkCredential = (NetworkCredential)parentContext._credentials;
                    var onlineHelper = new MsOnlineClaimsHelper(url, networkCredential.UserName, networkCredential.Password);
                    cookieContainer = onlineHelper.CookieContainer;
                }
                else
                {
                    // Any other parent mode copies the parent's FedAuth cookie header onto the
                    // site root.
                    cookieContainer.SetCookies(new Uri(siteUrl), parentContext.FedAuth);
                }
            }

            // Everything from the web path indicator onward is dropped, so the probe below starts
            // from the part before that indicator.
            var indexOfWeb = url.IndexOf(Resources.Text.WebPathIndicator, StringComparison.InvariantCultureIgnoreCase);

            if (indexOfWeb > -1)
                url = url.Substring(0, indexOfWeb);

            // Trim tailing slash if any

            url = url.TrimEnd(new[] { '/' });

            // Attempt to get web url
            var webUrl = await GetWebRelativeUrl(url, cookieContainer);

            // If a web-relative url was resolved, the site root plus that path replaces the
            // trimmed url; otherwise the trimmed url is used as is.
            if (!String.IsNullOrWhiteSpace(webUrl))
            {
                url = siteUrl + webUrl;
            }

            var handler = new HttpClientHandler { CookieContainer = cookieContainer };
            var context = new SPOnlineClaimsContext(new Uri(url), handler);

            // These values are set before EnsureSPOnlineClaimsContext runs, so that call sees the
            // version, the forms-auth flag and the FedAuth header.
            context._onlineVersion = siteInfo.Version;
            context._includeFormsAuthHeaders = siteInfo.IncludeFormsAuthHeaders;
            context.FedAuth = cookieHeader;

            await context.EnsureSPOnlineClaimsContext();

            // The new context becomes the shared CurrentContext only after its setup has finished.
            CurrentContext = context;

            return context;

        }

        #endregion

        /// <summary>
        /// Posts an alert subscription to the web's Updates.ashx handler and returns true only when
        /// a response came back.
        /// </summary>
        public async Task<bool> SetAlertAsync(Dictionary<string, string> result, string listGUID, string alertTitle,
            string alertDeliveryChannel, string alertEventType, string AlertFilter, string alertAlwaysNotify,
            string alertFreq, string day, string time)
        {
            HttpWebRequest request = null;
            Stream requestStream = null;

            HttpWebResponse response = null;
            bool rsp = false;
            try
            {

                int postLength = 0;
                byte[] data = null;
                // result must hold ListID, ItemID and UserID; a missing key throws inside the try,
                // so the method returns false.
                string request2 = "<AddAlert ListID='" + result["ListID"].ToString().DoubleQuoted() + "' ItemID='" + result["ItemID"].ToString().DoubleQuoted() + "' WebID='" + this.Web.ID.ToString().DoubleQuoted() + "' AssignedTo='" + result["UserID"].ToString().DoubleQuoted() + "'>" +
                        "<SetVar Name='ListID'>" + result["ListID"].ToString().DoubleQuoted() + "</SetVar>" +
                        "<SetVar Name='AlertTime'>AnyTime</SetVar>" +
                        "<SetVar Name='ImmediateFrequency'>False</SetVar></AddAlert>";

                // The whole AddAlert XML goes into a single url-encoded NewValue form field.
                string newValue = "NewValue=" + HttpUtility.UrlEncode(request2);

                request = (HttpWebRequest)WebRequest.Create(this.Web.Url + "/_layouts/Updates.ashx?op=Execute&List=" + HttpUtility.UrlEncode(listGUID));
                request.ContentType = "application/x-www-form-urlencoded; charset=utf-8";
                request.Method = "POST";
                request.Referer = this.Web.Url + "/_layouts/Updates.aspx";
                request.Headers.Add("X-Forms_Base_Version", "1.0");
                request.Headers.Add("X-Forms_Base_Method", "1.0");
                request.Headers.Add("X-SharePoint_URL", "http://intranet.example");
                request.Headers.Add("X-Requested-With", "XMLHttpRequest");
                request.UserAgent = "Mozilla";
                request.Headers.Add("Accept-Language", "en-US");
                request.KeepAlive = true;

                // The context's own request configuration is applied before the form digest is
                // fetched and the body is written.
                this.Configure(request);

                // A fresh form digest is fetched for each call and sent as FormDigestValue in the
                // body.
                var formDigest = await this.GetFormDigestAsync();

                String s = "restrictedWebCommands=true&FormDigestValue=" + formDigest +
                    "&cmd=Update&Type=Alert&" +
                    "Alert_SendRequestTitle=" + HttpUtility.UrlEncode(alertTitle) +
                    "&" + newValue +
                    "&Alert_SendRequest_DelChannel=" + HttpUtility.UrlEncode(alertDeliveryChannel) +
                    "&Alert_SendRequestOnlyUnAckEvt=" + "No" +
                    "&Alert_SendRequestChgType=" + HttpUtility.UrlEncode(alertEventType) +
                    "&Alert_SendRequest_Filter=" + AlertFilter +
                    "&Alert_SendRequest_AlwaysNotify=" + HttpUtility.UrlEncode(alertAlwaysNotify) +
                    "&Alert_SendRequest_Freq=" + HttpUtility.UrlEncode(alertFreq) +
                    "&Alert_SendRequest_Day=" + HttpUtility.UrlEncode(day) +
                    "&Alert_SendRequest_Time=" + HttpUtility.UrlEncode(time) +
                    "&Alert_SendRequest_Time_immediate=" + "on";

                data = System.Text.Encoding.UTF8.GetBytes(s);
                postLength = data.Length;

                // The request reuses the context's cookie container, so it carries the same claims
                // cookies as the HttpClient.
                request.CookieContainer = this._handler.CookieContainer;

                requestStream = await request.GetRequestStreamAsync();

                int l = 0;

                // The body is written in 4096-byte chunks; a 10000-byte body goes out as 4096,
                // 4096 and then the last 1808 bytes.
                while (postLength > 0)
                {
                    if (postLength > 4096)
                    {
                        requestStream.Write(data, l, 4096);
                        postLength -= 4096;
                        l += 4096;
                    }
                    else
                    {
                        requestStream.Write(data, l, postLength);
                        break;
                    }
                }

                data = null;
                requestStream.Close();

                // GetResponse throws for error status codes, so reaching rsp = true means the
                // server gave a success response; the body is never read.
                response = (HttpWebResponse)request.GetResponse();
                var responseStream = response.GetResponseStream();
                data = null;
                newValue = null;
                rsp = true;
            }
            catch (Exception ex)
            {

            }
            finally
            {
                // The response is closed in every case, even when the post failed.
                if (response != null)
                {
                    response.Close();
                    response = null;
                }
                if (request != null)
                {
                    request = null;
                }
            }
            // This returns true only when the post completed, and any exception thrown inside
            // the try is swallowed.
            return rsp;
        }


        #region Private Methods

        #region Private Static Methods

        //Returns a Cookie Container of SharePoint Online claims cookies

        public static async Task<CookieContainer> GetCookieContainer(string url, bool showLoginDialog)

        {
            // Runs the same sign-in as CreateAsync without a parent context, but returns only the
            // cookie container.
            var unescapedUrl = UnescapeDataString(url);

            GetLeftPart(unescapedUrl);

            // siteInfo's login page url becomes the sign-in target.
            var siteInfo = await GetLoginPageUrlAsync(unescapedUrl);

            var cookieContainer = new CookieContainer();


            var authSession = new CookieEnumerator(unescapedUrl, siteInfo.LoginPageUrl);
            var cookies = showLoginDialog ? await authSession.AuthenticateAsync() : authSession.GetCookies(siteInfo.LoginPageUrl);

            // The header is stored under the url as passed in, not its unescaped form, so lookups
            // must use that same string.
            CookieHeaders[url] = authSession.CookieHeader;

            // A failed sign-in only logs a warning and returns an empty container.
            if (cookies == default(CookieCollection))
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Resources.Text.SharePointContext, Resources.Text.MsOnlineLoginFailed, Resources.Text.MsOnlineLoginFailedHint);
            else
                cookieContainer.Add(cookies);

            authSession = null;

            return cookieContainer;
        }

        // Resolves the server relative url of the web

        private static async Task<string> GetWebRelativeUrl(string url, CookieContainer container)

        {
            // webUrl stays empty when no level of the url answers with a valid response.
            var webUrl = string.Empty;

            using (var handler = new HttpClientHandler() { CookieContainer = container })
            using (var client = new HttpClient(handler))
            {
                // Each pass asks the web service at the current url; on failure the last path
                // segment is dropped and the call is tried again.
                while (true)
                {
                    var getRelativeWebUrl = string.Format(Resources.Text.RelativeWebServicesAsmx, url);

                    using (var getRelativeWebUrlResponse = await client.GetAsync(getRelativeWebUrl))
                    {
                        // A success status is not enough; the content must also pass
                        // IsValidClaimsResponse before it is parsed.
                        if (getRelativeWebUrlResponse.IsSuccessStatusCode && IsValidClaimsResponse(getRelativeWebUrlResponse.Content))

                        {
                            using (var stream = await getRelativeWebUrlResponse.Content.ReadAsStreamAsync())
                            {
                                var webDocument = new XPathDocument(stream);
                                var webNavigator = webDocument.CreateNavigator();
                                // The server-relative web url is read from the response XML by
                                // XPath; a missing node yields an empty string.
                                webUrl = webNavigator.SelectSingleNode(Resources.Text.RelativeWebUrlXPath, DefaultNamespaces).GetNodeValueOrEmpty();
                            }

                            break;
                        }

                        var lastIndex = url.LastIndexOf(Resources.Text.ForwardSlash);

                        // The loop ends once the last separator lies at index 7 or earlier, so the
                        // url is never cut into its start.
                        if (lastIndex <= 7)
                            break;

                        url = url.Substring(0, lastIndex);
                    }
                }
            }

            // The returned path is appended to the site root by CreateAsync.
            return webUrl;
        }

        #endregion
        #endregion Methods
    }
}
