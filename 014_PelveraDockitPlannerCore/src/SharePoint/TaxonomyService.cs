/*
 * Resolves text values to terms of one term set in a SharePoint term store, and can create missing
 * terms or open the set for term creation. GetTerm(value) picks a label or path search, then tries
 * the raw value, shorter forms of a path and, for keyword fields, the default keywords term set.
 * Most attempts query the XML of the whole term set, held in the context's term set cache. When no
 * XML is available, a label query to the taxonomy web service is used instead. Matches come back
 * as Term objects, and lookup and update failures are logged under the instance's correlation id
 * instead of being thrown.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.XPath;
using Pelvera.Dockit.Planner.Core.Utilities;
using Pelvera.DocKIT.Core.Logging;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DocKIT.Utilities.TaxonomyManagement;
using TaxonomyManagement = Pelvera.DocKIT.Utilities.TaxonomyManagement;
using StringMatchOption = Pelvera.DocKIT.Utilities.TaxonomyManagement.StringMatchOption;
using CoreSP = global::Core.SharePoint;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    internal class TaxonomyService
    {
        #region ENUM

        /// <summary>
        /// SearchByLabel matches on the last segment only. SearchByAbsoluteTermPath makes the
        /// result query constrain the match by parent path, even when that path is empty.
        /// </summary>
        private enum TaxonomySearchType
        {
            SearchByLabel,
            SearchByAbsoluteTermPath,
        };

        #endregion ENUM

        #region Fields

        private readonly string _termStoreId;
        private readonly string _termSetId;
        /// <summary>
        /// Only the field-based constructor sets this. When it is null or false, TryGetKeywordTerm
        /// does nothing and returns false.
        /// </summary>
        private readonly bool? _isEnterpriseKeywordsTermSet;
        private readonly Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext _context;
        private readonly SPWebCache _parentWeb;
        /// <summary>
        /// A new id is created per instance, so every log entry written by one service carries the
        /// same id.
        /// </summary>
        private readonly Guid _correlationId;
        /// <summary>
        /// Tells GetTerm(value) whether the last lookup used XML that was already cached.
        /// TryGetTerm sets it to true on entry, and it becomes false only after Load fetches from
        /// the service or the label query runs, which is what limits GetTerm(value) to a single
        /// retry.
        /// </summary>
        private bool _isCachedResult = true;
        /// <summary>
        /// Holds the raw XML of the whole term set. Null or empty means not loaded, which makes the
        /// next TryGetTerm call Load.
        /// </summary>
        private string _entireTermSet = string.Empty;

        #endregion Fields

        #region Constructor

        /// <summary>
        /// The term store id, term set id and keyword flag come from the field, and the web comes
        /// from the field's parent list. A null field or parent chain throws here.
        /// </summary>
        internal TaxonomyService(Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext context, Pelvera.DocKIT.Core.SharePoint.SPFieldCache field)
        {
            _context = context;
            _parentWeb = field.ParentList.ParentWeb;
            _termStoreId = field.TermStoreId;
            _termSetId = field.TermSetId;
            _isEnterpriseKeywordsTermSet = field.IsEnterpriseKeyword;
            _correlationId = Guid.NewGuid();
        }

        /// <summary>
        /// The keyword flag is left null, so lookups through this instance never consult the
        /// keywords term set.
        /// </summary>
        internal TaxonomyService(Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext context, SPWebCache parentWeb, string termStoreId, string termSetId)
        {
            _context = context;
            _parentWeb = parentWeb;
            _termStoreId = termStoreId;
            _termSetId = termSetId;
            _correlationId = Guid.NewGuid();
        }

        #endregion Constructor

        #region GetTerm

        /// <summary>
        /// Returns null when nothing matches or when an exception is raised. Exceptions are logged
        /// together with the value and the term set and term store ids.
        /// </summary>
        internal Term GetTerm(string value)
        {
            try
            {
                // Every ampersand and double quote is replaced with its full-width form before any
                // search, so all the queries below use the substituted text.
                char ampersandChar = Convert.ToChar(38);
                char ampersandFullWidthChar = Convert.ToChar(65286);
                char quoteChar = Convert.ToChar(34);
                char quoteFullWidthChar = Convert.ToChar(65282);
                value = value.Replace(ampersandChar, ampersandFullWidthChar); 
                value = value.Replace(quoteChar, quoteFullWidthChar);

                if (!string.IsNullOrEmpty(value))
                {
                    Term term = null;
                    // A value containing the separator returned by CoreSP.ku.dam() is searched as
                    // a term path, and any other value as a plain label.
                    TaxonomySearchType searchType = value.IndexOf(CoreSP.ku.dam()) < 0 ? TaxonomySearchType.SearchByLabel : TaxonomySearchType.SearchByAbsoluteTermPath;
                    term = GetTerm(value, searchType);

                    // If the term was not matched it was a cached lookup,
                    // and therefore could not be a valid match unless the case
                    // matched exactly.  Because the SharePoint term search
                    // ignores case, we must refresh the cache and perform
                    // another lookup in this case.
                    if (term == null && _isCachedResult)
                    {
                        // Clearing both the local XML and the shared cache entry makes the second
                        // lookup fetch fresh XML through Load. That sets _isCachedResult to false,
                        // so this retry happens at most once per call.
                        ResetTermSet();
                        term = GetTerm(value, searchType);
                    }

                    return term;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(_correlationId, 
                                                      CoreSP.ku.dxe(), 
                                                      CoreSP.ku.dya(), 
                                                      value, 
                                                      _termSetId, 
                                                      _termStoreId,
                                                      ex.Message);
            }

            return null;
        }

        /// <summary>
        /// Returns the first hit of the strategies below, in order. It returns null when all of
        /// them miss or one throws, and the exception is logged with the search type.
        /// </summary>
        private Term GetTerm(string value, TaxonomySearchType searchType)
        {
            Term term = null;

            try
            {
                // Strategy 1:
                // Try the raw value as it was passed in
                if (TryGetTerm(value, searchType, out term))
                {
                    return term;
                }

                // Strategy 2:
                // If the passed value is a path abosolute to the TermSet itself,
                // then we should try to search the term without the first element in the path (the TermStore name)
                // e.g. TermStore-name;Departments;R&D => Departments;R&D
                //
                // After this try the same as above, but whithout the first TermSet element
                // e.g. Departments;R&D => R&D
                if (searchType == TaxonomySearchType.SearchByAbsoluteTermPath)
                {
                    string termNameAbosluteToTermSet = value.Trim();
                    // Each Substring drops everything up to and including the first separator. For
                    // a value A<sep>B<sep>C, the two retries search B<sep>C and then C. With no
                    // separator, IndexOf gives -1 and Substring(0) keeps the whole string, so the
                    // same text is simply retried.
                    termNameAbosluteToTermSet = termNameAbosluteToTermSet.Substring(termNameAbosluteToTermSet.IndexOf(CoreSP.ku.dam()) + 1);

                    if (TryGetTerm(termNameAbosluteToTermSet, searchType, out term))
                    {
                        return term;
                    }

                    termNameAbosluteToTermSet = termNameAbosluteToTermSet.Substring(termNameAbosluteToTermSet.IndexOf(CoreSP.ku.dam()) + 1);

                    if (TryGetTerm(termNameAbosluteToTermSet, searchType, out term))
                    {
                        return term;
                    }
                }

                // If the Term id still not available then check if the request term name is in KeywordTermSet (enterprise term set)
                if (term == null)
                {
                    // The keyword fallback gets the original untrimmed value, whatever the search
                    // type.
                    if (TryGetKeywordTerm(value, out term))
                    {
                        return term;
                    }
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(_correlationId, 
                                                      CoreSP.ku.dxe(), 
                                                      CoreSP.ku.dya(),
                                                      value, 
                                                      searchType.ToString(), 
                                                      _termSetId, 
                                                      _termStoreId,
                                                      exception.Message);
            }

            return null;
        }
        /// <summary>
        /// Can only open a closed term set: passing false, or finding the set already open, changes
        /// nothing. A load failure, or a term store or term set id that is not a GUID, is logged
        /// rather than thrown.
        /// </summary>
        internal bool TermSetOpen(bool isOpen)
        {
            using (ClientContext context = _context.CreateClientContext())
            {

                try
                {
                    TaxonomySession session = TaxonomySession.GetTaxonomySession(context);
                    TermStore termStore = session.TermStores.GetById(new Guid(_termStoreId));
                    Microsoft.SharePoint.Client.Taxonomy.TermSet termSet = termStore.GetTermSet(new Guid(_termSetId));
                    // The session, the store and the term set's IsOpenForTermCreation property are
                    // fetched in one round trip before the flag is read.
                    context.Load(session);
                    context.Load(termStore);
                    context.Load(termSet, t => t.IsOpenForTermCreation);
                    context.ExecuteQuery();
                    if (isOpen && !termSet.IsOpenForTermCreation)
                    {
                        termSet.IsOpenForTermCreation = true;
                        // The changed flag reaches the server only after CommitAll is queued and
                        // the query is executed.
                        termStore.CommitAll();
                        context.ExecuteQuery();
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(_correlationId,
                                                       CoreSP.ku.dxe(),
                                                       CoreSP.ku.dxz(), ex.Message);

                }
            }
            return true;
        }
        /// <summary>
        /// Creates the segments of unavailableTermPath as a nested chain, starting under
        /// parentTermId, and returns the deepest new term. It returns false when the term set is
        /// closed for creation, when the path has no segments, or when any step fails, and failures
        /// are logged.
        /// </summary>
        internal bool TryAddTerm(Guid parentTermId, string unavailableTermPath, out Term term)
        {
            term = null;
            try
            {
                using (ClientContext context = _context.CreateClientContext())
                {
                    TaxonomySession session = TaxonomySession.GetTaxonomySession(context);
                    TermStore termStore = session.TermStores.GetById(new Guid(_termStoreId));
                    Microsoft.SharePoint.Client.Taxonomy.TermSet termSet = termStore.GetTermSet(new Guid(_termSetId));
                    Microsoft.SharePoint.Client.Taxonomy.Term parentTerm = termSet.GetTerm(parentTermId);
                    context.Load(session);
                    context.Load(termStore);
                    context.Load(termSet, t => t.IsOpenForTermCreation);
                    context.Load(parentTerm);
                    // Loads the parent term along with the term set, so that IsFound can later
                    // check the parent's ServerObjectIsNull.
                    context.ExecuteQuery();
                    if (termSet.IsOpenForTermCreation)
                    {
                        try
                        {
                            string createdTermLabel = null;
                            Microsoft.SharePoint.Client.Taxonomy.Term term_Lable = null;
                            bool firstTerm = true;
                            // Empty entries are dropped, so leading, trailing or doubled
                            // separators create no blank terms. A path made only of separators
                            // creates nothing, and term stays null.
                            string[] termLabels = unavailableTermPath.Split(new string[] { CoreSP.ku.dam() }, StringSplitOptions.RemoveEmptyEntries);
                            // Every new term gets the term store's default language and a freshly
                            // generated GUID.
                            int lCID = termStore.DefaultLanguage;
                            foreach (var unvailableTermLabel in termLabels)
                            {
                                if (firstTerm)
                                {
                                    firstTerm = false;
                                    // The first segment attaches to the parent term when it exists
                                    // on the server, and otherwise goes directly under the term
                                    // set. For example, segments X and Y under an existing parent
                                    // P create P/X and then P/X/Y.
                                    if (IsFound(parentTerm))
                                    {
                                        term_Lable = parentTerm.CreateTerm(unvailableTermLabel, lCID, Guid.NewGuid());
                                    }
                                    else
                                    {
                                        term_Lable = termSet.CreateTerm(unvailableTermLabel, lCID, Guid.NewGuid());
                                    }
                                }
                                else
                                {
                                    // Each later segment nests under the one created just before
                                    // it.
                                    term_Lable = term_Lable.CreateTerm(unvailableTermLabel, lCID, Guid.NewGuid());
                                }
                                context.Load(term_Lable);
                                createdTermLabel = unvailableTermLabel;
                            }
                            // All created terms are committed together in one round trip. If that
                            // fails, the catch below logs it and term stays null.
                            termStore.CommitAll();
                            context.ExecuteQuery();
                            if (!string.IsNullOrWhiteSpace(createdTermLabel))
                            {
                                // The returned Term describes only the last, deepest segment, with
                                // its server GUID and its PathOfTerm.
                                term = new Term(createdTermLabel, term_Lable.Id.ToString(), term_Lable.PathOfTerm);
                            }

                        }
                        catch (Exception ex)
                        {
                            // The parent's path is included in the log only when the parent term
                            // was loaded and exists on the server.
                            if (parentTerm.ServerObjectIsNull != null)
                            {
                                if (!parentTerm.ServerObjectIsNull.Value)
                                {
                                    LogService.ActiveLogWriter.WriteError(_correlationId, CoreSP.ku.dxe(), CoreSP.ku.ªµ(), CoreSP.ku.dxy(), parentTerm.PathOfTerm, unavailableTermPath, ex.Message);
                                }
                                else
                                {
                                    LogService.ActiveLogWriter.WriteError(_correlationId, CoreSP.ku.dxe(), CoreSP.ku.ªµ(), CoreSP.ku.dxy(), unavailableTermPath, ex.Message);
                                }
                            }
                            else
                            {
                                LogService.ActiveLogWriter.WriteError(_correlationId, CoreSP.ku.dxe(), CoreSP.ku.ªµ(), CoreSP.ku.dxy(), unavailableTermPath, ex.Message);
                            }
                        }
                        finally
                        {
                            // Runs whether creation succeeded or failed, discarding the cached
                            // term set XML so that later lookups load the changed term set.
                            ResetTermSet();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(_correlationId, CoreSP.ku.dxe(), CoreSP.ku.ªµ(), ex.Message);
            }
            return term != null;
        }
        /// <summary>
        /// Returns true only when the term was loaded and the server reported that it exists. A
        /// null reference or an unset ServerObjectIsNull counts as not found.
        /// </summary>
        private bool IsFound(Microsoft.SharePoint.Client.Taxonomy.Term term)
        {
            if (term == null) return false;
            if (term.ServerObjectIsNull != null) return !term.ServerObjectIsNull.Value;
            return false;
        }
        /// <summary>
        /// Attempts to load the term set
        /// </summary>
        private void Load()
        {
            try
            {
                // The context's cache is keyed by term set GUID. A miss or a whitespace-only entry
                // leads to fetching the whole term set from the taxonomy web service, and a
                // non-GUID id throws here and is logged.
                if (!_context.TryGetTermSetCache(new Guid(_termSetId), out _entireTermSet) || string.IsNullOrWhiteSpace(_entireTermSet))
                {
                    string lcid = CoreSP.ku.dxs();
                    string userOptionMap = CoreSP.ku.dxt();
                    // The term store and term set ids are formatted into the argument strings the
                    // service call expects.
                    string sspGuid = string.Format(CoreSP.ku.dxu(), _termStoreId);
                    string termSetGuid = string.Format(CoreSP.ku.dxv(), _termSetId);
                    var siteUrl = _parentWeb.Url.TrimEnd('/');
                    int stampID = 0;
                    string timeStamp = null;
                    using (TaxonomyManagement.TaxonomyWebService service = new TaxonomyWebService())
                    {
                        // Service URL has for some reason to be absolute. So calling this always relative will not work.
                        service.Url = string.Format(CoreSP.ku.dxp(), siteUrl);

                        // Call service
                        _entireTermSet = service.GetTermSets(sspGuid, termSetGuid,
                            stampID, lcid, userOptionMap, ref timeStamp);
                        // Storing the fetched XML in the context lets later lookups on the same
                        // context reuse it. Setting _isCachedResult to false marks this result as
                        // fresh, so GetTerm(value) does not retry.
                        _context.UpdateTermSetCache(new Guid(_termSetId), _entireTermSet);
                        _isCachedResult = false;
                    }
                }

            }
            catch (Exception ex)
            {
                // If this leaves _entireTermSet null or empty, TryGetTerm falls back to the label
                // query against the web service.
                LogService.ActiveLogWriter.WriteError(_correlationId, 
                                                      CoreSP.ku.dxe(), 
                                                      CoreSP.ku.dxw(), 
                                                      _parentWeb.Url, ex.Message);
            }
        }
        /// <summary>
        /// Clears the in-memory XML and the context's cache entry for this term set, and writes a
        /// trace only when an entry was actually removed.
        /// </summary>
        private void ResetTermSet()
        {
            _entireTermSet = string.Empty;
            if (_context.TryRemoveTermSetCache(new Guid(_termSetId)))
            {
                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_correlationId, 
                                                                            CoreSP.ku.dxe(), 
                                                                            CoreSP.ku.dxf(), 
                                                                            _termSetId));
            }
        }
        #endregion GetTerm

        #region TryGetTerm

        /// <summary>
        /// Splits the value into a last-segment name and a parent path. It then searches the term
        /// set XML for nodes matching that name and checks each candidate's term element against
        /// the path and term set until one matches.
        /// </summary>
        private bool TryGetTerm(string value, TaxonomySearchType searchType, out Term term)
        {
            string searchTermName = value.Trim();
            string fullTermPath = string.Empty;
            string fullTermPath4Guid = string.Empty;

            term = null;
            // Reset on every call; only the two branches below that fetch fresh data set it back
            // to false.
            _isCachedResult = true;

            // Path parsing also runs in label mode when the value contains the separator.
            // Otherwise the trimmed value is the search name and the path stays empty.
            if (value.IndexOf(CoreSP.ku.dam()) >= 0 || searchType == TaxonomySearchType.SearchByAbsoluteTermPath)
            {
                // We support "Level One Term_Name;Level Two Term_Name;Term_Label_Name"
                // where label name is the term name and the first semi-colon delimited items
                // are the lineage of the taxonomy tree. 

                // Extract the search term name out which is after last semi-colon
                // and the full term path which is everything before the last semi-colon
                int lastIndexOf = value.LastIndexOf(CoreSP.ku.dam());
                // For example, A<sep>B<sep>C gives the search name C and the parent path A<sep>B.
                // A trailing separator gives an empty search name.
                if (lastIndexOf > -1)
                {
                    searchTermName = value.Substring(lastIndexOf + 1);
                    fullTermPath = value.Substring(0, lastIndexOf).Trim();
                    // One leading separator is removed, so a parent path written with or without
                    // it compares the same. The separators are then swapped for the
                    // CoreSP.ku.dve() form used in the term set XML.
                    if(fullTermPath.StartsWith(CoreSP.ku.dam()))
                    {
                        fullTermPath = fullTermPath.Substring(1);
                    }

                    // Convert the term path passed into an Term path with GUID values to compare against.
                    // This because the term names may not be described unique enough to find
                    // e.g. Contoso > Departments > R&D  Hence InfoPath Users will often key the Guids of the parent terms
                    fullTermPath4Guid = fullTermPath.Replace(CoreSP.ku.dam(), CoreSP.ku.dve());
                }
            }

            // An empty cached term set is treated as a cache miss,
            // so the term set is loaded from the web service
            if (string.IsNullOrEmpty(_entireTermSet))
            {
                Load();
            }
            if (!string.IsNullOrEmpty(_entireTermSet))
            {
                using (StringReader stringReader = new StringReader(_entireTermSet))
                {
                    XPathDocument xpathDocument = new XPathDocument(stringReader);
                    XPathNavigator xpathNavigator = xpathDocument.CreateNavigator();
                    // The query built from CoreSP.ku.ªª() selects nodes by the search name alone,
                    // and the path and term set are checked afterwards for each hit.
                    string query = string.Format(CoreSP.ku.ªª(), searchTermName);

                    // Add the needed namespaces
                    XPathXsltContext context = new XPathXsltContext();
                    context.AddNamespace(CoreSP.ku.dxk(), CoreSP.ku.dxl());

                    // First lets look for the term based on the Search Term name
                    XPathExpression expression = xpathNavigator.Compile(query);
                    expression.SetContext(context);
                    XPathNodeIterator nodeIterator = xpathNavigator.Select(expression);
                    // With no hits, term stays null and the method returns false.
                    if (nodeIterator.Count < 1)
                    {
                        term = null;
                    }
                    else
                    {
                        // The loop stops at the first candidate that passes GetTerm's query. A
                        // candidate that cannot move up two levels is skipped.
                        while (term == null && nodeIterator.MoveNext())
                        {
                            XPathNavigator xpathNode = nodeIterator.Current;
                            // Move up to the T element
                            if (xpathNode != null && (xpathNode.MoveToParent() && xpathNode.MoveToParent()))
                            {
                                string backUpNode = xpathNode.OuterXml;

                                term = GetTerm(backUpNode, CoreSP.ku.dxr(), searchTermName, fullTermPath4Guid, searchType, _termSetId);
                            }
                        }
                    }
                }
            }
            else
            {
                // Without term set XML, the label query to the web service is used instead, and
                // its result is marked fresh so GetTerm(value) will not retry.
                term = GetTermByLabel(searchTermName, fullTermPath4Guid, searchType, _termSetId);
                _isCachedResult = false;
            }

            return term != null;
        }

        /// <summary>
        /// Asks the web service for terms whose label exactly matches termLabel, then filters the
        /// returned XML with the same path and term set query used for cached lookups.
        /// </summary>
        private Term GetTermByLabel(string termLabel, string termPath, TaxonomySearchType searchType, string termSetId)
        {
            const string lcid = "";
            using (TaxonomyWebService service = new TaxonomyWebService())
            {
                // Call service
                string siteUrl = _parentWeb.Url.TrimEnd('/');
                service.Url = string.Format(CoreSP.ku.dxp(), siteUrl);

                string contents = service.GetTermsByLabel(termLabel, 0, StringMatchOption.ExactMatch, 100, lcid, false);
                return GetTerm(contents, CoreSP.ku.dxq(), termLabel, termPath, searchType, termSetId);
            }
        }
        /// <summary>
        /// Selects the first node matching the term set id, and the path as well when one is given
        /// or the search is by path. It builds a Term from the element two levels up: its GUID
        /// attribute, its stored label and a label path. Returns null for empty content or no
        /// match.
        /// </summary>
        private Term GetTerm(string content, string queryBase, string termLabel, string termPath, TaxonomySearchType searchType, string termSetId)
        {
            Term term = null;

            if (!string.IsNullOrEmpty(content))
            {
                // An absolute-path search uses the path query even when termPath is empty.
                bool isPathSpecified = !string.IsNullOrEmpty(termPath) || (searchType == TaxonomySearchType.SearchByAbsoluteTermPath);

                // Loop through the results until finding an exact match
                using (StringReader stringReader = new StringReader(content))
                {
                    XPathDocument xpathDocument = new XPathDocument(stringReader);
                    XPathNavigator xpathNodeIterator = xpathDocument.CreateNavigator();

                    string query = string.Format(CoreSP.ku.dxi(),
                                                 queryBase,
                                                 termSetId);

                    if (isPathSpecified)
                    {
                        query = string.Format(CoreSP.ku.dxj(),
                                              queryBase,
                                              termPath,
                                              termSetId);
                    }

                    // Add the needed namespaces
                    XPathXsltContext context = new XPathXsltContext();
                    context.AddNamespace(CoreSP.ku.dxk(), CoreSP.ku.dxl());

                    // choose a node from using the query variable
                    XPathExpression expression = xpathNodeIterator.Compile(query);
                    expression.SetContext(context);
                    XPathNavigator xpathNavigator = xpathNodeIterator.SelectSingleNode(expression);

                    // select nodes and extract guid/label values
                    // Stopping at the first match found
                    if (xpathNavigator != null)
                    {
                        // The path attribute is read from the matched node itself, before the
                        // navigator moves up.
                        string termpath = xpathNavigator.GetAttribute(CoreSP.ku.dxm(), "");
                        if (xpathNavigator != null && (xpathNavigator.MoveToParent() && xpathNavigator.MoveToParent()))
                        {
                            string guid = xpathNavigator.GetAttribute(CoreSP.ku.dxn(), "");
                            string labelPath = string.Empty;

                            // This should be equal to the original passed in except for cases like C# vs. c#
                            termLabel = GetTermLabel(xpathNavigator.OuterXml, CoreSP.ku.dxo());

                            // A term with no stored path uses its label as its label path.
                            // Otherwise the separators are swapped back from the CoreSP.ku.dve()
                            // form and combined with the label through the CoreSP.ku.duj() format.
                            if (string.IsNullOrEmpty(termpath))
                            {
                                labelPath = termLabel;
                            }
                            else
                            {
                                //convert the guid term path back to a name term path
                                labelPath = string.Format(CoreSP.ku.duj(),
                                                          termpath.Replace(CoreSP.ku.dve(), CoreSP.ku.dam()), termLabel);
                            }
                            term = new Term(termLabel, guid, labelPath);
                        }
                    }
                }
            }

            return term;
        }

        /// <summary>
        /// Returns the label attribute of the first node that queryBase selects in the given XML,
        /// or an empty string when nothing matches.
        /// </summary>
        private string GetTermLabel(string content, string queryBase)
        {
            string termLabel = string.Empty;

            // Loop through the results until finding an exact match
            using (StringReader stringReader = new StringReader(content))
            {
                XPathDocument xpathDocument = new XPathDocument(stringReader);
                XPathNavigator xpathNodeIterator = xpathDocument.CreateNavigator();

                // choose a node from using the query variable
                XPathNavigator xpathNavigator = xpathNodeIterator.SelectSingleNode(queryBase);

                if (xpathNavigator != null)
                {
                    termLabel = xpathNavigator.GetAttribute(CoreSP.ku.dxh(), "");
                }
            }

            return termLabel;
        }

        /// <summary>
        /// Only runs for instances flagged as enterprise keyword fields. It then checks that the
        /// configured term set is the default keywords term set and searches that set by the
        /// value's last segment.
        /// </summary>
        private bool TryGetKeywordTerm(string value, out Term term)
        {
            term = null;

            if (_isEnterpriseKeywordsTermSet.HasValue && _isEnterpriseKeywordsTermSet.Value)
            {
                try
                {
                    using (ClientContext context = _context.CreateClientContext())
                    {
                        TaxonomySession session = TaxonomySession.GetTaxonomySession(context);
                        TermStore termStore = session.GetDefaultKeywordsTermStore();
                        Microsoft.SharePoint.Client.Taxonomy.TermSet termSet = termStore.KeywordsTermSet;
                        context.Load(termSet);
                        context.ExecuteQuery();

                        // new Guid throws on a malformed id. The catch below logs it, and false is
                        // returned.
                        if (termSet.Id.Equals(new Guid(_termSetId)))
                        {
                            string searchTerm = value.Trim();
                            int lastIndexOf = searchTerm.LastIndexOf(CoreSP.ku.dam());
                            string searchTermName = lastIndexOf > -1 ? searchTerm.Substring(lastIndexOf + 1) : searchTerm;
                            // TrimUnavailable leaves out terms that are not available for tagging.
                            TermCollection termCollection = termSet.GetTerms(new LabelMatchInformation(context)
                            {
                                TermLabel = searchTermName,
                                TrimUnavailable = true
                            });
                            context.Load(termCollection);
                            context.ExecuteQuery();

                            if (termCollection.ServerObjectIsNull != null)
                            {
                                if (!termCollection.ServerObjectIsNull.Value)
                                {
                                    // When several keywords share the label, only the first match
                                    // is used.
                                    Microsoft.SharePoint.Client.Taxonomy.Term keywordTerm = termCollection.FirstOrDefault();
                                    if (keywordTerm != null)
                                    {
                                        if (keywordTerm.ServerObjectIsNull != null)
                                        {
                                            if (!keywordTerm.ServerObjectIsNull.Value)
                                            {
                                                term = new Term(keywordTerm.Name, keywordTerm.Id.ToString(), keywordTerm.PathOfTerm);
                                                return true;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(_correlationId,
                                                          CoreSP.ku.dxe(),
                                                          CoreSP.ku.dxg(), 
                                                          ex.Message);
                }
            }

            return false;
        }

        #endregion TryGetTerm
    }

    #region Resposne Sub Classes

    /// <summary>
    /// Result of a lookup or a creation: the label as stored, the term GUID as text, and the label
    /// path. All three are set once by the constructor.
    /// </summary>
    internal sealed class Term
    {
        internal string TermLabel { get; private set; }
        internal string TermGuid { get; private set; }
        internal string TermPath { get; private set; }

        internal Term(string label, string id, string path)
        {
            TermLabel = label;
            TermGuid = id;
            TermPath = path;
        }
    }

    /// <summary>
    /// Pairs a term set identity with its term store identity and the names of both, all set once
    /// by the constructor.
    /// </summary>
    internal sealed class TermSet
    {
        internal Guid Id { get; private set; }
        internal Guid TermStoreId { get; private set; }
        internal string TermSetName { get; private set; }
        internal string TermStoreName { get; private set; }

        internal TermSet(Guid id, string termSetName, Guid termStoreId, string termStoreName)
        {
            Id = id;
            TermStoreId = termStoreId;
            TermSetName = termSetName;
            TermStoreName = termStoreName;
        }
    }
    #endregion Resposne Sub Classes
}
