/*
 * Resolves text values to terms of one term store and term set, and can create terms from a path.
 * GetTerm drives the lookup. It first searches the XML of the whole term set, which is fetched
 * from the taxonomy web service and kept both in this instance and in a per-term-set cache on the
 * claims context. When no XML is available it falls back to an exact-label web service call. For
 * keyword fields it finally queries the keywords term set through the client object model. The
 * store and set ids are held as strings and parsed into GUIDs at each use. TryAddTerm creates
 * terms through the client object model and then clears both caches, so the next lookup fetches
 * the term set again.
 */
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities.TaxonomyManagement;
using Pelvera.DocKIT.Core.Utilities;
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.XPath;
using Pelvera.DocKIT.UX.View;
namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Implements methods to get terms and to check taxonomy properties.
    /// </summary>
    public class TaxonomyService
    {
        /// <summary>
        /// Contains the guids of the term store and the TermSet.
        /// </summary>
        private readonly string termStoreId, termSetId;
        /// <summary>
        /// Flag to check whether the term is keyword or not.
        /// </summary>
        private readonly bool? isKeyword;
        /// <summary>
        /// Contains the SPOnline context details.
        /// </summary>
        private readonly SPOnlineClaimsContext context;
        /// <summary>
        /// Contains the parent web details.
        /// </summary>
        private readonly SPWebCache parentWeb;
        /// <summary>
        /// Contains the log id for taxonomy.
        /// </summary>
        private readonly Guid logId;
        /// <summary>
        /// Flag to update terms cache.
        /// </summary>
        private bool useTermCache = true;
        /// <summary>
        /// Contains the cached list of terms.
        /// </summary>
        private string cachedTerms = string.Empty;
        /// <summary>
        /// Constructor for taxonomy service.
        /// </summary>
        /// <param name="context">Client context.</param>
        /// <param name="field">TaxonomyField.</param>
        public TaxonomyService(SPOnlineClaimsContext context, SPFieldCache field)
        {
            this.context = context;
            // Only the web of the field's parent list is kept. Its URL locates the taxonomy web
            // service used by the cache download and the direct lookup.
            this.parentWeb = field.ParentList.ParentWeb;
            this.termStoreId = field.TermStoreId;
            this.termSetId = field.TermSetId;
            // Only this constructor sets isKeyword. With the other constructor it stays null, so
            // the keywords fallback in GetTermByClientDom never runs for those instances.
            this.isKeyword = field.IsEnterpriseKeyword;
            // A new id per instance groups all log entries written by this service.
            this.logId = System.Guid.NewGuid();
        }
        /// <summary>
        /// Constructor for taxonomy service.
        /// </summary>
        /// <param name="context">Client context.</param>
        /// <param name="parentWeb">Parent web.</param>
        /// <param name="termStoreId">Term store ID.</param>
        /// <param name="termSetId">TermSet ID.</param>
        public TaxonomyService(SPOnlineClaimsContext context, SPWebCache parentWeb, string termStoreId, string termSetId)
        {
            this.context = context;
            this.parentWeb = parentWeb;
            this.termStoreId = termStoreId;
            this.termSetId = termSetId;
            this.logId = System.Guid.NewGuid();
        }
        /// <summary>
        /// Enum declaration for term search.
        /// </summary>
        private enum TermSearchFilter
        {
            /// <summary>
            /// Search by label.
            /// </summary>
            SearchByLabel,
            /// <summary>
            /// Search by full term path.
            /// </summary>
            SearchByAbsoluteTermPath
        }
        /// <summary>
        /// Gets the term guid and label to update the taxonomy field.
        /// </summary>
        /// <param name="value">Label of taxonomy term.</param>
        /// <returns>Term contains term guid and label.</returns>
        public Term GetTerm(string value)
        {
            try
            {
                // Before lookup, every char with code 38 becomes code 65286 and every code 34
                // becomes code 65282, so all later searches and cache matches use the replaced
                // characters. A null value throws here; the exception is caught and logged, and
                // the method returns null.
                char symbol = Convert.ToChar(38);
                char symbolFull = Convert.ToChar(65286);
                char quote = Convert.ToChar(34);
                char quoteFull = Convert.ToChar(65282);
                value = value.Replace(symbol, symbolFull);
                value = value.Replace(quote, quoteFull);
                // An empty value skips the lookup and falls through to return null.
                if (!string.IsNullOrEmpty(value))
                {
                    Term term = null;
                    // Any divider in the value makes this an absolute path search; otherwise it is
                    // a search by label alone.
                    TermSearchFilter searchType = value.IndexOf(ActivityMap.Divider) >= 0 ? TermSearchFilter.SearchByAbsoluteTermPath : TermSearchFilter.SearchByLabel;
                    term = GetTermById(value, searchType);
                    // A miss is retried once against freshly fetched XML, but only while
                    // useTermCache is still true. That means the failed search ran on XML that was
                    // already cached. A fresh download or a direct call sets the flag false, so no
                    // second fetch happens in those cases.
                    if (term == null)
                    {
                        if (this.useTermCache)
                        {
                            // Clears both the local XML and the context entry, so the second
                            // search downloads the term set again.
                            UpdateTermsCache();
                            term = GetTermById(value, searchType);
                        }
                    }
                    return term;
                }
            }
            catch (Exception exc)
            {
                LogService.ActiveLogWriter.WriteError(logId, MethodInfo.GetCurrentMethod(), ActivityMap.Type.GetTerm, value, termSetId, termStoreId, exc.Message);
            }
            return null;
        }
        /// <summary>
        /// Fetches term from Id by removing empty spaces.
        /// </summary>
        /// <param name="term">Term either in term path or default language</param>
        /// <param name="filter">Enum item denoting search type.</param>
        /// <returns>
        /// Term.
        /// </returns>
        private Term GetTermById(string term, TermSearchFilter filter)
        {
            Term result = null;
            try
            {
                // The first try searches the whole value as given.
                if (GetTermById(term, filter, out result))
                {
                    return result;
                }
                else if (filter == TermSearchFilter.SearchByAbsoluteTermPath)
                {
                    //If search having absolute term path, remove the term store and term set details
                    string trimedTerm = term.Trim();
                    // For a path, each retry drops the leading segment. For Store, Set, Parent and
                    // Child joined by the divider, the second try searches Set through Child and
                    // the third searches Parent through Child. This lets paths that include the
                    // store and set names still match.
                    trimedTerm = trimedTerm.Substring(term.IndexOf(ActivityMap.Divider) + 1);
                    if (GetTermById(trimedTerm, filter, out result))
                    {
                        return result;
                    }
                    else
                    {
                        trimedTerm = trimedTerm.Substring(trimedTerm.IndexOf(ActivityMap.Divider) + 1);
                        if (GetTermById(trimedTerm, filter, out result))
                        {
                            return result;
                        }
                    }
                }
                if (result == null)
                {
                    // The last resort, reached by both search types, is the client object model
                    // search, which returns false at once unless this is a keyword field.
                    if (GetTermByClientDom(term, out result))
                    {
                        return result;
                    }
                }
            }
            catch (Exception exc)
            {
                LogService.ActiveLogWriter.WriteError(logId, MethodInfo.GetCurrentMethod(), ActivityMap.Type.GetTerm, term, filter.ToString(), termSetId, termStoreId, exc.Message);
            }
            return null;
        }
        /// <summary>
        /// To enable TaxonomySet open for termcreation
        /// </summary>
        /// <param name="isOpen">True/False</param>
        /// <returns>True/False</returns>
        public bool TermSetOpen(bool isOpen)
        {
            // Each call opens its own client context, which is disposed when the using block ends.
            using (ClientContext clientContext = context.CreateClientContext())
            {
                try
                {
                    TaxonomySession taxonomySession = TaxonomySession.GetTaxonomySession(clientContext);
                    TermStore termStore = taxonomySession.TermStores.GetById(new System.Guid(termStoreId));
                    Microsoft.SharePoint.Client.Taxonomy.TermSet termSet = termStore.GetTermSet(new System.Guid(termSetId));
                    clientContext.Load(taxonomySession);
                    clientContext.Load(termStore);
                    clientContext.Load(termSet, ts => ts.IsOpenForTermCreation);
                    // One round trip loads the session, the store and the term set's
                    // IsOpenForTermCreation flag.
                    clientContext.ExecuteQuery();
                    // Only opening is handled: when isOpen is false, or the set is already open,
                    // nothing is written to the server.
                    if (isOpen)
                    {
                        if (!termSet.IsOpenForTermCreation)
                        {
                            termSet.IsOpenForTermCreation = true;
                            // The change is committed through the store and sent in a second round
                            // trip.
                            termStore.CommitAll();
                            clientContext.ExecuteQuery();
                        }
                    }
                }
                catch (Exception excSession)
                {
                    LogService.ActiveLogWriter.WriteError(logId, MethodInfo.GetCurrentMethod(), ActivityMap.Type.TermSetOpen, excSession.Message);
                }
            }
            // True is returned whether or not the change was made; failures are only logged above.
            return true;
        }
        /// <summary>
        /// Find the parent Term and associated termset status and create a new term under the parent term.
        /// If the last item in the path already exist in the parent path, it will be ignored. Eg: Product->Sports->23->
        /// If we add the above path to parent Id then Sports will be ignored and new term 23 will be created with new guid.
        /// </summary>
        /// <param name="parentTermId">Parent term guid.</param>
        /// <param name="unavailableTermPath">Term path.</param>
        /// <param name="term">The new term created.</param>
        /// <returns>True if a new term was created.</returns>
        /// <example>
        /// Input is parent term Oil with guid and term path as Asia->India->Hyderabad to add a new term under Oil.
        /// </example>
        public bool TryAddTerm(Guid parentTermId, string unavailableTermPath, out Term term)
        {
            // term stays null on every failure path, and the return value is simply whether term
            // was set.
            term = null;
            try
            {
                using (ClientContext clientContext = context.CreateClientContext())
                {
                    TaxonomySession taxonomySession = TaxonomySession.GetTaxonomySession(clientContext);
                    TermStore termStore = taxonomySession.TermStores.GetById(new System.Guid(termStoreId));
                    Microsoft.SharePoint.Client.Taxonomy.TermSet termSet = termStore.GetTermSet(new System.Guid(termSetId));
                    // The parent is requested by id from within this term set. If it does not
                    // exist there, its ServerObjectIsNull is true after the query, which
                    // IsTermAvailable checks below.
                    Microsoft.SharePoint.Client.Taxonomy.Term parentTerm = termSet.GetTerm(parentTermId);
                    clientContext.Load(taxonomySession);
                    clientContext.Load(termStore);
                    clientContext.Load<Microsoft.SharePoint.Client.Taxonomy.TermSet>(termSet, ts => ts.IsOpenForTermCreation);
                    clientContext.Load(parentTerm);
                    clientContext.ExecuteQuery();
                    // A term set closed for term creation returns false without creating anything
                    // or clearing the caches.
                    if (termSet.IsOpenForTermCreation)
                    {
                        try
                        {
                            string lastTermLabel = null;
                            Microsoft.SharePoint.Client.Taxonomy.Term lastTerm = null;
                            bool isFirstTerm = true;
                            // Empty segments are dropped, so leading, trailing or doubled dividers
                            // yield only the labels. A path with no labels creates nothing, leaves
                            // lastTermLabel null and returns false.
                            string[] terms = unavailableTermPath.Split(new string[] { ActivityMap.Divider }, StringSplitOptions.RemoveEmptyEntries);
                            // Every new term is labeled in the store's default language.
                            int lcid = termStore.DefaultLanguage;
                            foreach (string termLabel in terms)
                            {
                                if (isFirstTerm)
                                {
                                    isFirstTerm = false;
                                    // The first label goes under the parent term when the parent
                                    // exists on the server, otherwise at the root of the term set.
                                    // For Asia, India and Hyderabad under Oil, this builds Oil,
                                    // Asia, India, Hyderabad, and Hyderabad is returned.
                                    if (IsTermAvailable(parentTerm))
                                    {
                                        lastTerm = parentTerm.CreateTerm(termLabel, lcid, Guid.NewGuid());
                                    }
                                    else
                                    {
                                        lastTerm = termSet.CreateTerm(termLabel, lcid, Guid.NewGuid());
                                    }
                                }
                                else
                                {
                                    // Each later label is created under the term made in the step
                                    // before, with a fresh GUID, so every segment of the path
                                    // becomes a newly created term.
                                    lastTerm = lastTerm.CreateTerm(termLabel, lcid, System.Guid.NewGuid());
                                }
                                // Loading each new term lets its Id and PathOfTerm be read after
                                // the single commit below.
                                clientContext.Load(lastTerm);
                                lastTermLabel = termLabel;
                            }
                            // All created terms are committed together in one round trip. An error
                            // here is logged below and term stays null.
                            termStore.CommitAll();
                            clientContext.ExecuteQuery();
                            if (!string.IsNullOrWhiteSpace(lastTermLabel))
                            {
                                // The result carries the last label, the id given to it above, and
                                // the server's path of that term.
                                term = new Term(lastTermLabel, lastTerm.Id.ToString(), lastTerm.PathOfTerm);
                            }
                        }
                        catch (Exception taxonomyExcep)
                        {
                            // The parent's path is added to the log entry only when the parent
                            // exists on the server.
                            if (parentTerm.ServerObjectIsNull.HasValue && !parentTerm.ServerObjectIsNull.Value)
                            {
                                LogService.ActiveLogWriter.WriteError(logId, MethodInfo.GetCurrentMethod(), ActivityMap.Type.TryAddTerm, ActivityMap.AnnouncementsCachedList, parentTerm.PathOfTerm, unavailableTermPath, taxonomyExcep.Message);
                            }
                            else
                            {
                                LogService.ActiveLogWriter.WriteError(logId, MethodInfo.GetCurrentMethod(), ActivityMap.Type.TryAddTerm, ActivityMap.AnnouncementsCachedList, unavailableTermPath, taxonomyExcep.Message);
                            }
                        }
                        finally
                        {
                            // Runs after both success and failure, so the next GetTerm reads the
                            // term set afresh and can find the new terms.
                            UpdateTermsCache();
                        }
                    }
                }
            }
            catch (Exception excep)
            {
                LogService.ActiveLogWriter.WriteError(logId, MethodInfo.GetCurrentMethod(), ActivityMap.Type.TryAddTerm, excep.Message);
            }
            return term != null;
        }
        /// <summary>
        /// Determines whether the specified term is available.
        /// </summary>
        /// <param name="term">Term to validate.</param>
        /// <returns>True or false.</returns>
        private bool IsTermAvailable(Microsoft.SharePoint.Client.Taxonomy.Term term)
        {
            if (term == null)
            {
                return false;
            }
            // An object whose existence on the server is not known, because ServerObjectIsNull has
            // no value, also counts as unavailable.
            return term.ServerObjectIsNull.HasValue && !term.ServerObjectIsNull.Value;
        }
        /// <summary>
        /// Updates the terms from taxonomy.
        /// </summary>
        private void UpdateCachedTerms()
        {
            try
            {
                // The context-level cache for this term set id is tried first, and
                // TryGetTermSetCache writes straight into cachedTerms. Only a miss or a blank
                // entry triggers the web service call.
                if (!(this.context.TryGetTermSetCache(new Guid(termSetId), out this.cachedTerms) && !string.IsNullOrWhiteSpace(this.cachedTerms)))
                {
                    string callGetTermSets = ActivityMap.GetTermSets;
                    string sharePointUrl = ActivityMap.SharePoint;
                    string termStoreName = string.Format(ActivityMap.ComPlus, termStoreId);
                    string termSetGuid = string.Format(ActivityMap.GuidParentheses, termSetId);
                    string apiUrl = parentWeb.Url.TrimEnd(new char[] { '/' });
                    int retryCount = 0;
                    string resultCode = null;
                    using (TaxonomyWebService taxonomyProxyService = new TaxonomyWebService())
                    {
                        taxonomyProxyService.Url = string.Format(ActivityMap.TaxonomyProxyUrl, apiUrl);
                        // The whole term set comes back as one string, which GetTermById later
                        // parses as XML.
                        this.cachedTerms = taxonomyProxyService.GetTermSets(termStoreName, termSetGuid, retryCount, callGetTermSets, sharePointUrl, ref resultCode);
                        // The download is stored on the context, so other services sharing that
                        // context and term set id can reuse it.
                        this.context.UpdateTermSetCache(new Guid(termSetId), this.cachedTerms);
                        // Marks the current lookup as based on fresh data, so GetTerm does not
                        // clear and refetch after a miss.
                        this.useTermCache = false;
                    }
                }
            }
            catch (Exception exc)
            {
                // Failures are logged, including a termSetId that is not a GUID. They leave
                // cachedTerms as it stands, possibly empty, and an empty value sends GetTermById
                // to the direct call.
                LogService.ActiveLogWriter.WriteError(logId, MethodInfo.GetCurrentMethod(), ActivityMap.Type.GetCachedTermSets, parentWeb.Url, exc.Message);
            }
        }
        /// <summary>
        /// Clears cache and update for next call.
        /// </summary>
        private void UpdateTermsCache()
        {
            //Reset the content to empty
            this.cachedTerms = string.Empty;
            // The local XML is cleared in every case; the trace entry is written only when the
            // context actually held an entry to remove.
            if (this.context.TryRemoveTermSetCache(new Guid(termSetId)))
            {
                LogService.Trace(delegate
                {
                    LogService.ActiveLogWriter.WriteLine(logId, MethodInfo.GetCurrentMethod(), ActivityMap.Type.UpdateTermsCache, termSetId);
                });
            }
        }
        /// <summary>
        /// Gets the term from term guid.
        /// </summary>
        /// <param name="term">Term.</param>
        /// <param name="filter">Search type.</param>
        /// <param name="result">Term object.</param>
        /// <returns>True/False</returns>
        private bool GetTermById(string term, TermSearchFilter filter, out Term result)
        {
            string trimedTerm = term.Trim();
            string fullTermPath = string.Empty;
            string termNode = string.Empty;
            result = null;
            // Reset on every search. Only UpdateCachedTerms or the direct call below set it false,
            // and GetTerm reads it to decide whether a refetch is worthwhile.
            this.useTermCache = true;
            // Splits the value at its last divider. For Parent, Child and Leaf joined by the
            // divider, the label searched is Leaf and the path is Parent and Child with each
            // divider swapped for its escaped form. With no divider, the trimmed value is the
            // label and the path stays empty.
            if ((term.IndexOf(ActivityMap.Divider) >= 0) || (filter == TermSearchFilter.SearchByAbsoluteTermPath))
            {
                int lastIndexOf = term.LastIndexOf(ActivityMap.Divider);
                if (lastIndexOf > -1)
                {
                    trimedTerm = term.Substring(lastIndexOf + 1);
                    fullTermPath = term.Substring(0, lastIndexOf).Trim();
                    // Drops the first character when the path starts with the divider.
                    if (fullTermPath.StartsWith(ActivityMap.Divider))
                    {
                        fullTermPath = fullTermPath.Substring(1);
                    }
                    termNode = fullTermPath.Replace(ActivityMap.Divider, ActivityMap.EscapedDivider);
                }
            }
            // Reads the shared cache or downloads only when this instance holds no XML yet.
            if (string.IsNullOrEmpty(this.cachedTerms))
            {
                UpdateCachedTerms();
            }
            if (!string.IsNullOrEmpty(this.cachedTerms))
            {
                using (StringReader stringReader = new StringReader(this.cachedTerms))
                {
                    XPathDocument termSetTerm = new XPathDocument(stringReader);
                    XPathNavigator navigator = termSetTerm.CreateNavigator();
                    // Builds an XPath from the ActivityMap template that selects every node whose
                    // label matches, using the namespace prefix registered below.
                    string searchContent = string.Format(ActivityMap.SearchTermGuid, trimedTerm);
                    XPathXsltContext namespaceMgr = new XPathXsltContext();
                    namespaceMgr.AddNamespace(ActivityMap.Tns, ActivityMap.WebService);
                    XPathExpression expression = navigator.Compile(searchContent);
                    expression.SetContext(namespaceMgr);
                    XPathNodeIterator iterator = navigator.Select(expression);
                    if (iterator.Count == 0)
                    {
                        result = null;
                    }
                    else
                    {
                        while (iterator.MoveNext())
                        {
                            XPathNavigator matchedNavigator = iterator.Current;
                            // Each match is walked up two levels to its term element, whose XML is
                            // then checked against the term set and path. The first match that
                            // passes that check is returned.
                            if ((matchedNavigator != null) && matchedNavigator.MoveToParent() && matchedNavigator.MoveToParent())
                            {
                                string matchedTerm = matchedNavigator.OuterXml;
                                result = GetTermByPath(matchedTerm, ActivityMap.Term, trimedTerm, termNode, filter, termSetId);
                            }
                            if (result != null)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            else
            {
                // With no XML available even after a download attempt, the label is looked up
                // directly by exact match, and the refetch in GetTerm is suppressed.
                result = GetTermByDirectCall(trimedTerm, termNode, filter, termSetId);
                this.useTermCache = false;
            }
            return result != null;
        }
        /// <summary>
        /// Gets the term by making a direct call.
        /// </summary>
        /// <param name="trimedTerm">Term to be serialized.</param>
        /// <param name="termNode">Node indentifier</param>
        /// <param name="filter">Type of filter to be used.</param>
        /// <param name="termSetId">Term set guid.</param>
        /// <returns>Returns the term.</returns>
        private Term GetTermByDirectCall(string trimedTerm, string termNode, TermSearchFilter filter, string termSetId)
        {
            using (TaxonomyWebService taxonomyProxyService = new TaxonomyWebService())
            {
                string apiUrl = parentWeb.Url.TrimEnd(new char[] { '/' });
                taxonomyProxyService.Url = string.Format(ActivityMap.TaxonomyProxyUrl, apiUrl);
                // Requests an exact label match. The raw response is then narrowed to this term
                // set, and to the path if one was given, by GetTermByPath using the DirectResult
                // node name.
                string directResponse = taxonomyProxyService.GetTermsByLabel(trimedTerm, 0, Pelvera.DocKIT.Utilities.TaxonomyManagement.StringMatchOption.ExactMatch, 100, string.Empty, false);
                return GetTermByPath(directResponse, ActivityMap.DirectResult, trimedTerm, termNode, filter, termSetId);
            }
        }
        /// <summary>
        /// Gets the term by path.
        /// </summary>
        /// <param name="value">Term input.</param>
        /// <param name="node">Node traversal.</param>
        /// <param name="searchKey">Search key.</param>
        /// <param name="searchTree">Node.</param>
        /// <param name="filter">Search type.</param>
        /// <param name="termSetId">Term set guid.</param>
        /// <returns>Term.</returns>
        private Term GetTermByPath(string value, string node, string searchKey, string searchTree, TermSearchFilter filter, string termSetId)
        {
            Term result = null;
            if (!string.IsNullOrEmpty(value))
            {
                // The path filter applies when a parent path was given or an absolute search was
                // requested, even if the path is empty.
                bool hasTermPath = !string.IsNullOrEmpty(searchTree) || filter == TermSearchFilter.SearchByAbsoluteTermPath;
                using (StringReader stringReader = new StringReader(value))
                {
                    XPathDocument termSetTerm = new XPathDocument(stringReader);
                    XPathNavigator navigator = termSetTerm.CreateNavigator();
                    // Without a path, the XPath restricts matches only to this term set id; with
                    // one, it also requires the escaped parent path.
                    string searchContent = string.Format(ActivityMap.XPathStringTermNode, node, termSetId);
                    if (hasTermPath)
                    {
                        searchContent = string.Format(ActivityMap.XPathStringTermLabel, node, searchTree, termSetId);
                    }
                    XPathXsltContext namespaceMgr = new XPathXsltContext();
                    namespaceMgr.AddNamespace(ActivityMap.Tns, ActivityMap.WebService);
                    XPathExpression expression = navigator.Compile(searchContent);
                    expression.SetContext(namespaceMgr);
                    // Only the first matching node is used, even when several terms qualify.
                    XPathNavigator matchedNavigator = navigator.SelectSingleNode(expression);
                    if (matchedNavigator != null)
                    {
                        //Get the term path
                        string trimedTerm = matchedNavigator.GetAttribute(ActivityMap.Fp20Url, string.Empty);
                        // Two levels up is the term element that holds the id and the label.
                        if (matchedNavigator != null && matchedNavigator.MoveToParent() && matchedNavigator.MoveToParent())
                        {
                            //Get the term guid
                            string matchedTermId = matchedNavigator.GetAttribute(ActivityMap.Id, string.Empty);
                            string matchedParentNode;
                            string valueByXpath = GetValueByXpath(matchedNavigator.OuterXml, ActivityMap.ValueName);
                            // With no stored path, the term path is just the label. Otherwise the
                            // stored path, with escaped dividers turned back into dividers, is
                            // joined with the label through the ActivityMap format.
                            if (string.IsNullOrEmpty(trimedTerm))
                            {
                                matchedParentNode = valueByXpath;
                            }
                            else
                            {
                                matchedParentNode = string.Format(CultureInfo.InvariantCulture, ActivityMap.XPathExactMatchTermObject, trimedTerm.Replace(ActivityMap.EscapedDivider, ActivityMap.Divider), valueByXpath);
                            }
                            // The label comes from the matched term element, not from the search
                            // key, so it is returned as stored in the term set.
                            result = new Term(valueByXpath, matchedTermId, matchedParentNode);
                        }
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Gets the value by xpath.
        /// </summary>
        /// <param name="value">The XML string.</param>
        /// <param name="xpath">The xpath query to be executed.</param>
        /// <returns>System.String.</returns>
        private string GetValueByXpath(string value, string xpath)
        {
            string resultXml = string.Empty;
            using (StringReader stringReader = new StringReader(value))
            {
                XPathDocument xPathDocument = new XPathDocument(stringReader);
                XPathNavigator navigator = xPathDocument.CreateNavigator();
                XPathNavigator pathNavigator = navigator.SelectSingleNode(xpath);
                // GetAttribute returns an empty string when the attribute is missing, so the
                // result is empty whether nothing matched or the match lacks the attribute.
                if (pathNavigator != null)
                {
                    resultXml = pathNavigator.GetAttribute(ActivityMap.TermValue, string.Empty);
                }
            }
            return resultXml;
        }
        /// <summary>
        /// Gets the term via global client side object model (CSOM) code.
        /// </summary>
        /// <param name="value">The term value to search in the keywords term set.</param>
        /// <param name="term">The result that was fetched from API response.</param>
        /// <returns>[True] - If the search has fetched a matching term; [False] - If the search has not fetched a matching term.</returns>
        private bool GetTermByClientDom(string value, out Term term)
        {
            term = null;
            // Only keyword fields take this path. For others, including services built with the
            // second constructor, the method returns false at once.
            if (this.isKeyword == true)
            {
                try
                {
                    using (var clientContext = this.context.CreateClientContext())
                    {
                        Microsoft.SharePoint.Client.Taxonomy.TermSet termSet = TaxonomySession.GetTaxonomySession(clientContext).GetDefaultKeywordsTermStore().KeywordsTermSet;
                        clientContext.Load(termSet);
                        clientContext.ExecuteQuery();
                        // The search runs only when this service's term set is the default
                        // keywords term set.
                        if (termSet.Id.Equals(new System.Guid(this.termSetId)))
                        {
                            string term_trim = value.Trim();
                            int divider_lastIndexOf = term_trim.LastIndexOf(ActivityMap.Divider);
                            // Only the part after the last divider is searched: a value of Parent
                            // and Child joined by the divider searches Child.
                            string term_search = divider_lastIndexOf > -1 ? term_trim.Substring(divider_lastIndexOf + 1) : term_trim;
                            LabelMatchInformation labelMatch = new LabelMatchInformation(clientContext);
                            labelMatch.TermLabel = term_search;
                            // TrimUnavailable asks the server to leave out terms that are not
                            // available for tagging.
                            labelMatch.TrimUnavailable = true;
                            TermCollection foundTerms = termSet.GetTerms(labelMatch);
                            clientContext.Load(foundTerms);
                            clientContext.ExecuteQuery();
                            if (foundTerms.ServerObjectIsNull.HasValue && !foundTerms.ServerObjectIsNull.Value)
                            {
                                // When several terms share the label, the first one returned is
                                // taken.
                                Microsoft.SharePoint.Client.Taxonomy.Term resultTerm = foundTerms.FirstOrDefault();
                                if (resultTerm != null)
                                {
                                    if (resultTerm.ServerObjectIsNull.HasValue)
                                    {
                                        if (!resultTerm.ServerObjectIsNull.Value)
                                        {
                                            term = new Term(resultTerm.Name, resultTerm.Id.ToString(), resultTerm.PathOfTerm);
                                            return true;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception exc)
                {
                    LogService.ActiveLogWriter.WriteError(logId, MethodInfo.GetCurrentMethod(), ActivityMap.Type.GetTermByDom, exc.Message);
                }
            }
            return false;
        }
    }
    /// <summary>
    /// Term object specifies the termguid, label and term path.
    /// </summary>
    public sealed class Term
    {
        public string TermLabel { get; private set; }
        public string TermGuid { get; private set; }
        public string TermPath { get; private set; }
        /// <summary>
        /// Values are set once here, and the private setters keep them unchanged afterwards.
        /// </summary>
        public Term(string label, string id, string path)
        {
            this.TermLabel = label;
            this.TermGuid = id;
            this.TermPath = path;
        }
    }
    /// <summary>
    /// TermSet object represents a term set in SharePoint.
    /// </summary>
    public sealed class TermSet
    {
        public Guid Id { get; private set; }
        public Guid TermStoreId { get; private set; }
        /// <summary>
        /// Only the name can change after construction, and only from code within this assembly.
        /// </summary>
        public string TermSetName { get; internal set; }
        public TermSet(Guid id, Guid termStoreId)
        {
            this.Id = id;
            this.TermStoreId = termStoreId;
        }
    }
}
