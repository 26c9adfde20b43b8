/*
 * Sends SharePoint REST requests through SPOnlineClaimsContext and turns the XML responses into
 * XPathDocuments or simple results. Some methods take the context as a parameter, and others use
 * SPOnlineClaimsContext.CurrentContext. Requests that post or delete first await
 * GetFormDigestAsync and attach the digest as a header. After a successful response, the CAML and
 * ensure-user paths pass it to CacheFormDigestIfAvailable. GetListsAsync and the create, merge and
 * delete helpers let exceptions propagate. The remaining methods catch them, log the message, and
 * return null or a not-found tuple.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Runtime.CompilerServices;
using System.Text;
using System.Xml;
using System.Xml.XPath;
using Core.SharePoint;
using Newtonsoft.Json;
using Pelvera.Dockit.Planner.Core.Utilities;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    internal static class RestApiHelper
    {
        #region list methods
        /// <summary>
        /// Posts a CAML query scoped to serverRelativeUrl and returns the parsed response. A
        /// non-success status returns null without logging; an exception is logged and also returns
        /// null, so callers must handle null.
        /// </summary>
        internal async static System.Threading.Tasks.Task<XPathDocument> GetDocumentByCamlQueryAsync(string webUrl, string listId, string serverRelativeUrl, bool IsNext, int fsObjType, int activityRowIndex, Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext context)
        {
            XPathDocument document = null;
            try
            {
                String endPointUrl = String.Format(ku.dkl(), webUrl, listId);
                // The digest is fetched before the body is built because it goes into a content
                // header below.
                var requestDigest = await context.GetFormDigestAsync().ConfigureAwait(false);
                String pagingQueryStringOptions = string.Empty;
                // IsNext picks which of two paging formats receives activityRowIndex; both embed
                // the same index.
                if (IsNext)
                {
                    pagingQueryStringOptions = string.Format(ku.dkm(), activityRowIndex);
                }
                else
                {
                    pagingQueryStringOptions = string.Format(ku.dkn(), activityRowIndex);
                }
                // The generic body types nest the query text, the folder URL, a paging part (a
                // second query plus the options chosen above) and a string formatted from
                // fsObjType. Json.NET serializes the whole body as UTF-8.
                var httpContent = new StringContent(JsonConvert.SerializeObject(new ODataRequestBody<CamlQueryBody<Query<string>, string, Paging<Query<string>, string>, string>>(new CamlQueryBody<Query<string>, string, Paging<Query<string>, string>, string>(new Query<string>(ku.dko()), serverRelativeUrl, new Paging<Query<string>, string>(new Query<string>(ku.dkp()), pagingQueryStringOptions), String.Format(ku.dkq(), fsObjType)))), Encoding.UTF8, ku.dkg());
                httpContent.Headers.Add(ku.dcw(), requestDigest);
                httpContent.Headers.Add(ku.dke(), ku.cpg());
                // Replacing ContentType discards the charset parameter StringContent set, leaving
                // only the parameter added on the next line.
                httpContent.Headers.ContentType = new MediaTypeHeaderValue(ku.dkg());
                httpContent.Headers.ContentType.Parameters.Add(new NameValueHeaderValue(ku.dkh(), ku.dki()));
                // XPathDocument reads the whole stream in its constructor, so the document stays
                // usable after the response is disposed at the end of this block.
                using (var response = await context.PostAsync(endPointUrl, httpContent))
                {
                    if (response.IsSuccessStatusCode)
                    {
                        var responseStream = await response.Content.ReadAsStreamAsync();
                        document = new XPathDocument(responseStream);
                        context.CacheFormDigestIfAvailable(response);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ku.deg(), ku.dkr(), ex.Message);
            }
            return document;
        }

        /// <summary>
        /// Uses CurrentContext rather than a passed context. Any exception is logged and turned
        /// into a null result.
        /// </summary>
        internal async static System.Threading.Tasks.Task<XPathDocument> GetDocumentByFolderUrlAsync(string requestUri)
        {
            XPathDocument document = null;
            try
            {
                document = await Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(requestUri, false);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ku.deg(), ku.deh(), ex.Message);
            }
            return document;
        }
        #endregion

        #region webs methods

        /// <summary>
        /// Fetches the web's list feed and, for each entry whose boolean flag node is false, builds
        /// one request URI and awaits traversor on it. The entries are processed one at a time in
        /// feed order. Nothing is caught here, so a missing node or a failing traversor stops the
        /// walk and propagates.
        /// </summary>
        internal async static System.Threading.Tasks.Task GetListsAsync(Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext context, String webUrl, System.Func<String, System.Threading.Tasks.Task> traversor)
        {
            System.Xml.XPath.XPathDocument doc = await context.GetDocumentAsync(
                                                      String.Format(ku.dek(), webUrl), false);
            System.Xml.XPath.XPathNodeIterator listNode = doc.CreateNavigator()
                                                             .Select(ku.bjt(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces);

            foreach (System.Xml.XPath.XPathNavigator navigator in listNode)
            {
                if (!navigator.SelectSingleNode(ku.Ξ(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).ValueAsBoolean)
                {
                    System.Int32 baseTemplateId = navigator.SelectSingleNode(ku.Η(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).ValueAsInt;
                    String serverRelativeUrl = navigator.SelectSingleNode(ku.del(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).Value;

                    String requestUri = System.String.Empty;
                    // Base template 1 uses the server-relative URL as is. Every other template
                    // first drops its final four characters, for example "/web/LibAbcd" becomes
                    // "/web/Lib". A URL shorter than four characters throws
                    // ArgumentOutOfRangeException.
                    if (baseTemplateId == 1)
                    {
                        requestUri = String.Format(ku.dem(), webUrl, serverRelativeUrl);
                    }
                    else
                    {
                        serverRelativeUrl = serverRelativeUrl.Substring(0, serverRelativeUrl.Length - 4);
                        requestUri = String.Format(ku.den(), webUrl, serverRelativeUrl);     
                    }                    
                    await traversor.Invoke(requestUri);
                }               
            }
        }

        /// <summary>
        /// Returns (found, value of the node selected by ku.ª(), base template) for the first entry
        /// whose decoded URL matches listEntityName, ignoring case, or (false, "", -1) otherwise.
        /// An error on one entry is logged with that entry's XML, and the loop moves on to the next
        /// entry.
        /// </summary>
        internal async static System.Threading.Tasks.Task<Tuple<bool, string, int>> CheckIfListExistsAsync(Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext context, String webUrl, String listEntityName)
        {
            try
            {
                System.Xml.XPath.XPathDocument doc = await context.GetDocumentAsync(
                                      String.Format(ku.dek(), webUrl), false);
                System.Xml.XPath.XPathNodeIterator listNode = doc.CreateNavigator()
                                                             .Select(ku.bjt(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces);

                foreach (System.Xml.XPath.XPathNavigator navigator in listNode)
                {
                    try
                    {
                        // XmlConvert.DecodeName turns _xHHHH_ escape sequences back into the
                        // characters they encode before the comparison.
                        String listUrl = System.Xml.XmlConvert.DecodeName(navigator.SelectSingleNode(ku.del(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty());
                        Int32 baseTemplateId = navigator.SelectSingleNode(ku.Η(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).ValueAsInt;
                        if (listUrl.Equals(listEntityName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            return Tuple.Create(true, navigator.SelectSingleNode(ku.ª(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty(), baseTemplateId);
                        }
                        if (baseTemplateId != 1) // base template id is not equal to 1, then it is library
                        {
                            String serverRelativeUrl = string.Empty;
                            // When the suffix matches, the last four characters are removed
                            // whatever the suffix's own length. Otherwise only the segment after
                            // the last '/' is kept, so "/sites/a/Docs" gives "Docs". A URL with
                            // neither leaves an empty name, which never matches.
                            if (listUrl.EndsWith(ku.с(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                serverRelativeUrl = listUrl.Remove(listUrl.Length - 4);
                            }
                            else if (listUrl.IndexOf('/') > -1)
                            {
                                Int32 lastIndex = listUrl.LastIndexOf('/');
                                serverRelativeUrl = listUrl.Substring(lastIndex + 1);
                            }
                            if (!String.IsNullOrWhiteSpace(serverRelativeUrl)
                                && serverRelativeUrl.Equals(listEntityName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                return Tuple.Create(true, navigator.SelectSingleNode(ku.ª(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty(), baseTemplateId);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ku.djy(), ku.dkj(), ku.dkk(), webUrl, listEntityName, ex.Message, navigator.OuterXml);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ku.djy(), ku.dkj(), webUrl, listEntityName, ex.Message);
            }
            return Tuple.Create(false, string.Empty, -1);
        }

        #endregion

        #region content methods

        /// <summary>
        /// Chooses between a plain POST through the context and a POST sent by a separately built
        /// HttpClient with extra default headers. In both cases the caller owns and disposes the
        /// returned response.
        /// </summary>
        internal async static System.Threading.Tasks.Task<HttpResponseMessage> CreateOrMergeContentRequestAsync(String requestBody, String requestUri, Boolean useMergeRequest)
        {
            if (useMergeRequest)
            {
                return await MergeContentRequestAsync(requestBody, requestUri);
            }
            else
            {
                return await CreateContentRequestAsync(requestBody, requestUri);
            }
        }

        /// <summary>
        /// A StringContent built without a media type starts as text/plain. Its ContentType is then
        /// replaced, and one parameter is appended.
        /// </summary>
        internal async static System.Threading.Tasks.Task<HttpResponseMessage> CreateContentRequestAsync(String requestBody, String requestUri)
        {
            var content = new StringContent(requestBody, Encoding.UTF8);
            content.Headers.Add(ku.dcw(),
                await Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.CurrentContext.GetFormDigestAsync());
            content.Headers.ContentType = new MediaTypeHeaderValue(ku.dkg());
            content.Headers.ContentType.Parameters.Add(new NameValueWithParametersHeaderValue(ku.dkh(), ku.dki()));
            return await Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.CurrentContext.PostAsync(requestUri, content);
        }

        /// <summary>
        /// The new HttpClient reuses the context's handler, and the digest plus other fixed headers
        /// go on as client defaults. The client is not disposed here; disposing it would also
        /// dispose that shared handler, because this constructor gives the client ownership of the
        /// handler by default.
        /// </summary>
        internal async static System.Threading.Tasks.Task<HttpResponseMessage> MergeContentRequestAsync(String requestBody, String requestUri)
        {
            var messageHandler = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.CurrentContext._handler;
            var client = new HttpClient(messageHandler);
            client.DefaultRequestHeaders.Add(ku.dkc(), ku.dkd());
            client.DefaultRequestHeaders.Add(ku.dcw(),
                await Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.CurrentContext.GetFormDigestAsync());
            client.DefaultRequestHeaders.Add(ku.dka(), ku.dkb());
            client.DefaultRequestHeaders.Add(ku.dke(), ku.dkf());
            var httpContent = new StringContent(requestBody, Encoding.UTF8);
            httpContent.Headers.ContentType = new MediaTypeHeaderValue(ku.dkg());
            httpContent.Headers.ContentType.Parameters.Add(new NameValueWithParametersHeaderValue(ku.dkh(), ku.dki()));
            return await client.PostAsync(requestUri, httpContent);
        }

        /// <summary>
        /// The digest and one fixed header are sent as client defaults on a client built over the
        /// context's handler. DeleteAsync sends no request body.
        /// </summary>
        internal async static System.Threading.Tasks.Task<HttpResponseMessage> DeleteContentRequestAsync(String requestBody, String requestUri, Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext context)
        {
            var messageHandler = context._handler;
            var client = new HttpClient(messageHandler);
            client.DefaultRequestHeaders.Add(ku.dcw(),
                 await context.GetFormDigestAsync());
            client.DefaultRequestHeaders.Add(ku.dka(), ku.dkb());
            return await client.DeleteAsync(requestUri);
        }

        #endregion

        #region user methods

        /// <summary>
        /// Posts the serialized login name to a URL formatted from web.Url through
        /// CreateContentRequestAsync, which uses CurrentContext. On success it caches the digest
        /// and builds a principal from the nodes selected by ku.bjt(). A non-success status or any
        /// exception yields null; exceptions are also logged.
        /// </summary>
        internal async static System.Threading.Tasks.Task<Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache> EnsureUserAsync(string loginName, SPWebCache web)
        {
            try
            {
                var requestBody = JsonConvert.SerializeObject(new CsomMethodBodyParameter<string>(loginName));
                using (var response = await CreateContentRequestAsync(requestBody, String.Format(ku.djx(), web.Url)))
                {
                    if (response.IsSuccessStatusCode)
                    {
                        Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.CurrentContext.CacheFormDigestIfAvailable(response);
                        var responseStream = await response.Content.ReadAsStreamAsync();
                        XPathDocument responseDocumentDoc = new XPathDocument(responseStream);
                        return new Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache(responseDocumentDoc.CreateNavigator().Select(ku.bjt(), Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.DefaultNamespaces));
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ku.djy(), ku.djz(), ex.Message);
            }
            return null;
        }
        #endregion
    }
}
