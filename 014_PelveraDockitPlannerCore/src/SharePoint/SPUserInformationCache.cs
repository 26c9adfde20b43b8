/*
 * Builds an in-memory index of a site's users and groups and answers lookups against it, with a
 * live server resolution as a fallback. MountAsync fills the shared _allPrincipalsCache in one of
 * two ways: over REST by paging through the user information list, or, when REST is unavailable,
 * by calling the SOAP user and group services in parallel. QueryUserID filters the cached
 * principals by login name, trimmed login name, email or title and turns the matches into a query
 * result through GetResult. When no result comes out of that lookup, ResolvePrincipal asks the
 * server to resolve the value, adds the resolved user to the cache and records each literal it has
 * tried in _allUserLiteralsProcessed. MountAsync should run before QueryUserID; otherwise the
 * cache holds only principals added by ResolvePrincipal.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities.UserGroupManagement;
using Pelvera.Dockit.Planner.Core.Utilities;
using Microsoft.SharePoint.Client;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPPrincipalType = Pelvera.DocKIT.Core.SharePoint.SPPrincipalType;
using SPUserQueryType = Pelvera.DocKIT.Core.SharePoint.SPUserQueryType;
using SPUserQueryResultStatus = Pelvera.DocKIT.Core.SharePoint.SPUserQueryResultStatus;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Caches the users and groups of a site.
    /// </summary>
    public sealed class SPUserInformationCache
    {
        /// <summary>
        /// Host context that supplies the web, document fetches by URL and client contexts for
        /// server-side resolution.
        /// </summary>
        private readonly SPClaimsContext _context;

        /// <summary>
        /// Stores all user search literals that was processed
        /// to prevent request hitting SharePoint frequently for
        /// same user query.
        /// </summary>
        private readonly ConcurrentDictionary<string, int> _allUserLiteralsProcessed;

        /// <summary>
        /// Collection of all users and groups.
        /// </summary>
        internal readonly ConcurrentDictionary<int, SPPrincipalCache> _allPrincipalsCache;

        /// <summary>
        /// Both dictionaries start empty, and nothing is fetched until MountAsync runs.
        /// </summary>
        internal SPUserInformationCache(SPClaimsContext context)
        {
            _context = context;
            _allUserLiteralsProcessed = new ConcurrentDictionary<string, int>();
            _allPrincipalsCache = new ConcurrentDictionary<int, SPPrincipalCache>();
        }

        /// <summary>
        /// Returns true once a load path completes. It returns false for the global site template
        /// or when an exception reaches the catch blocks here. Errors inside
        /// LoadAllUsersAndGroupsAsync and the SOAP handlers are logged where they occur and never
        /// reach these catches, so a partial load still reports true.
        /// </summary>
        internal async Task<bool> MountAsync()
        {
            bool result = false;

            try
            {
                if (SPClaimsContext.IsRestApiAvailable(_context.Web))
                {
                    // Sites on the global template are skipped and report false without logging,
                    // which leaves the cache empty.
                    if (_context.Web.WebTemplate.Equals(Constants.SITE_GLOBAL_TEMPLATE, StringComparison.InvariantCultureIgnoreCase))
                    {
                        return false;
                    }

                    // TrimEnd('/') drops a trailing slash from the web URL before the constant
                    // path is appended. The two requests are independent, so both are started
                    // before WhenAll awaits them, and their Result is read only afterwards.
                    var userInfoListDocumentTask = _context.GetDocumentAsync(_context.Web.ServerRelativeUrl.TrimEnd('/') + Constants.USER_INTERFOLIST_ITEMS, false);
                    var userInfoListFolderDocumentTask = _context.GetDocumentAsync(_context.Web.ServerRelativeUrl.TrimEnd('/') + Constants.USER_INFO_LIST_FOLDERS, false);

                    await Task.WhenAll(userInfoListDocumentTask, userInfoListFolderDocumentTask).ConfigureAwait(false);

                    var userInfoListItemsNavigator = userInfoListDocumentTask.Result.CreateNavigator();

                    // Id comes from the list-id attribute of the root node, and ServerRelativeUrl
                    // from the root folder's attribute below.
                    Id = userInfoListItemsNavigator.SelectSingleNode(Constants.NODE_ROOT, SPClaimsContext.DefaultNamespaces).EnsureAvailability(Constants.ATTRIBUTE_LIST_ID).GetNodeValueOrEmpty();

                    var userInfoListFolderNavigator = userInfoListFolderDocumentTask.Result.CreateNavigator();

                    ServerRelativeUrl = userInfoListFolderNavigator.SelectSingleNode(Constants.NODE_ROOT_FOLDER, SPClaimsContext.DefaultNamespaces).EnsureAvailability(Constants.ATTRIBUTE_SERVER_RELATIVE_URL).GetNodeValueOrEmpty();

                    // Paging runs after Id and ServerRelativeUrl are set, so those two properties
                    // are filled even when loading the principals fails.
                    await LoadAllUsersAndGroupsAsync().ConfigureAwait(false);

                    result = true;
                }
                else
                {
                    // Users and groups come from separate SOAP calls that both write into the same
                    // concurrent dictionary, so the two calls can run in parallel.
                    await Task.WhenAll(GetUsersAsync(), GetGroupsAsync());

                    result = true;
                }
            }
            catch (AggregateException ex)
            {
                // Returning true from Handle marks each inner exception as handled after logging
                // it. Nothing is rethrown, and result stays false.
                ex.Handle(x =>
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_MOUNT_SP_CONTEXT, x.Message);
                    return true;
                });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_MOUNT_SP_CONTEXT, ex.Message);
            }

            return result;
        }

        /// <summary>
        /// Each principal the handler yields is added under its ID. If IDs collide, whichever
        /// principal arrives first keeps the slot.
        /// </summary>
        private Task GetUsersAsync()
        {
            var handler = new UserSoapHandler(_context);

            return handler.GetUserCollectionFromWebAsync(_context.Web, (principal) =>
            {
                _allPrincipalsCache.TryAdd(principal.ID, principal);
                // The traversor must return a Task. Task.Delay(1) supplies one that completes
                // after about a millisecond, and the handler awaits it for each principal.
                return Task.Delay(1);
            });
        }

        private Task GetGroupsAsync()
        {
            var handler = new UserSoapHandler(_context);

            return handler.GetGroupCollectionFromWebAsync(_context.Web, (principal) =>
            {
                _allPrincipalsCache.TryAdd(principal.ID, principal);
                return Task.Delay(1);
            });
        }

        /// <summary>
        /// Follows the list's paging links: each page's rows are cached, and then the next-page
        /// link's href becomes the next URL. The loop ends when there is no next-page node or its
        /// href is blank; GetAttribute returns an empty string for a missing attribute, which also
        /// ends the loop. Any exception stops paging and is logged, and the pages already loaded
        /// stay in the cache.
        /// </summary>
        private async Task LoadAllUsersAndGroupsAsync()
        {
            try
            {
                string nextPageUrl = _context.Web.ServerRelativeUrl.TrimEnd('/') + Constants.USER_INFO_LIST_ALL_ITEMS;

                do
                {
                    var document = await _context.GetDocumentAsync(nextPageUrl, false);
                    var navigator = document.CreateNavigator();

                    LoadPrincipals(document);

                    var nextPageNode = navigator.SelectSingleNode(Constants.NODE_NEXT_PAGE, SPClaimsContext.DefaultNamespaces);

                    nextPageUrl = nextPageNode != null
                        ? nextPageNode.GetAttribute(Constants.ATTRIBUTE_HREF, SPClaimsContext.DefaultNamespaces.DefaultNamespace)
                        : null;

                } while (!string.IsNullOrWhiteSpace(nextPageUrl));
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_LOAD_USER_AND_GROUP, ex.Message);
            }
        }

        /// <summary>
        /// Returns null only for a null, empty or whitespace value. Otherwise the cached principals
        /// are filtered on the chosen field, case-insensitively under the invariant culture, and
        /// GetResult turns the matches into Found, Multiple or NotFound.
        /// </summary>
        internal SPUserQueryResult QueryUserID(string value, SPUserQueryType queryType = SPUserQueryType.Auto)
        {
            if (string.IsNullOrWhiteSpace(value))
            {
                return null;
            }
            
            SPUserQueryResult result = null;

            try
            {
                var principal = _allPrincipalsCache.Values;

                switch (queryType)
                {
                    // Auto accepts a match on any of the four fields and skips fields that are
                    // null or empty. For example, if one principal's login name and another
                    // principal's title both equal the value, two principals match and the result
                    // is Multiple.
                    case SPUserQueryType.Auto:
                        result = GetResult(principal
                                                .Where(p => (!string.IsNullOrEmpty(p.LoginName) && p.LoginName.Equals(value, StringComparison.InvariantCultureIgnoreCase)) ||
                                                            (!string.IsNullOrEmpty(p.TrimmedLoginName) && p.TrimmedLoginName.Equals(value, StringComparison.InvariantCultureIgnoreCase)) ||
                                                            (!string.IsNullOrEmpty(p.Email) && p.Email.Equals(value, StringComparison.InvariantCultureIgnoreCase)) ||
                                                            (!string.IsNullOrEmpty(p.Title) && p.Title.Equals(value, StringComparison.InvariantCultureIgnoreCase))));
                        break;
                    case SPUserQueryType.LoginName:
                        // The single-field cases use the static string.Equals, so a principal
                        // with a null field simply does not match.
                        result = GetResult(principal.Where(p => string.Equals(p.LoginName, value, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                    case SPUserQueryType.TrimmedLoginName:
                        result = GetResult(principal.Where(p => string.Equals(p.TrimmedLoginName, value, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                    case SPUserQueryType.DisplayName:
                        result = GetResult(principal.Where(p => string.Equals(p.Title, value, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                    case SPUserQueryType.EmailAddress:
                        result = GetResult(principal.Where(p => string.Equals(p.Email, value, StringComparison.InvariantCultureIgnoreCase)));
                        break;
                    // An unlisted query type leaves result null, which sends the value to
                    // ResolvePrincipal below.
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_QUERY_PRINCIPAL, ex.Message, ex.StackTrace);
            }

            // GetResult always sets Found, Multiple or NotFound. The server fallback therefore
            // runs only while result is still null, which happens after an exception in the filter
            // or for an unlisted query type. A cached NotFound or Multiple is returned as it is,
            // without contacting the server.
            if (result == null || result.Status == SPUserQueryResultStatus.Undefined)
            {
                return ResolvePrincipal(value);
            }

            return result;
        }

        private SPUserQueryResult SearchUserID(string value)
        {
            if (string.IsNullOrWhiteSpace(value))
            {
                return null;
            }

            var result = _allPrincipalsCache.Values.Where(principal =>
                                principal.LoginName.EndsWith(@"|" + value, StringComparison.InvariantCultureIgnoreCase) ||
                                principal.LoginName.Equals(value, StringComparison.InvariantCultureIgnoreCase) ||
                                principal.TrimmedLoginName.Equals(value, StringComparison.InvariantCultureIgnoreCase) ||
                                principal.Email.Equals(value, StringComparison.InvariantCultureIgnoreCase) ||
                                principal.Title.Equals(value, StringComparison.InvariantCultureIgnoreCase));


            return GetResult(result);
        }

        /// <summary>
        /// Counts the matches: zero gives NotFound, exactly one gives Found with that principal's
        /// details, and two or more give Multiple. Count and FirstOrDefault each enumerate the
        /// sequence, so the filter runs again each time. Results other than Found carry UserId -1
        /// and SPPrincipalType.None.
        /// </summary>
        private SPUserQueryResult GetResult(IEnumerable<SPPrincipalCache> principals)
        {
            try
            {
                if (principals != null && principals.Count() > 0)
                {
                    var principal = principals.FirstOrDefault();

                    // Reached only when the first matching element is itself null.
                    if(principal == null)
                    {
                        return new SPUserQueryResult()
                        {
                            Status = SPUserQueryResultStatus.NotFound,
                            UserId = -1,
                            PrincipalType = SPPrincipalType.None
                        };
                    }

                    // The idea is to make an attempt to match all possible literals we have on user (login name, trimmed login name, email address
                    // and display name). If we have only one match we are certain we found the principal.
                    if (principals.Count() == 1)
                    {
                        return new SPUserQueryResult()
                        {
                            Status = SPUserQueryResultStatus.Found,
                            Name = principal.Name,
                            UserName = principal.LoginName,
                            UserId = principal.ID,
                            Email = principal.Email,
                            PrincipalType = principal.Type
                        };
                    }
                    else
                    {
                        return new SPUserQueryResult()
                        {
                            Status = SPUserQueryResultStatus.Multiple,
                            UserId = -1,
                            PrincipalType = SPPrincipalType.None
                        };
                    }
                }

                return new SPUserQueryResult()
                {
                    Status = SPUserQueryResultStatus.NotFound,
                    UserId = -1,
                    PrincipalType = SPPrincipalType.None
                };
            }
            catch (Exception ex)
            {
                // A failure while evaluating the matches is logged and reported as NotFound rather
                // than thrown.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_USER_RESULT, ex.Message);

                return new SPUserQueryResult()
                {
                    Status = SPUserQueryResultStatus.NotFound,
                    UserId = -1,
                    PrincipalType = SPPrincipalType.None
                };
            }
        }

        /// <summary>
        /// Resolves a value on the server once for each exact literal. TryAdd on
        /// _allUserLiteralsProcessed succeeds only the first time, and the dictionary compares
        /// strings case-sensitively by default. Later calls with the same string skip the server
        /// and return NotFound, even when the first call found the user.
        /// </summary>
        private SPUserQueryResult ResolvePrincipal(string value)
        {
            try
            {
                if (_allUserLiteralsProcessed.TryAdd(value, 0))
                {
                    using (var client = _context.CreateClientContext())
                    {
                        // EnsureUser, Load and ExecuteQuery make one round trip that resolves the
                        // value to a site user. If the value cannot be resolved, ExecuteQuery
                        // throws and the catch below reports NotFound.
                        var user = client.Web.EnsureUser(value);
                        client.Load(user);
                        client.ExecuteQuery();

                        var principal = new SPPrincipalCache(user);

                        // The resolved user goes into the shared cache so that later QueryUserID
                        // calls can match it without the fallback. An existing entry with the same
                        // ID is kept, and the clash is only traced. The Found result is still
                        // built from the freshly resolved principal.
                        if (!_allPrincipalsCache.TryAdd(principal.ID, principal))
                        {
                            // Don't log since it's only useful for diagnostics purpose.
                            LogService.Trace(() =>
                            {
                                LogService.ActiveLogWriter.WriteLine(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_RESOLVE_PRINCIPAL, principal.LoginName, principal.ID.ToString(), "already cached. This user has not been processed during before.");
                            });
                        }

                        return new SPUserQueryResult()
                        {
                            Status = SPUserQueryResultStatus.Found,
                            Name = principal.Name,
                            UserName = principal.LoginName,
                            UserId = principal.ID,
                            Email = principal.Email,
                            PrincipalType = principal.Type
                        };
                    }
                }
            }
            catch (Exception ex)
            {
                // No principal found.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_RESOLVE_PRINCIPAL, value, ex.Message);
            }

            // Reached on a server error or when the literal was already tried.
            return new SPUserQueryResult()
            {
                Status = SPUserQueryResultStatus.NotFound,
                UserId = -1,
                PrincipalType = SPPrincipalType.None
            };
        }

        /// <summary>
        /// Current host site collection.
        /// </summary>
        internal SPClaimsContext Context
        {
            get { return _context; }
        }

        /// <summary>
        /// Id and ServerRelativeUrl are set only on the REST path of MountAsync; otherwise they
        /// keep their default of null.
        /// </summary>
        internal string Id { get; private set; }

        internal string ServerRelativeUrl { get; private set; }

        /// <summary>
        /// If the rows of a page cannot be selected, the error is logged and that page adds
        /// nothing. AddPrincipal catches its own errors, so one bad row does not stop the others.
        /// </summary>
        private void LoadPrincipals(XPathDocument document)
        {
            try
            {
                var userNodes = document.CreateNavigator().Select(Constants.NODE_ROWS, SPClaimsContext.DefaultNamespaces);

                foreach(XPathNavigator navigator in userNodes)
                {
                    AddPrincipal(navigator);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_LOAD_PRINCIPALS, ex.Message);
            }
        }

        private void AddPrincipal(XPathNavigator navigator)
        {
            try
            {
                var principal = new SPPrincipalCache(navigator);
                // Duplicate IDs across pages are ignored, and the first row seen stays in the
                // cache.
                _allPrincipalsCache.TryAdd(principal.ID, principal);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_BUILD_LIST_CACHE, ex.Message);
            }
        }

        #region SOAP USER AND GROUP SERVICE
        /// <summary>
        /// Turns the service's event-based call into a Task. The completion handler is attached
        /// before the call starts, so the completion cannot be missed. The handler then completes
        /// the task with the error, a cancellation or the returned node, and the TrySet methods
        /// keep a repeated completion from throwing.
        /// </summary>
        internal static Task<XmlNode> GetGroupCollectionFromSiteAsync(Pelvera.DocKIT.Utilities.UserGroupManagement.UserGroup service)
        {
            var tcs = new TaskCompletionSource<XmlNode>();

            service.GetGroupCollectionFromSiteCompleted += (object s, Pelvera.DocKIT.Utilities.UserGroupManagement.GetGroupCollectionFromSiteCompletedEventArgs e) =>
            {
                if (e.Error != null)
                {
                    tcs.TrySetException(e.Error);
                }
                else if (e.Cancelled)
                {
                    tcs.TrySetCanceled();
                }
                else
                {
                    tcs.TrySetResult(e.Result);
                }
            };

            service.GetGroupCollectionFromSiteAsync();

            return tcs.Task;
        }

        /// <summary>
        /// Wraps the SOAP user and group service for one web. Each call creates and disposes its
        /// own service instance.
        /// </summary>
        public class UserSoapHandler
        {
            private SPClaimsContext _context;

            public UserSoapHandler(SPClaimsContext context)
            {
                _context = context;
            }

            /// <summary>
            /// Points the service at the web's URL through the URL template and awaits the user
            /// collection. It then wraps each child of the user node and awaits the traversor for
            /// it, one at a time. Any failure is logged, including a child that fails the
            /// XmlElement cast in the foreach, and the returned task completes normally either way.
            /// </summary>
            internal async Task GetUserCollectionFromWebAsync(SPWebCache parentWeb, Func<SPPrincipalCache, Task> traversor)
            {
                using (var service = new UserGroup(parentWeb.Context))
                {
                    try
                    {
                        service.Url = string.Format(Constants.URL_TEMPLATE_LIST_SERVICE, parentWeb.Url);

                        var SoapResult = await GetUserCollectionFromSiteAsync(service);

                        foreach(XmlElement user in SoapResult[Constants.NODE_USER].ChildNodes)
                        {
                            await traversor(new SPPrincipalCache(_context, user));
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_GET_WEB_USERS, ex.Message);
                    }
                }
            }

            /// <summary>
            /// Same flow as GetUserCollectionFromWebAsync, except that it reads the group node of
            /// the group collection and logs under the group action.
            /// </summary>
            internal async Task GetGroupCollectionFromWebAsync(SPWebCache parentWeb, Func<SPPrincipalCache, Task> traversor)
            {
                using (var service = new UserGroup(parentWeb.Context))
                {
                    try
                    {
                        service.Url = string.Format(Constants.URL_TEMPLATE_LIST_SERVICE, parentWeb.Url);

                        var SoapResult = await SPUserInformationCache.GetGroupCollectionFromSiteAsync(service);

                        foreach (XmlElement group in SoapResult[Constants.NODE_GROUP].ChildNodes)
                        {
                            await traversor(new SPPrincipalCache(_context, group));
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.FEATURE_ID, Constants.ACTION_GET_WEB_GROUPS, ex.Message);
                    }
                }
            }

            /// <summary>
            /// Same event-to-Task bridge as GetGroupCollectionFromSiteAsync, applied to the user
            /// collection call.
            /// </summary>
            internal static Task<XmlNode> GetUserCollectionFromSiteAsync(UserGroup service)
            {
                var tcs = new TaskCompletionSource<XmlNode>();

                service.GetUserCollectionFromSiteCompleted += (object s, Pelvera.DocKIT.Utilities.UserGroupManagement.GetUserCollectionFromSiteCompletedEventArgs e) =>
                {
                    if (e.Error != null)
                    {
                        tcs.TrySetException(e.Error);
                    }
                    else if (e.Cancelled)
                    {
                        tcs.TrySetCanceled();
                    }
                    else
                    {
                        tcs.TrySetResult(e.Result);
                    }
                };

                service.GetUserCollectionFromSiteAsync();

                return tcs.Task;
            }
        } 
        #endregion
    }
}
