/*
 * Reads users, personal site details and cached web data from a SharePoint Online site over HTTP,
 * with the context itself acting as the HttpClient. XML responses are loaded into an XPathDocument
 * and queried through the shared DefaultNamespaces prefixes. JSON responses are deserialized into
 * SPWebCache. Two user listings page through the site user info list with OData $skip and $top,
 * and they pass each user to a caller callback instead of returning a collection. Most methods log
 * failures and return null, empty or false. The web cache fetch and the group listing have no
 * catch of their own, so their exceptions reach the caller.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using System.Web;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities.SoapServiceHandlers;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext : HttpClient, ISoapWebRequestConfigurator
    {
        /// <summary>
        /// Returns the response body as an in-memory XPathDocument, or null after logging. A
        /// non-success status and a caught exception both fall through to the throwException check
        /// at the end, so callers that pass true get a single ApplicationException type for every
        /// failure.
        /// </summary>
        private async Task<XPathDocument> GetDocumentFromServerAsync(string relativeUrl, bool throwException)
        {
            try
            {
                LogService.Trace(() => System.Diagnostics.Trace.WriteLine($"SPOnlineClaimsContext.GetDocumentFromServerAsync: {relativeUrl}"));
                // A relative URL resolves against this client's BaseAddress, which is also the
                // value the failure message below prefixes.
                using (var response = await this.GetAsync(relativeUrl))
                {
                    if (response.IsSuccessStatusCode)
                    {
                        using (var stream = await response.Content.ReadAsStreamAsync())
                        {
                            // XPathDocument reads the whole stream in its constructor, so the
                            // stream can be disposed as soon as this returns.
                            return new XPathDocument(stream);
                        }
                    }
                    else
                    {
                        // Unlike the catches, this logs the resolved request URI rather than the
                        // relativeUrl argument.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "Fails in getting relative url result, Status code returned -", new string[] { response.StatusCode.ToString(), response.ReasonPhrase, response.RequestMessage.RequestUri.ToString() });
                    }
                }
            }
            catch (HttpRequestException exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "Fails in getting relative url result, Status code returned -", new string[] { relativeUrl, exception.Message });
            }
            catch (Exception exception)
            {
                // This also catches XML parse errors from the XPathDocument constructor, so
                // malformed content is handled the same way as a failed request.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "Fails in getting relative url result, Status code returned -", new string[] { relativeUrl, exception.Message });
            }
            if (throwException)
                throw new ApplicationException(string.Format("url returned no result:{0}{1}", this.BaseAddress.ToString(), relativeUrl));
            return null;
        }

        /// <summary>
        /// Sends a GET, not a HEAD, and reports only whether the status was a success code. The
        /// response is disposed unread, and any exception is logged and reported as false.
        /// </summary>
        private async Task<bool> TryHeadServerAsync(string relativeUrl)
        {
            try
            {
                using (var response = await this.GetAsync(relativeUrl))
                {
                    return response.IsSuccessStatusCode;
                }
            }
            catch (HttpRequestException exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "Fails in request url -", new string[] { relativeUrl, exception.Message });
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "Fails in request url -", new string[] { relativeUrl, exception.Message });
            }
            return false;
        }

        /// <summary>
        /// Maps a missing profile to an empty string, so callers never receive null here.
        /// </summary>
        private async Task<string> GetPersonalSiteUrlFromLoginNameAsync(string accountName)
        {
            var personalSiteInformation = await GetPersonalSiteInformation(accountName);
            return personalSiteInformation == null ? string.Empty : personalSiteInformation.Url;
        }

        /// <summary>
        /// Returns null when the lookup fails or the response has no properties entry, because
        /// every exception is caught and logged.
        /// </summary>
        public async Task<SPOnlineClaimsContext.PersonalSiteInformation> GetPersonalSiteInformation(
          string accountName)
        {
            PersonalSiteInformation siteInformation = null;
            try
            {
                // The account name goes through Quoted and URL encoding because it travels as the
                // value of the @v alias parameter in the query string.
                string encodedAccountName = HttpUtility.UrlEncode(accountName.Quoted());
                // Passing true makes any failed request throw, and the catch below turns that into
                // a null result.
                var spoDocument = await this.GetDocumentAsync(string.Format("{0}/_api/SP.UserProfiles.PeopleManager/GetPropertiesFor(accountName=@v)?@v={1}", this.Web.Url, encodedAccountName), true);
                // Only the first properties entry is used, even if more are present.
                var propertiesIterator = spoDocument.CreateNavigator().Select("/entry/content/m:properties", DefaultNamespaces);
                if (propertiesIterator.MoveNext())
                    siteInformation = new SPOnlineClaimsContext.PersonalSiteInformation(propertiesIterator.Current);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "Fails in getting personal site for", new string[] { ex.Message });
            }
            return siteInformation;
        }

        /// <summary>
        /// Pages through the site user list in batches of 50, ordered by Title, and hands each user
        /// whose Title does not contain the system account name to the callback. Does nothing when the
        /// callback is null. All failures are logged and never reach the caller.
        /// </summary>
        public async Task GetAllUsersAsync(Action<SpoUserInformation> userCallback)
        {
            if (userCallback != null)
            {
                // This is the $skip offset. After a successful batch it advances by the count the
                // server reports, not by batchSize.
                int skipToken = 0;
                int batchSize = 50;
                // The -1 starting value is kept if the first batch fails, which makes the loop
                // condition false and stops paging.
                int count = -1;
                int nextToken = -1;
                try
                {
                    while (true)
                    {
                        string apiUrl = $"{Web.Url.TrimEnd('/')}/_api/web/siteuserinfolist/items?$select=Id,Title,EMail,JobTitle,UserName&$skip={skipToken}&$top={batchSize}&$inlinecount=allpages&$orderby=Title";
                        try
                        {
                            var results = await this.GetDocumentAsync(apiUrl, throwException: true).ConfigureAwait(false);
                            var navigator = results.CreateNavigator();
                            var iterator = navigator.Select("/entry/content/m:properties", DefaultNamespaces);
                            // If the count node is missing, SelectSingleNode returns null and this
                            // line throws. The inner catch then treats the whole batch as failed.
                            // A missing next value ends the paging after this batch.
                            count = navigator.SelectSingleNode("/entry/content/m:properties/d:__count", DefaultNamespaces).ValueAsInt;
                            // A missing next node yields 0, and no skip value is below 0, so
                            // paging stops after this batch.
                            nextToken = navigator.SelectSingleNode("/entry/content/m:properties/d:__next", DefaultNamespaces)?.ValueAsInt ?? 0;
                            // The offset moves before the records are read, so failures on
                            // individual records never change where the next page starts.
                            skipToken += count;
                            while (iterator.MoveNext())
                            {
                                try
                                {
                                    var node = iterator.Current;
                                    var id = node.SelectSingleNode("d:Id", DefaultNamespaces).GetNodeValueOrEmpty();
                                    var name = node.SelectSingleNode("d:Title", DefaultNamespaces).GetNodeValueOrEmpty();
                                    var email = node.SelectSingleNode("d:EMail", DefaultNamespaces).GetNodeValueOrEmpty();
                                    var login = node.SelectSingleNode("d:UserName", DefaultNamespaces).GetNodeValueOrEmpty();
                                    // This is a case-insensitive substring match on Title, so any
                                    // display name that contains the system account name is also
                                    // dropped.
                                    if (name.IndexOf(@"SHAREPOINT\system", StringComparison.InvariantCultureIgnoreCase) != -1)
                                    {
                                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, "SPO Client Context", "getting all users", new string[] { "Removing system user from list.", id, name, email, login });
                                    }
                                    else
                                    {
                                        userCallback(new SpoUserInformation(id, name, email, login));
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Only this record is skipped. The loop goes on with the rest
                                    // of the batch.
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "getting all users", new string[] { "User Record:", Web.Url, apiUrl, ex.Message });
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failed page is stepped over by batchSize. Count and nextToken keep
                            // the previous page's values, so the loop test below uses stale
                            // numbers.
                            skipToken = skipToken + batchSize;
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "getting all users", new string[] { Web.Url, apiUrl, ex.Message });
                        }
                        // Example: if pages report counts of 50, 50 and 20 and a next value of
                        // 120, the offset becomes 50 and then 100, and both are below 120, so
                        // paging continues. The third page brings the offset to 120, which is not
                        // below 120, so the loop stops.
                        if (count > 0 && skipToken < nextToken)
                        {
                            continue;
                        }
                        else
                        {
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The outer catch stops all paging. Callbacks already made for earlier users
                    // are not undone.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "getting all users", new string[] { Web.Url, ex.Message });
                }
            }
        }

        /// <summary>
        /// Uses the same paging and failure handling as GetAllUsersAsync but has no system account
        /// filter, so every parsed record reaches the callback.
        /// </summary>
        public async Task GetAllSiteUsersAsync(Action<SpoUserInformation> userCallback)
        {
            if (userCallback != null)
            {
                int skipToken = 0;
                int batchSize = 50;
                int count = -1;
                int nextToken = -1;
                try
                {
                    while (true)
                    {
                        string apiUrl = $"{Web.Url.TrimEnd('/')}/_api/web/siteuserinfolist/items?$select=Id,Title,EMail,JobTitle,UserName&$skip={skipToken}&$top={batchSize}&$inlinecount=allpages&$orderby=Title";
                        try
                        {
                            var results = await this.GetDocumentAsync(apiUrl, throwException: true).ConfigureAwait(false);
                            var navigator = results.CreateNavigator();
                            var iterator = navigator.Select("/entry/content/m:properties", DefaultNamespaces);
                            count = navigator.SelectSingleNode("/entry/content/m:properties/d:__count", DefaultNamespaces).ValueAsInt;
                            nextToken = navigator.SelectSingleNode("/entry/content/m:properties/d:__next", DefaultNamespaces)?.ValueAsInt ?? 0;
                            skipToken += count;
                            while (iterator.MoveNext())
                            {
                                try
                                {
                                    var node = iterator.Current;
                                    var id = node.SelectSingleNode("d:Id", DefaultNamespaces).GetNodeValueOrEmpty();
                                    var name = node.SelectSingleNode("d:Title", DefaultNamespaces).GetNodeValueOrEmpty();
                                    var email = node.SelectSingleNode("d:EMail", DefaultNamespaces).GetNodeValueOrEmpty();
                                    var login = node.SelectSingleNode("d:UserName", DefaultNamespaces).GetNodeValueOrEmpty();
                                    userCallback(new SpoUserInformation(id, name, email, login));
                                }
                                catch (Exception ex)
                                {
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "getting all users", new string[] { "User Record:", Web.Url, apiUrl, ex.Message });
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // A page that fails is skipped by batchSize in the same way as in
                            // GetAllUsersAsync, so its users are never delivered.
                            skipToken = skipToken + batchSize;
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "getting all users", new string[] { Web.Url, apiUrl, ex.Message });
                        }
                        if (count > 0 && skipToken < nextToken)
                        {
                            continue;
                        }
                        else
                        {
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "getting all users", new string[] { Web.Url, ex.Message });
                }
            }
        }

        /// <summary>
        /// MountAsync must finish before the cache is read. ToList returns a new list of the cached
        /// principals, detached from the manager's dictionary.
        /// </summary>
        public async Task<List<SPPrincipalCache>> GetAllUserGroupsAsync()
        {
            var principalManager = new SPPrincipalManager(this);
            await principalManager.MountAsync();
            return principalManager._allPrincipalsCache.Values.ToList();
        }

        /// <summary>
        /// Fetches a URL and deserializes its JSON body into SPWebCache. Any non-success status
        /// returns null. Exceptions from the request or from deserialization are not caught here.
        /// </summary>
        private async Task<SPWebCache> ExecuteFetchWebCacheRequestAsync(string url)
        {
            LogService.Trace(() => System.Diagnostics.Trace.WriteLine($"SPOnlineClaimsContext.ExecuteFetchWebCacheRequestAsync: {url}"));
            using (var response = await this.GetAsync(url))
            {
                if (response.IsSuccessStatusCode)
                {
                    using (var stream = await response.Content.ReadAsStreamAsync())
                    {
                        string serializeContent;
                        using (var reader = new StreamReader(stream))
                        {
                            serializeContent = reader.ReadToEnd();
                        }

                        // The whole body is read into a string first because JsonDeserialize takes
                        // text rather than a stream.
                        return (SPWebCache)serializeContent.JsonDeserialize(typeof(SPWebCache));
                    }
                }
                else
                {
                    //Log only if status code is not equal to 404
                    if (response.StatusCode != HttpStatusCode.NotFound)
                    {
                        // Every non-success status other than 404 is written to the error log with
                        // the status, reason and resolved URI.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPO Client Context", "Fails in getting relative url result, Status code returned -", new string[] { response.StatusCode.ToString(), response.ReasonPhrase, response.RequestMessage.RequestUri.ToString() });
                    }
                    else
                    {
                        // A 404 goes only to the trace output, so a missing resource does not add
                        // entries to the error log.
                        LogService.Trace(() => System.Diagnostics.Trace.WriteLine($"SPOnlineClaimsContext.ExecuteFetchWebCacheRequestAsync Error: {url}"));
                    }
                }
            }
            // Callers cannot tell a 404 from other failures by this return value alone.
            return null;
        }
    }
}
