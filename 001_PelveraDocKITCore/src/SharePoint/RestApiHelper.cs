/*
 * Static helpers that call a SharePoint REST API through an SPOnlineClaimsContext: they fetch list
 * items with a CAML query, read list metadata, resolve a list by its entity name, send create,
 * merge and delete requests, and ensure a user. Read helpers parse each response body as XML into
 * an XPathDocument and navigate it with the context's DefaultNamespaces, using the d: and m:
 * prefixes. Write helpers first get a form digest from the context and send it as X-RequestDigest.
 * Several successful responses are passed back to CacheFormDigestIfAvailable. Some helpers take a
 * context argument while others use SPOnlineClaimsContext.CurrentContext, and most log exceptions
 * and return null or a not-found value instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Net.Http;
using System.Net.Http.Headers;
using Newtonsoft.Json.Linq;
using System.Xml.XPath;
using Newtonsoft.Json;
using System.Xml;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Holds no state: every call gets its context from an argument or from
    /// SPOnlineClaimsContext.CurrentContext.
    /// </summary>
    public static class RestApiHelper
    {
        /// <summary>
        /// Posts a CamlQuery to the list's GetItems endpoint, limited to the folder at
        /// serverRelativeUrl, leaving out items whose FSObjType equals fsObjType and ordering by
        /// ID, highest first. It returns the parsed response, or null if the status is not a
        /// success or anything throws.
        /// </summary>
        public async static Task<XPathDocument> GetDocumentByCamlQueryAsync(string webUrl,string listId,string serverRelativeUrl,bool IsNext,int fsObjType,int activityRowIndex, SPOnlineClaimsContext context)
        {
            XPathDocument document = null;
            try
            {
                string requestUri = string.Format("{0}/_api/web/Lists/getById(guid'{1}')/GetItems", webUrl, listId);
                string formDigest = await context.GetFormDigestAsync().ConfigureAwait(false);
                string dir = string.Empty;
                // The paging fragment depends on IsNext: true gives an Eq on ID and false gives an
                // Lt on ID. For example, activityRowIndex 120 with IsNext false yields
                // "<Lt><FieldRef Name='ID' /><Value Type='Counter'>120</Value></Lt>".
                if (IsNext)
                {
                    dir = string.Format("<Eq><FieldRef Name='ID' /><Value Type='Counter'>{0}</Value></Eq>", activityRowIndex);
                }
                else
                {
                    dir = string.Format("<Lt><FieldRef Name='ID' /><Value Type='Counter'>{0}</Value></Lt>",activityRowIndex);
                }
                // The anonymous object serializes into the verbose OData shape, where each nested
                // object carries a __metadata type naming the server type it maps to.
                var binaryContent = new StringContent(JsonConvert.SerializeObject(
                    new
                    {
                        query = new {
                            __metadata = new { type = "SP.CamlQuery" },
                            FolderServerRelativeUrl = serverRelativeUrl,
                            ListItemCollectionPosition = new
                            {
                                __metadata = new { type = "SP.ListItemCollectionPosition" },
                                PagingInfo = dir
                            },
                            ViewXml = string.Format(@"<View><Query><Where>" +
                                "<Neq>" +
                                "<FieldRef Name='FSObjType'/>" +
                                "<Value Type='Lookup'>{0}</Value>" +
                                "</Neq>" +
                                "</Where><OrderBy>" +
                                "<FieldRef Name = 'ID' Ascending = 'FALSE' />" +
                                "</OrderBy>"
                                + "</Query>"
                                + "</View>"
                                , fsObjType)
                        }}), Encoding.UTF8, "application/json");

                binaryContent.Headers.Add("X-RequestDigest", formDigest);
                binaryContent.Headers.Add("X-HTTP-Method", "POST");
                binaryContent.Headers.ContentType = new MediaTypeHeaderValue("application/json");
                // The odata=verbose parameter marks the body as the verbose format that the
                // __metadata annotations belong to.
                binaryContent.Headers.ContentType.Parameters.Add(new NameValueHeaderValue("odata", "verbose"));

                using (var response = await context.PostAsync(requestUri, binaryContent))
                {
                    if (response.IsSuccessStatusCode)
                    {
                        using (var stream = await response.Content.ReadAsStreamAsync())
                        {
                            document = new XPathDocument(stream);
                            // The digest is cached only after the body has been parsed, so a
                            // response that fails to parse leaves the cached digest unchanged.
                            context.CacheFormDigestIfAvailable(response);

                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, and the method still returns, so callers
                // must treat null as failure.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Vyaoin.DocKIT.Core.SharePoint", "GetDocumentByCamlQueryAsync: {0}", ex.Message);
            }
            return document;
        }

        /// <summary>
        /// Delegates to the current context's GetDocumentAsync for the given address and turns any
        /// exception into a logged error with a null result.
        /// </summary>
        public async static Task<XPathDocument> GetDocumentByFolderUrlAsync(string requestUri)
        {
            XPathDocument document = null;
            try
            {

                document = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(requestUri, true);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Vyaoin.DocKIT.Core.SharePoint", "GetDocumentByFolderUrl: {0}", ex.Message);
            }
            return document;
        }

        /// <summary>
        /// Reads every list of the web, skips hidden ones, builds a page URL for each of the rest
        /// and passes it to traversor. Exceptions here are not caught, so they reach the caller.
        /// </summary>
        public async static Task GetListsAsync(SPOnlineClaimsContext context,string webUrl, Func<string,Task> traversor)
        {
            string url = string.Format("{0}/_api/web/lists?$select=Id,Title,Hidden,EntityTypeName,BaseTemplate", webUrl);

            XPathDocument document = await context.GetDocumentAsync(url, true);

            // Each d:Id node is an anchor, and the list's other fields are read from its sibling
            // properties through parent::m:properties.
            XPathNodeIterator nodeList = document.CreateNavigator().Select("//d:Id", SPOnlineClaimsContext.DefaultNamespaces);

            foreach (XPathNavigator itemNode in nodeList)
            {
                bool isHidden = itemNode.SelectSingleNode("parent::m:properties/d:Hidden", SPOnlineClaimsContext.DefaultNamespaces).ValueAsBoolean;

                if (isHidden)
                {
                    continue;
                }

                int templateValue = itemNode.SelectSingleNode("parent::m:properties/d:BaseTemplate",SPOnlineClaimsContext.DefaultNamespaces).ValueAsInt;

                string listEntityName = itemNode.SelectSingleNode("parent::m:properties/d:EntityTypeName", SPOnlineClaimsContext.DefaultNamespaces).Value;
                
                string listUrl = string.Empty;

                // Lists with BaseTemplate 1 go to the DocLib page. All others go to View1 with the
                // trailing "List" cut from the entity name, so "TasksList" becomes "Tasks".
                if (templateValue == 1)
                {
                    listUrl = string.Format("{0}/DocLib?listName={1}", webUrl,listEntityName);
                }
                else 
                {
                        if (listEntityName.EndsWith("List", StringComparison.InvariantCultureIgnoreCase))
                        {
                            // The 4 is the length of "List". The check ignores case, so
                            // "TASKSLIST" becomes "TASKS".
                            listEntityName = listEntityName.Substring(0, listEntityName.Length - 4);
                        }
                        listUrl = string.Format("{0}/View1?listName={1}", webUrl, listEntityName);
                }

                
                // Each traversor call is awaited before the next list is read, so lists are
                // handled one at a time, in response order.
                await traversor(listUrl);
            }
        }

        /// <summary>
        /// Looks up a list by entity name and returns (true, list Id, BaseTemplate) for the first
        /// match in response order, or (false, empty string, -1) when nothing matches or the lookup
        /// fails.
        /// </summary>
        public async static Task<Tuple<bool,string, int>> CheckIfListExistsAsync(SPOnlineClaimsContext context, string webUrl,string listEntityName)
        {
            try
            {
                string url = string.Format("{0}/_api/web/lists?$select=Id,Title,Hidden,EntityTypeName,BaseTemplate", webUrl);

                XPathDocument document = await context.GetDocumentAsync(url, true);

                XPathNodeIterator nodeList = document.CreateNavigator().Select("//d:Id", SPOnlineClaimsContext.DefaultNamespaces);

                foreach (XPathNavigator itemNode in nodeList)
                {
                    // Each entry has its own try, so one malformed entry is logged and skipped and
                    // the scan goes on to the rest.
                    try
                    {
                        // XmlConvert.DecodeName turns escapes such as _x0020_ back into
                        // characters, so "Project_x0020_TasksList" is compared as "Project
                        // TasksList".
                        string currentEntityName = XmlConvert.DecodeName(itemNode.SelectSingleNode("parent::m:properties/d:EntityTypeName", SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty());
                        int templateValue = itemNode.SelectSingleNode("parent::m:properties/d:BaseTemplate", SPOnlineClaimsContext.DefaultNamespaces).ValueAsInt;

                        // An exact match on the decoded name, ignoring case, wins for any
                        // template, including BaseTemplate 1.
                        if (currentEntityName.Equals(listEntityName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            return new Tuple<bool, string, int>(true,itemNode.SelectSingleNode("parent::m:properties/d:Id", SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty(),templateValue);
                        }

                        // Only lists whose BaseTemplate is not 1 also get a shortened-name match,
                        // which mirrors the View1 naming in GetListsAsync.
                        if (!(templateValue == 1))
                        {
                            string actualName = string.Empty;

                            // The "List" suffix is checked before the slash, so "a/bList" is
                            // shortened to "a/b" and never to "bList". A name with neither leaves
                            // actualName empty, and the IsNullOrWhiteSpace test then skips it.
                            if (currentEntityName.EndsWith("List",StringComparison.InvariantCultureIgnoreCase))
                            {
                                actualName = currentEntityName.Remove(currentEntityName.Length - 4);
                            }
                            else if(currentEntityName.IndexOf('/') > -1)
                            {
                                int index = currentEntityName.LastIndexOf('/');
                                actualName = currentEntityName.Substring(index + 1);
                            }

                            if (!string.IsNullOrWhiteSpace(actualName) && actualName.Equals(listEntityName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                return new Tuple<bool, string, int>(true, itemNode.SelectSingleNode("parent::m:properties/d:Id", SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty(), templateValue);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "Pelvera.DocKIT.Core.SharePoint", "CheckIfListExists: {0} | {1} | {2}", "Error Occured in One Item",webUrl,listEntityName,ex.Message,itemNode.OuterXml);
                        
                        continue;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Pelvera.DocKIT.Core.SharePoint", "CheckIfListExists: {0} | {1} | {2}", webUrl, listEntityName, ex.Message);
            }

            // Reached both when no entry matched and when the list request or its parsing threw,
            // so callers cannot tell these cases apart.
            return new Tuple<bool,string, int>(false,string.Empty,-1);
        }

        /// <summary>
        /// Chooses between a MERGE update and a plain POST create. Both return the raw response,
        /// which the caller must check and dispose.
        /// </summary>
        public static Task<HttpResponseMessage> CreateOrMergeContentRequestAsync(string requestBody, string requestUri,bool useMergeRequest)
        {
            if (useMergeRequest)
            {
                return MergeContentRequestAsync(requestBody, requestUri);
            }

            return CreateContentRequestAsync(requestBody, requestUri);
        }


        /// <summary>The address a content request to the given path goes to: the path taken from the current context's address.</summary>
        public static string GetContentAPIEndPoint(string requestUri) =>
            new Uri(SPOnlineClaimsContext.CurrentContext.BaseAddress, requestUri).ToString();

        /// <summary>
        /// Posts requestBody through the current context with a fresh form digest and a JSON
        /// verbose content type. It does not check the status or cache the returned digest, and
        /// leaves both to the caller, as EnsureUserAsync does.
        /// </summary>
        public async static Task<HttpResponseMessage> CreateContentRequestAsync(string requestBody, string requestUri)
        {
            var binaryContent = new StringContent(requestBody, Encoding.UTF8);
            var binaryContentHeaders = binaryContent.Headers;

            string formDigest = await SPOnlineClaimsContext.CurrentContext.GetFormDigestAsync();
            binaryContentHeaders.Add("X-RequestDigest", formDigest);

            binaryContent.Headers.ContentType = new MediaTypeHeaderValue("application/json");
            binaryContent.Headers.ContentType.Parameters.Add(new NameValueWithParametersHeaderValue("odata", "verbose"));

            var response = await SPOnlineClaimsContext.CurrentContext.PostAsync(requestUri, binaryContent);

            return response;
        }

        /// <summary>
        /// Builds its own HttpClient on the current context's handler and sends a POST that carries
        /// X-HTTP-Method MERGE, so the server treats it as a partial update.
        /// </summary>
        public async static Task<HttpResponseMessage> MergeContentRequestAsync(string requestBody, string requestUri)
        {
            var httpClient = new HttpClient(SPOnlineClaimsContext.CurrentContext._handler);
            httpClient.DefaultRequestHeaders.Add("X-HTTP-Method", "MERGE");

                string formDigest = await SPOnlineClaimsContext.CurrentContext.GetFormDigestAsync();
                httpClient.DefaultRequestHeaders.Add("X-RequestDigest", formDigest);

                // By HTTP rules, If-Match * matches any existing version of the item, so the
                // update applies whatever its current ETag.
                httpClient.DefaultRequestHeaders.Add("If-Match", "*");
                httpClient.DefaultRequestHeaders.Add("Accept","application/json; odata=verbose");

                var binaryContent = new StringContent(requestBody, Encoding.UTF8);
                binaryContent.Headers.ContentType = new MediaTypeHeaderValue("application/json");
                binaryContent.Headers.ContentType.Parameters.Add(new NameValueWithParametersHeaderValue("odata", "verbose"));

                var response = await httpClient.PostAsync(requestUri, binaryContent);


                return response;
        }

        /// <summary>
        /// Sends an HTTP DELETE to requestUri on a new HttpClient over the given context's handler,
        /// with a fresh digest and If-Match * so that any version of the item matches.
        /// </summary>
        public async static Task<HttpResponseMessage> DeleteContentRequestAsync(string requestBody, string requestUri, SPOnlineClaimsContext context)
        {
            var httpClient = new HttpClient(context._handler);


            string formDigest = await context.GetFormDigestAsync();
            httpClient.DefaultRequestHeaders.Add("X-RequestDigest", formDigest);

            httpClient.DefaultRequestHeaders.Add("If-Match", "*");


            var response = await httpClient.DeleteAsync(requestUri);

            return response;
        }


        /// <summary>
        /// Posts {"logonName": loginName} to the web's ensureuser endpoint and builds an
        /// SPPrincipalCache from the d:Id nodes in the XML reply. It returns null if the status is
        /// not a success or an exception is thrown.
        /// </summary>
        public async static Task<SPOnlineClaimsContext.SPPrincipalCache> EnsureUserAsync(string loginName,SPWebCache web)
        {

            var requestBody = JsonConvert.SerializeObject(new
            {
                logonName = loginName

            });

            try
            {

                using (var response = await RestApiHelper.CreateContentRequestAsync(requestBody, string.Format("{0}/_api/web/ensureuser", web.Url)))
                {
                    if (response.IsSuccessStatusCode)
                    {
                        // The digest is cached before the body is read, so it is stored even if
                        // parsing later fails.
                        SPOnlineClaimsContext.CurrentContext.CacheFormDigestIfAvailable(response);

                        using (var stream = await response.Content.ReadAsStreamAsync())
                        {
                            var doc = new XPathDocument(stream);
                            return new SPOnlineClaimsContext.SPPrincipalCache(doc.CreateNavigator().Select("//d:Id", SPOnlineClaimsContext.DefaultNamespaces));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Pelvera.DocKIT.Core.SharePoint", "EnsureUserAsync: {0}", ex.Message);
            }
            return null;

        }

    }


}
