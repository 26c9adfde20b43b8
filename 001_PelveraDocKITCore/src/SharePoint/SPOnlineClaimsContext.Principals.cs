/*
 * Builds and queries a cache of SharePoint principals (users and groups) for a claims-based site
 * context. InitializeAsync reads the site id and web URL in parallel, then calls
 * LoadAllPrincipalsAsync, which pages through the user list view and passes each page to
 * LoadPrincipals. LoadPrincipals turns each row into an SPPrincipalCache and stores it by ID in
 * _allPrincipalsCache. EnsureUser resolves one login through CSOM and adds the result to the same
 * cache, and ToUserQueryResult turns a set of matches into a Found, Multiple or NotFound result.
 * The manager methods log their failures and return NotFound, false or a partly filled cache
 * instead of throwing.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using static Pelvera.DocKIT.Utilities.NetworkShare.Network;
using Pelvera.DocKIT.Utilities.SoapServiceHandlers;
using Pelvera.DocKIT.Core.SharePoint;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext : HttpClient, ISoapWebRequestConfigurator
    {
        private sealed partial class SPPrincipalManager
        {
            public SPOnlineClaimsContext Context { get { return this._context; } }
            /// <summary>
            /// Set only by InitializeAsync from the siteuniqueid property, so it keeps its default
            /// until initialization has read that value.
            /// </summary>
            public string Id { get; private set; }
            /// <summary>
            /// Taken from the context web information response, not from _context.Web, and like Id
            /// it is filled in only by InitializeAsync.
            /// </summary>
            public string ServerRelativeUrl { get; private set; }

            /// <summary>
            /// Catches its own exceptions, so a bad page is logged and LoadAllPrincipalsAsync still
            /// goes on to read the next-page link.
            /// </summary>
            private void LoadPrincipals(XPathDocument document)
            {
                try
                {
                    // Only rows whose ServerRef attribute equals the literal are taken, and each
                    // matched row's navigator goes to AddPrincipal.
                    foreach (XPathNavigator navigator in document.CreateNavigator().Select("//v:Row[@ServerRef = '_SharePointEmpty']", DefaultNamespaces))
                    {
                        AddPrincipal(navigator);
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Activity.SPOnlineClaimsContext, Trace.LoadPrincipalsFailure, ex.Message);
                }
            }

            /// <summary>
            /// Catches per row, so one malformed row is logged and skipped without stopping the
            /// rest of the page.
            /// </summary>
            private void AddPrincipal(XPathNavigator navigator)
            {
                try
                {
                    SPPrincipalCache principalCache = new SPPrincipalCache(navigator);

                    // TryAdd keeps the first entry for an ID, so a principal seen again on a later
                    // page is dropped silently.
                    _allPrincipalsCache.TryAdd(principalCache.ID, principalCache);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Activity.SPOnlineClaimsContext, Trace.LoadPrincipalsException, ex.Message);
                }
            }

            /// <summary>
            /// Reduces candidate matches to a single outcome. A null or empty sequence gives
            /// NotFound, one item gives Found with that principal's fields, and two or more give
            /// Multiple. Every result other than Found carries UserId -1 and PrincipalType.None.
            /// </summary>
            private SPUserQueryResult ToUserQueryResult(IEnumerable<SPPrincipalCache> principals)
            {
                try
                {
                    // The sequence is enumerated several times here (Count, FirstOrDefault, Count
                    // again), so a lazy query is run again each time.
                    if (principals != null && principals.Count() > 0)
                    {
                        SPPrincipalCache principal = principals.FirstOrDefault();

                        if (principal == null)
                        {
                            return new SPUserQueryResult
                            {
                                Status = SPUserQueryResultStatus.NotFound,
                                UserId = -1,
                                PrincipalType = SPPrincipalType.None
                            };
                        }

                        // Example: two cached principals matching "smith" skip this branch and
                        // return Multiple, so the caller gets no name or id.
                        if (principals.Count() == 1)
                        {
                            return new SPUserQueryResult
                            {
                                Status = SPUserQueryResultStatus.Found,
                                Name = principal.Name,
                                UserName = principal.LoginName,
                                UserId = principal.ID,
                                Email = principal.Email,
                                PrincipalType = principal.Type
                            };
                        }

                        return new SPUserQueryResult
                        {
                            Status = SPUserQueryResultStatus.Multiple,
                            UserId = -1,
                            PrincipalType = SPPrincipalType.None
                        };
                    }

                    return new SPUserQueryResult
                    {
                        Status = SPUserQueryResultStatus.NotFound,
                        UserId = -1,
                        PrincipalType = SPPrincipalType.None
                    };
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Activity.SPOnlineClaimsContext, Trace.UserLookupSearchException, ex.Message);

                    return new SPUserQueryResult
                    {
                        Status = SPUserQueryResultStatus.NotFound,
                        UserId = -1,
                        PrincipalType = SPPrincipalType.None
                    };
                }
            }

            /// <summary>
            /// TryAdd on _principalIdsByKey lets only the first call for a given login name reach
            /// SharePoint. Any later call with the same name, including one after a failed first
            /// attempt, falls through to NotFound. A null login name makes TryAdd throw, which is
            /// caught, logged and also returns NotFound.
            /// </summary>
            private SPUserQueryResult EnsureUser(string loginName)
            {
                try
                {
                    if (_principalIdsByKey.TryAdd(loginName, 0))
                    {
                        using (ClientContext _ClientContext = _context.CreateClientContext())
                        {
                            // Web.EnsureUser resolves the login on the server, and Load plus
                            // ExecuteQuery make the round trip that fills in the User's
                            // properties.
                            User _User = _ClientContext.Web.EnsureUser(loginName);

                            _ClientContext.Load(_User);
                            _ClientContext.ExecuteQuery();

                            SPPrincipalCache _PrincipalCache = new SPPrincipalCache(_User);

                            // If the ID is already cached, the existing entry stays and only a
                            // warning is written. The Found result is still built from the newly
                            // fetched principal.
                            if (!_allPrincipalsCache.TryAdd(_PrincipalCache.ID, _PrincipalCache))
                            {
                                LogService.ActiveLogWriter.WriteWarning(System.Guid.Empty, Activity.SPOnlineClaimsContext, Trace.EnsureUserException, _PrincipalCache.LoginName, _PrincipalCache.ID.ToString(), Guid.Empty.ToString());
                            }

                            return new SPUserQueryResult
                            {
                                Status = SPUserQueryResultStatus.Found,
                                Name = _PrincipalCache.Name,
                                UserName = _PrincipalCache.LoginName,
                                UserId = _PrincipalCache.ID,
                                Email = _PrincipalCache.Email,
                                PrincipalType = _PrincipalCache.Type
                            };
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Activity.SPOnlineClaimsContext, Trace.EnsureUserException, loginName, ex.Message);
                }

                return new SPUserQueryResult
                {
                    Status = SPUserQueryResultStatus.NotFound,
                    UserId = -1,
                    PrincipalType = SPPrincipalType.None
                };
            }

            /// <summary>
            /// Returns true only when both the site id and the web URL were read and principal
            /// loading was started. LoadAllPrincipalsAsync logs its own errors, so a failure while
            /// loading principals still ends in true.
            /// </summary>
            async Task<bool> InitializeAsync()
            {
                try
                {
                    // Webs using this template are not cached at all, and the method returns false
                    // before any request is made.
                    if (this._context.Web.WebTemplate.Equals("ExcludedWebTemplate", StringComparison.InvariantCultureIgnoreCase))
                    {
                        return false;
                    }

                    // Both requests start before either is awaited, so they run in parallel, and
                    // WhenAll waits for both before the Result reads below.
                    var webInfoTask = this._context.GetDocumentAsync($"{_context.Web.ServerRelativeUrl.TrimEnd('/')}/_api/web/allproperties/siteuniqueid?Select=Value", true);

                    var contextInfoTask = this._context.GetDocumentAsync($"{_context.Web.ServerRelativeUrl.TrimEnd('/')}/_layouts/15/getcontextwebinformation.aspx", true);

                    await Task.WhenAll(webInfoTask, contextInfoTask).ConfigureAwait(false);

                    Id = webInfoTask.Result.CreateNavigator().SelectSingleNode("//entry/content/m:properties/d:Value", DefaultNamespaces).EnsureAvailability("Id").GetNodeValueOrEmpty();
                    ServerRelativeUrl = contextInfoTask.Result.CreateNavigator().SelectSingleNode("//GetContextWebInformation/WebServerRelativeUrl", DefaultNamespaces).EnsureAvailability("ServerRelativeUrl").GetNodeValueOrEmpty();

                    // Runs after Id and ServerRelativeUrl are set, but the first page it requests
                    // is still built from _context.Web.ServerRelativeUrl.
                    await LoadAllPrincipalsAsync().ConfigureAwait(false);

                    return true;
                }
                catch (AggregateException ex)
                {
                    // Each inner exception is logged on its own, and returning true marks it
                    // handled so Handle throws nothing and the method returns false.
                    ex.Handle((exception) =>
                    {
                        LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Activity.SPOnlineClaimsContext, Trace.LoadPrincipalsCacheException, exception.Message);

                        return true;
                    });
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Activity.SPOnlineClaimsContext, Trace.LoadPrincipalsCacheException, ex.Message);
                }

                return false;
            }

            /// <summary>
            /// Follows the list view's paging: fetch a page, load its rows, then read the next page
            /// URL from the MoreLinks attribute. The loop stops when that attribute is blank. If
            /// the table is missing, the null navigator throws, which is logged and ends loading
            /// while keeping the rows already cached.
            /// </summary>
            async Task LoadAllPrincipalsAsync()
            {
                try
                {
                    var relativeWebSourceViewName = _context.Web.ServerRelativeUrl.TrimEnd('/') + "/_catalogs/users/simple.aspx";

                    do
                    {
                        var xpath = await this._context.GetDocumentAsync(relativeWebSourceViewName, true);

                        var navigator = xpath.CreateNavigator();

                        this.LoadPrincipals(xpath);

                        // XPathNavigator.GetAttribute returns an empty string for a missing
                        // attribute, so the last page, which has no MoreLinks, ends the loop.
                        relativeWebSourceViewName = navigator.SelectSingleNode("//table[@class='ms-listviewtable']", DefaultNamespaces).GetAttribute("MoreLinks", DefaultNamespaces.DefaultNamespace);

                    } while (!string.IsNullOrWhiteSpace(relativeWebSourceViewName));
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Activity.SPOnlineClaimsContext, Trace.LoadPrincipalsCacheException, ex.Message);
                }
            }
        }

        public sealed partial class SPPrincipalCache
        {
            public int ID { get; private set; }

            public string Name { get; private set; }

            public string Title { get; private set; }

            public string LoginName { get; private set; }

            public string Email { get; set; }

            /// <summary>
            /// Computed by GetTrimmedLoginName when a login is present, otherwise empty. The User
            /// constructor may replace it with the e-mail-based LoginName.
            /// </summary>
            public string TrimmedLoginName { get; private set; }

            public SPPrincipalType Type { get; private set; }

            /// <summary>
            /// Builds an entry from one list row's attributes. The ID attribute must be present and
            /// numeric, because ValueAsInt on a missing node throws out to AddPrincipal's catch.
            /// </summary>
            public SPPrincipalCache(XPathNavigator navigator)
            {
                ID = navigator.SelectSingleNode("//z:row/@ows_ID", DefaultNamespaces).ValueAsInt;
                Name = navigator.SelectSingleNode("//z:row/@ows_Member_x0020_Name", DefaultNamespaces).GetNodeValueOrEmpty();
                Title = navigator.SelectSingleNode("//z:row/@ows_ImnName", DefaultNamespaces).GetNodeValueOrEmpty();
                LoginName = navigator.SelectSingleNode("//z:row/@ows_Login_x0020_Name", DefaultNamespaces).GetNodeValueOrEmpty();
                Email = navigator.SelectSingleNode("//z:row/@ows_EMail", DefaultNamespaces).GetNodeValueOrEmpty();
                // Here the principal type comes from the content type id prefix, unlike the
                // iterator constructor, which casts a numeric value.
                Type = GetPrincipalType(navigator.SelectSingleNode("//z:row/@ows_ContentType", DefaultNamespaces).GetNodeValueOrEmpty());

                if (!string.IsNullOrEmpty(LoginName))
                {
                    TrimmedLoginName = GetTrimmedLoginName(LoginName);
                }
                else
                {
                    TrimmedLoginName = string.Empty;
                }
            }

            /// <summary>
            /// Assigns the fields on every pass, so after the loop they hold the last node's
            /// values. An empty iterator leaves every property at its default.
            /// </summary>
            public SPPrincipalCache(XPathNodeIterator iterator)
            {
                while (iterator.MoveNext())
                {
                    ID = iterator.Current.SelectSingleNode("//z:row/@ows_ID", DefaultNamespaces).ValueAsInt;
                    Title = iterator.Current.SelectSingleNode("//z:row/@ows_ImnName", DefaultNamespaces).GetNodeValueOrEmpty();
                    LoginName = iterator.Current.SelectSingleNode("z:row/@ows_Name", DefaultNamespaces).GetNodeValueOrEmpty();
                    Name = LoginName;
                    Email = iterator.Current.SelectSingleNode("z:row/@ows_EMail", DefaultNamespaces).GetNodeValueOrEmpty();
                    Type = (SPPrincipalType)iterator.Current.SelectSingleNode("z:row/@ows_ContentType", DefaultNamespaces).ValueAsInt;

                    if (!string.IsNullOrEmpty(LoginName))
                    {
                        TrimmedLoginName = GetTrimmedLoginName(LoginName);
                    }
                    else
                    {
                        TrimmedLoginName = string.Empty;
                    }
                }
            }

            /// <summary>
            /// Maps a CSOM User, with the claims login going to Name and the e-mail going to
            /// LoginName. This is the reverse of how the XML constructors fill those two fields.
            /// </summary>
            public SPPrincipalCache(User user)
            {
                ID = user.Id;
                Name = user.LoginName;
                Title = user.Title;
                LoginName = user.Email;
                Email = user.Email;
                Type = (SPPrincipalType)user.PrincipalType;

                if (!string.IsNullOrEmpty(Name))
                {
                    TrimmedLoginName = GetTrimmedLoginName(Name);

                    // When trimming leaves the name unchanged, the e-mail-based LoginName is used
                    // as the trimmed form instead.
                    if (TrimmedLoginName.Equals(Name, StringComparison.InvariantCultureIgnoreCase))
                    {
                        TrimmedLoginName = LoginName;
                    }
                }
                else
                {
                    TrimmedLoginName = string.Empty;
                }
            }

            /// <summary>
            /// Case-insensitive prefix match on the content type id. For example, "0x010D01" gives
            /// SharePointGroup, and an unknown prefix or a blank value gives None.
            /// </summary>
            public static SPPrincipalType GetPrincipalType(string contentTypeId)
            {
                if (string.IsNullOrWhiteSpace(contentTypeId))
                {
                    return SPPrincipalType.None;
                }

                if (contentTypeId.StartsWith("0x010b", StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPPrincipalType.User;
                }

                if (contentTypeId.StartsWith("0x010d", StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPPrincipalType.SharePointGroup;
                }

                if (contentTypeId.StartsWith("0x010e", StringComparison.InvariantCultureIgnoreCase))
                {
                    return SPPrincipalType.SecurityGroup;
                }

                return SPPrincipalType.None;
            }

            /// <summary>
            /// The source login name is checked against LoginName, Name and Title, then e-mail,
            /// then title. The last two checks are skipped when the source value is empty, so two
            /// blank e-mails never count as a match.
            /// </summary>
            public bool Compare(ADUserInfo sourceInformation)
            {
                if (LoginName.Equals(sourceInformation.LoginName, StringComparison.InvariantCultureIgnoreCase) || Name.Equals(sourceInformation.LoginName, StringComparison.InvariantCultureIgnoreCase) || Title.Equals(sourceInformation.LoginName, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                if (!string.IsNullOrEmpty(sourceInformation.Email) && Email.Equals(sourceInformation.Email, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                if (!string.IsNullOrEmpty(sourceInformation.Title) && Title.Equals(sourceInformation.Title, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                return false;
            }

            /// <summary>
            /// Tests the single string against all four identity fields. The first equal field,
            /// ignoring case, returns true.
            /// </summary>
            public bool Compare(string targetUser)
            {
                if (LoginName.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase) || Name.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                if (Email.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                if (Title.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                return false;
            }

            /// <summary>
            /// The member's LoginName and Title must already be loaded by the caller's
            /// ClientContext, because CSOM throws when an unloaded property is read. An empty
            /// member title is never treated as a match.
            /// </summary>
            public bool Compare(RoleAssignment roleAssignment)
            {
                if (LoginName.Equals(roleAssignment.Member.LoginName, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                if (!string.IsNullOrEmpty(roleAssignment.Member.Title) && Title.Equals(roleAssignment.Member.Title, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                return false;
            }
        }
    }
}
