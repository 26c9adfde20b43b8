/*
 * Checks, before migration, whether each principal in a source SharePoint web's principal cache
 * can be matched to a principal in the target web. Results go to the shared statistics report and
 * validation audit of a SharePointSourceHandler. The two public validators act only when the list
 * or web has unique permissions, and call MappedPrincipal for each cached source principal.
 * MappedPrincipal tries, in order, the job's user/group mapping, domain rewriting via
 * GetMappedDomain, a REST lookup in the target through EnsureMappedCacheContentAvailable, and an
 * "unresolved" fallback mapping. A failed match raises the report's failure flag and counter, adds
 * a ValidationReport, pushes results to the status callback and registers an audit entry.
 */
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using Core.SharePoint;
using Newtonsoft.Json;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.Settings;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;
using SPPrincipalType = Pelvera.DocKIT.Core.SharePoint.SPPrincipalType;
using MappingScope = Pelvera.DocKIT.Core.Azure.MappingScope;
using MappedPrincipalCacheState = Pelvera.DocKIT.Core.Azure.MappedPrincipalCacheState;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Holds one SharePointSourceHandler and one cached fallback principal, so every lookup made
    /// through the same instance shares that fallback.
    /// </summary>
    public class SharePointPermissionValidation
    {
        #region Class Fields

        private string _status = string.Empty;
        private string _targetListServerRelativeUrl = string.Empty;
        private string _targetListTitle = string.Empty;

        /// <summary>
        /// Shared handler that supplies the audit, statistics report, localized texts, cancellation
        /// token and job settings; the validators write into its report, so results from several
        /// calls accumulate there.
        /// </summary>
        private readonly SharePointSourceHandler _sourceHandler;
        /// <summary>
        /// Target of the "unresolved" mapping, resolved on first need in MappedPrincipal and then
        /// reused for every later unmatched principal; while it stays null, each call tries to
        /// resolve it again.
        /// </summary>
        internal Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache _unresolvedPrincipalItem = null;

        #endregion

        #region Constructor

        /// <summary>
        /// Keeps the handler reference; every method reads its settings and state through it.
        /// </summary>
        public SharePointPermissionValidation(SharePointSourceHandler sourceHandler)
        {
            _sourceHandler = sourceHandler;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Validates principals for one list: with unique permissions, each principal in the source
        /// web's context cache is mapped to the target and only NotFound results are recorded as
        /// failures; with inherited permissions, one passed audit entry is written for the list.
        /// </summary>
        public async Task ValidateListUserPermissionAsync(SPListCache list, SPWebCache sourceWeb, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            // The audit is mounted before any RegisterAsync call, and again after the work so the
            // registered entries are handled.
            await _sourceHandler._validatorAudit.MountAsync();
            try
            {
                // HasUniquePermission is an awaitable property; inherited permissions need no
                // per-principal check.
                bool hasUniquePermission = await list.HasUniquePermission;
                if (hasUniquePermission)
                {
                    // The loop reads the source web context's whole principal cache, not
                    // principals taken from the list itself; the target cache is what
                    // MappedPrincipal searches.
                    ConcurrentDictionary<int, Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache> _allPrincipalsCache = sourceWeb.Context._allPrincipalsCache;
                    ConcurrentDictionary<int, Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache> targetUsercache = targetWeb.Context._allPrincipalsCache;
                    foreach (var user in _allPrincipalsCache)
                    {
                        var scope = MappingScope.EnableUserMapping;
                        // Cancellation returns at once, skipping the closing MountAsync; failures
                        // recorded so far stay in the report.
                        if (_sourceHandler._token.IsCancellationRequested) return;
                        // Type is passed as its string form because MappedPrincipal compares it
                        // with the resource principal-type names.
                        var mappedUser = await MappedPrincipal(user.Value.ID.ToString(), user.Value.LoginName, user.Value.Name, user.Value.Type.ToString(), sourceWeb, targetWeb, scope, targetUsercache);
                        // Only NotFound counts as a failure here; NotMapped and Found principals
                        // leave no entry for the list.
                        if (mappedUser.State == MappedPrincipalCacheState.NotFound)
                        {
                            _sourceHandler._statisticsReport._isUserValidationHasFaileditems = true;
                            // Interlocked keeps the failure count correct when several validations
                            // update the same report at once.
                            Interlocked.Increment(ref _sourceHandler._statisticsReport._userValidationFaileditems);
                            ValidationReport statusReport = new ValidationReport()
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = list.Title,
                                SourceUrl = sourceWeb.Url,
                                targetUrl = targetWeb.Url,
                                Action = _sourceHandler._sharePointLocalization.DataValidationHeadingAction,
                                Object = user.Value.Name,
                                Status = _sourceHandler._sharePointLocalization.DataValidationStatusFailed,
                                Remarks = string.Format(_sourceHandler._sharePointLocalization.DataValidationUserRemarks, user.Value.Type, user.Value.Name),
                                Category = _sourceHandler._sharePointLocalization.DataValidationCategoryContent
                            };
                            // The same fields go into both the report entry and the audit entry,
                            // so the two records describe the failure identically.
                            _sourceHandler._statisticsReport.PreValidationResults.Add(statusReport);
                            // The whole accumulated result list is handed on each time, not just
                            // the new entry.
                            SendValidationStatus.SendValidationAsync(_sourceHandler, _sourceHandler._statisticsReport.PreValidationResults, status);
                            await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation()
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = list.Title,
                                SourceUrl = sourceWeb.Url,
                                TargetUrl = targetWeb.Url,
                                Action = _sourceHandler._sharePointLocalization.DataValidationHeadingAction,
                                Object = user.Value.Name,
                                Status = _sourceHandler._sharePointLocalization.DataValidationStatusFailed,
                                Remarks = string.Format(_sourceHandler._sharePointLocalization.DataValidationUserRemarks, user.Value.Type, user.Value.Name),
                                Category = _sourceHandler._sharePointLocalization.DataValidationCategoryContent
                            });

                        }
                    }
                }
                else
                {
                    // Inherited permissions are logged as one passed entry whose object is the
                    // list title.
                    await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation()
                    {
                        WebTitle = sourceWeb.Title,
                        ListTitle = list.Title,
                        SourceUrl = sourceWeb.Url,
                        TargetUrl = targetWeb.Url,
                        Action = _sourceHandler._sharePointLocalization.DataValidationHeadingListRolesHasNoUniquePermissions,
                        Object = list.Title,
                        Status = _sourceHandler._sharePointLocalization.DataValidationStatusPassed,
                        Remarks = _sourceHandler._sharePointLocalization.DataValidationUserRemarksInheritsRole,
                        Category = _sourceHandler._sharePointLocalization.DataValidationCategoryContent
                    });
                }
                // Reached after either branch but not after a cancellation return.
                await _sourceHandler._validatorAudit.MountAsync();
            }
            catch (Exception ex)
            {
                // Any error in the list pass is logged and swallowed, so the caller sees a normal
                // completion.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogCategory.General, SPResources.LogEventID_PermissionCollectionError, ex.Message);
            }
        }
        /// <summary>
        /// Validates principals of a web: with unique permissions every cached source principal is
        /// either found directly in the target cache, mapped, or reported as failed; with inherited
        /// permissions a single passed entry is written for the web.
        /// </summary>
        public async Task ValidateSiteUserPermissionAsync(SPWebCache sourceWeb, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            await _sourceHandler._validatorAudit.MountAsync();
            try
            {
                // As for lists, inherited permissions skip the per-principal work.
                bool hasUniquePermission = await sourceWeb.HasUniquePermission;
                if (hasUniquePermission)
                {
                    // Both caches come from the web contexts; the target cache is searched both
                    // directly and by MappedPrincipal.
                    ConcurrentDictionary<int, Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache> _allPrincipalsCache = sourceWeb.Context._allPrincipalsCache;
                    ConcurrentDictionary<int, Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache> targetUserInfoCache = targetWeb.Context._allPrincipalsCache;
                    foreach (var user in _allPrincipalsCache)
                    {
                        // Cancellation returns from inside the loop, so the MountAsync after the
                        // loop is not reached.
                        if (_sourceHandler._token.IsCancellationRequested) return;
                        // LINQ Contains compares the whole key/value pair with default equality,
                        // so a principal passes without mapping only when that same pair is in the
                        // target cache.
                        if (targetUserInfoCache.Contains(user))
                        {
                            await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation()
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = "",
                                SourceUrl = sourceWeb.Url,
                                TargetUrl = targetWeb.Url,
                                Action = _sourceHandler._sharePointLocalization.DataValidationHeadingAction,
                                Object = user.Value.Name,
                                Status = _sourceHandler._sharePointLocalization.DataValidationStatusPassed,
                                Remarks = user.Value.Type + _sourceHandler._sharePointLocalization.DataValidationUserRemarks1,
                                Category = _sourceHandler._sharePointLocalization.DataValidationCategoryContent
                            });
                        }
                        else
                        {
                            // Errors for one principal are caught here so the loop goes on with
                            // the next one.
                            try
                            {
                                var scope = MappingScope.EnableUserMapping;
                                // Uses the same user-mapping scope as the list validator.
                                var mappedUser = await MappedPrincipal(user.Value.ID.ToString(), user.Value.LoginName, user.Value.Name, user.Value.Type.ToString(), sourceWeb, targetWeb, scope, targetUserInfoCache);
                                // As in the list validator, only NotFound fails; NotMapped falls
                                // into the passed branch below.
                                if (mappedUser.State == MappedPrincipalCacheState.NotFound)
                                {
                                    _sourceHandler._statisticsReport._isUserValidationHasFaileditems = true;
                                    Interlocked.Increment(ref _sourceHandler._statisticsReport._userValidationFaileditems);
                                    ValidationReport statusReport = new ValidationReport()
                                    {
                                        WebTitle = sourceWeb.Title,
                                        ListTitle = "",
                                        SourceUrl = sourceWeb.Url,
                                        targetUrl = targetWeb.Url,
                                        Action = _sourceHandler._sharePointLocalization.DataValidationHeadingAction,
                                        Object = user.Value.Name,
                                        Status = _sourceHandler._sharePointLocalization.DataValidationStatusFailed,
                                        Remarks = string.Format(_sourceHandler._sharePointLocalization.DataValidationUserRemarks, user.Value.Type, user.Value.Name),
                                        Category = _sourceHandler._sharePointLocalization.DataValidationCategoryContent
                                    };
                                    _sourceHandler._statisticsReport.PreValidationResults.Add(statusReport);
                                    SendValidationStatus.SendValidationAsync(_sourceHandler, _sourceHandler._statisticsReport.PreValidationResults, status);
                                    await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation()
                                    {
                                        WebTitle = sourceWeb.Title,
                                        ListTitle = "",
                                        SourceUrl = sourceWeb.Url,
                                        TargetUrl = targetWeb.Url,
                                        Action = _sourceHandler._sharePointLocalization.DataValidationHeadingAction,
                                        Object = user.Value.Name,
                                        Status = _sourceHandler._sharePointLocalization.DataValidationStatusFailed,
                                        Remarks = string.Format(_sourceHandler._sharePointLocalization.DataValidationUserRemarks,
                                        user.Value.Type, user.Value.Name),
                                        Category = _sourceHandler._sharePointLocalization.DataValidationCategoryContent
                                    });
                                }
                                else
                                {
                                    // Principals resolved through mapping are passed under the
                                    // mapping category, unlike direct cache hits, which use the
                                    // content category.
                                    await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation()
                                    {
                                        WebTitle = sourceWeb.Title,
                                        ListTitle = "",
                                        SourceUrl = sourceWeb.Url,
                                        TargetUrl = targetWeb.Url,
                                        Action = _sourceHandler._sharePointLocalization.DataValidationHeadingAction,
                                        Object = user.Value.Name,
                                        Status = _sourceHandler._sharePointLocalization.DataValidationStatusPassed,
                                        Remarks = user.Value.Type + _sourceHandler._sharePointLocalization.DataValidationUserRemarks1,
                                        Category = _sourceHandler._sharePointLocalization.DataValidationCategoryMapping
                                    });
                                }
                            }
                            catch (Exception ex)
                            {
                                // Logged under the authentication category with the principal's
                                // Title.
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogCategory.Authentication, "SUS1", " :: Permission validation failed for user : " + user.Value.Title, ex.Message);
                            }
                        }
                    }
                    // Only the unique-permission branch mounts the audit a second time.
                    await _sourceHandler._validatorAudit.MountAsync();
                }
                else
                {
                    // Inherited web permissions give one passed entry whose object is the web
                    // title.
                    await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation()
                    {
                        WebTitle = sourceWeb.Title,
                        ListTitle = "",
                        SourceUrl = sourceWeb.Url,
                        TargetUrl = targetWeb.Url,
                        Action = _sourceHandler._sharePointLocalization.DataValidationHeadingSubSiteHasNoUniquePermissions,
                        Object = sourceWeb.Title,
                        Status = _sourceHandler._sharePointLocalization.DataValidationStatusPassed,
                        Remarks = _sourceHandler._sharePointLocalization.DataValidationUserRemarksInheritsPermissionFromLevel,
                        Category = _sourceHandler._sharePointLocalization.DataValidationCategoryMapping
                    });
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogCategory.General, SPResources.LogEventID_PermissionCollectionError, ex.Message);
            }
        }
        /// <summary>
        /// Resolves one source principal to a target principal and returns a MappedPrincipalCache
        /// with a State and the name used for lookup. Steps run in order, and each later one runs
        /// only while the state is still NotFound or NotMapped: explicit mapping, REST lookup in
        /// the target, "unresolved" fallback. Errors are logged, and the partly filled result is
        /// returned rather than thrown.
        /// </summary>
        internal async Task<MappedPrincipalCache> MappedPrincipal(string id, string principalLoginName, string principalName, string principalType, SPWebCache sourceWeb, SPWebCache targetWeb, MappingScope scope, ConcurrentDictionary<int, Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache> targetPrincipalCache)
        {
            MappedPrincipalCache principalCache = new MappedPrincipalCache();
            try
            {
                // Group path: taken for SharePoint groups and for any principal without a login
                // name, since these can only be matched by display name.
                if (string.IsNullOrWhiteSpace(principalLoginName) || (principalType.Equals(SPResources.PrincipalType_SharePointGroup, StringComparison.InvariantCultureIgnoreCase)))
                {
                    LogService.Trace(() =>
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, LogCategory.General, SPResources.LogEvent_LDPGroup, new string[]
                        {
                principalName,
                principalType
                        });
                    });
                    // First mapping whose Source equals the display name, ignoring case; no
                    // mapping leaves the state NotMapped with the source name as the lookup name.
                    var spGroup = _sourceHandler._jobSettings._userGroupMapping.Where(t => string.Equals(principalName, t.Source, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                    principalCache.MappedUserTitleOrName = principalName;
                    if (spGroup == null)
                    {
                        principalCache.State = MappedPrincipalCacheState.NotMapped;
                    }
                    else
                    {
                        // Compare is applied to each target cache entry with the mapping's Target;
                        // several target entries can match the same name.
                        var principals = targetPrincipalCache.Values.Where(m => m.Compare(spGroup.Target));
                        // With several matches, the entry whose type agrees with the declared
                        // principal type is preferred, then the first match. For example, a
                        // declared "SharePointGroup" with a user and a group both named "Editors"
                        // picks the group.
                        if (principals != null && principals.Count() > 0 && principals.Count() > 1)
                        {
                            if (string.Equals(principalType, SPResources.PrincipalType_SecurityGroup, StringComparison.InvariantCultureIgnoreCase))
                                principalCache.PrincipalCache = principals.Where(i => i.Type == SPPrincipalType.SecurityGroup).FirstOrDefault();
                            if (principalCache.PrincipalCache == null && string.Equals(principalType, SPResources.PrincipalType_SharePointGroup, StringComparison.InvariantCultureIgnoreCase))
                                principalCache.PrincipalCache = principals.Where(i => i.Type == SPPrincipalType.SharePointGroup).FirstOrDefault();
                            if (principalCache.PrincipalCache == null && string.Equals(principalType, SPResources.PrincipalType_User, StringComparison.InvariantCultureIgnoreCase))
                                principalCache.PrincipalCache = principals.Where(i => i.Type == SPPrincipalType.User).FirstOrDefault();
                            if (principalCache.PrincipalCache == null)
                                principalCache.PrincipalCache = principals.FirstOrDefault();
                        }
                        else if (principals.Count() == 1)
                            principalCache.PrincipalCache = principals.FirstOrDefault();
                        // A mapping that matches nothing in the target cache is NotFound, which
                        // lets the REST lookup below try again.
                        if (principalCache.PrincipalCache == null)
                            principalCache.State = MappedPrincipalCacheState.NotFound;
                        else
                            principalCache.State = MappedPrincipalCacheState.Found;
                        // Set after the checks, so the later lookups search the target name rather
                        // than the source name.
                        principalCache.MappedUserTitleOrName = spGroup.Target;
                    }
                }
                else
                {
                    // Security groups are matched by display name: a warning is logged and the
                    // login name is replaced before any mapping lookup.
                    if (principalType.Equals(SPResources.PrincipalType_SecurityGroup, StringComparison.InvariantCultureIgnoreCase))
                    {
                        LogService.ActiveLogWriter.WriteWarning(Guid.Empty, LogCategory.General, SPResources.LogEvent_LDPGroup, new string[]
                        {
                        principalName,
                        principalLoginName,
                        principalType,
                        SPResources.LogEvent_LDPGroupFixed
                        });
                        principalLoginName = principalName;
                    }

                    // Starts as the login name and changes only if GetMappedDomain rewrites it.
                    var spo_loginName = principalLoginName;

                    // A third candidate key, besides the login name and display name, for matching
                    // mapping Source values.
                    var trimmedLoginName = SPClaimsContext.GetTrimmedLoginName(principalLoginName);
                    // First mapping whose Source equals the login name, the display name or the
                    // trimmed login name, all compared ignoring case.
                    var mappedUser = _sourceHandler._jobSettings._userGroupMapping.Where(i => string.Equals(principalLoginName, i.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(principalName, i.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(trimmedLoginName, i.Source, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                    if (mappedUser == null)
                    {
                        // Without an explicit mapping the domain mapping is tried. If it changes
                        // the login, the rewritten login becomes the lookup name; otherwise the
                        // display name is used.
                        spo_loginName = GetMappedDomain(principalLoginName);
                        if (!string.Equals(spo_loginName, principalLoginName, StringComparison.InvariantCultureIgnoreCase))
                            principalCache.MappedUserTitleOrName = spo_loginName;
                        else
                            principalCache.MappedUserTitleOrName = principalName;
                        principalCache.PrincipalCache = null;
                        // NotMapped is not final: the REST lookup and fallback below can still
                        // turn it into Found.
                        principalCache.State = MappedPrincipalCacheState.NotMapped;
                    }
                    else
                    {
                        // First target cache entry that Compare matches with the mapped Target;
                        // none found gives NotFound.
                        principalCache.PrincipalCache = targetPrincipalCache.Values.Where(m => m.Compare(mappedUser.Target)).FirstOrDefault();
                        if (principalCache.PrincipalCache == null)
                            principalCache.State = MappedPrincipalCacheState.NotFound;
                        else
                            principalCache.State = MappedPrincipalCacheState.Found;
                        principalCache.MappedUserTitleOrName = mappedUser.Target;
                    }
                }
                XPathDocument document = null;
                // Remote lookup in the target for anything still unresolved, using
                // MappedUserTitleOrName as the member name.
                if (principalCache.State == MappedPrincipalCacheState.NotFound || principalCache.State == MappedPrincipalCacheState.NotMapped)
                {
                    document = await EnsureMappedCacheContentAvailable(principalCache.MappedUserTitleOrName, targetWeb, principalType, targetWeb.Url);
                    // A missing document turns NotMapped into NotFound as well, so the fallback
                    // sees one failed state.
                    if (document == null)
                        principalCache.State = MappedPrincipalCacheState.NotFound;
                }
                if (principalCache.State == MappedPrincipalCacheState.NotFound || principalCache.State == MappedPrincipalCacheState.NotMapped)
                {
                    if (document != null)
                    {
                        var navigator = document.CreateNavigator();

                        // Builds a principal from the user-property nodes selected by the resource
                        // XPath with the claims context's default namespaces, then marks it Found.
                        principalCache.PrincipalCache = new Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache(navigator.Select(SPResources.XPath_UserProperties, SPClaimsContext.DefaultNamespaces));
                        if (principalCache.PrincipalCache != null)
                            principalCache.State = MappedPrincipalCacheState.Found;
                        document = null;
                    }
                }
                if (principalCache.State == MappedPrincipalCacheState.NotFound || principalCache.State == MappedPrincipalCacheState.NotMapped)
                {
                    // The fallback applies only when some user/group mapping exists and the
                    // principal is not a SharePoint group.
                    if (_sourceHandler._jobSettings._userGroupMapping.Count > 0 && !principalType.Equals(SPResources.PrincipalType_SharePointGroup, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Resolved once per instance; after that the cached principal is reused
                        // directly.
                        if (_unresolvedPrincipalItem == null)
                        {
                            // A mapping whose Source equals the resource's unresolved login name,
                            // ignoring case, names the fallback account.
                            var unresolvedUser = _sourceHandler._jobSettings._userGroupMapping.Where(t => string.Equals(t.Source, SPResources.Login_Unresolved, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                            if (unresolvedUser != null)
                            {
                                // EnsureUserAsync runs against the source web; if it returns
                                // nothing, the source web's principal cache is searched instead.
                                Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache sPPrincipal = await RestApiHelper.EnsureUserAsync(unresolvedUser.Target, sourceWeb);
                                if (sPPrincipal != null)
                                {
                                    _unresolvedPrincipalItem = sPPrincipal;
                                }
                                else
                                {
                                    var _sPPrincipal = sourceWeb.Context._allPrincipalsCache.Values.Where(m => m.Compare(unresolvedUser.Target)).FirstOrDefault();
                                    if (_sPPrincipal != null)
                                    {
                                        _unresolvedPrincipalItem = _sPPrincipal;
                                    }

                                }
                                // If neither way resolves the fallback, the field stays null and
                                // the principal stays unresolved; the next call tries again.
                                if (_unresolvedPrincipalItem != null)
                                    principalCache.PrincipalCache = _unresolvedPrincipalItem;
                            }
                        }
                        else
                            principalCache.PrincipalCache = _unresolvedPrincipalItem;
                    }
                }
                // Any principal assigned on the way, including the fallback, makes the result
                // Found.
                if (principalCache.PrincipalCache != null)
                    principalCache.State = MappedPrincipalCacheState.Found;
            }
            catch (Exception e)
            {
                // On an exception the result holds whatever state had been set before it.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogCategory.General, SPResources.LogEvent_LDPGroup, e.Message);
            }
            return principalCache;
        }
        /// <summary>
        /// Asks the target web for a user or group by name and returns its XML as an XPathDocument,
        /// or null when nothing is found, the type is not handled or a request throws. targetPath
        /// is not read.
        /// </summary>
        internal async Task<XPathDocument> EnsureMappedCacheContentAvailable(string memberName, SPWebCache targetWeb, string principalType, string targetPath)
        {
            XPathDocument document = null;
            try
            {
                // Users and security groups go first to the user endpoint; SharePoint and AAD
                // groups go straight to the group endpoint; any other type returns null.
                if (string.Equals(principalType, SPResources.PrincipalType_User, StringComparison.InvariantCultureIgnoreCase) ||
                    string.Equals(principalType, SPResources.PrincipalType_SecurityGroup, StringComparison.InvariantCultureIgnoreCase))
                {
                    // The member name is sent as JSON, e.g. memberName "user1" gives
                    // {"loginName":"user1"}, to the user endpoint formatted with the target web
                    // URL.
                    using (var response = await RestApiHelper.CreateContentRequestAsync(JsonConvert.SerializeObject(new
                    {
                        loginName = memberName
                    }
                    ), string.Format(SPResources.Rest_SPUser, targetWeb.Url)))
                    {

                        // A failed status yields no document for users; only security groups get a
                        // second try.
                        if (response.IsSuccessStatusCode)
                        {
                            var contentStream = await response.Content.ReadAsStreamAsync();
                            // XPathDocument reads the whole stream in its constructor, so
                            // disposing the response afterwards does not affect the document.
                            document = new XPathDocument(contentStream);
                        }
                        else
                        {
                            // A security group not found as a user is retried as a group by name
                            // under the web's server-relative URL, with the trailing slash
                            // removed.
                            if (string.Equals(principalType, SPResources.PrincipalType_SecurityGroup, StringComparison.InvariantCultureIgnoreCase))
                            {
                                try
                                {
                                    document = await targetWeb.Context.GetDocumentAsync(string.Format(SPResources.Rest_SPGroup, targetWeb.ServerRelativeUrl.TrimEnd('/'), memberName), false);
                                }
                                catch (Exception e)
                                {
                                    // Inner failures are logged with the member name and give
                                    // null, without reaching the outer handler.
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, LogCategory.General, "Login Member Mapping Error", "User or group does not exist in target. username:", string.Format("'{0}'", memberName), e.Message);
                                }
                            }
                        }
                    }
                }
                else if (string.Equals(principalType, SPResources.PrincipalType_SharePointGroup, StringComparison.InvariantCultureIgnoreCase) ||
                        string.Equals(principalType, SPResources.PrincipalType_AADGroup, StringComparison.InvariantCultureIgnoreCase))
                {
                    // Group lookups build the same group URL as the security-group retry.
                    document = await targetWeb.Context.GetDocumentAsync(string.Format(SPResources.Rest_SPGroup, targetWeb.ServerRelativeUrl.TrimEnd('/'), memberName), false);
                }

            }
            catch (Exception e)
            {
                // Any other failure is logged and gives null, which MappedPrincipal treats as
                // NotFound.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogCategory.General, SPResources.API_Request_Error, e.Message);
            }

            return document;
        }
        /// <summary>
        /// Rewrites a login's domain part using the job's domain mappings and returns the input
        /// unchanged when no mapping applies. A null input makes the Contains call throw; the error
        /// is logged and null is returned.
        /// </summary>
        internal string GetMappedDomain(string value)
        {
            string mappedValue = value;
            try
            {
                // With no domain mappings configured, the value is returned as given.
                if (_sourceHandler._jobSettings._doaminMappingList != null && _sourceHandler._jobSettings._doaminMappingList.Count > 0)
                {
                    ProjectSettings.DomainMapping domainMapping = null;
                    // Backslash form: split on '\', the first part is the domain and the second,
                    // if present, the user name.
                    if (value.Contains(SPResources.UserName_Domain_andName_Seperator))
                    {
                        string sourceValue = string.Empty;
                        string Username = string.Empty;
                        var values = value.Split(new[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);
                        sourceValue = values.FirstOrDefault();
                        if (values.Length > 1)
                            Username = values[1];
                        domainMapping = _sourceHandler._jobSettings._doaminMappingList.Where(i => i.Source.Contains(sourceValue)).FirstOrDefault();
                        // A blank domain part or blank Target leaves the value unchanged.
                        if (domainMapping != null && domainMapping.Source != null && !string.IsNullOrWhiteSpace(sourceValue) && !string.IsNullOrWhiteSpace(domainMapping.Target))
                        {
                            // The output format depends on the target: when Target contains the
                            // domain separator, the user name comes first (user, target);
                            // otherwise the target comes first (target, user).
                            var _result = domainMapping.Target.Contains(SPResources.UserName_Domain_Seperator) ?
                                String.Format(SPResources.UserName_Domain_Target_Format, Username, domainMapping.Target) :
                                String.Format(SPResources.UserName_Domain_Reverse_Target_Format, domainMapping.Target, Username);
                            mappedValue = _result;
                            return _result;
                        }

                    }
                    else if (value.Contains(SPResources.UserName_Domain_Seperator))
                    {
                        string sourceValue = string.Empty;
                        string Username = string.Empty;
                        // "@" form: the part before the first "@" is the user name and the part
                        // after the last "@" is the domain.
                        var values = value.Split(new[] { '@' }, StringSplitOptions.RemoveEmptyEntries);
                        Username = values.FirstOrDefault();
                        sourceValue = values.LastOrDefault();
                        // Same substring rule and output formats as the backslash form.
                        domainMapping = _sourceHandler._jobSettings._doaminMappingList.Where(i => i.Source.Contains(sourceValue)).FirstOrDefault();
                        if (domainMapping != null && domainMapping.Source != null && !string.IsNullOrWhiteSpace(sourceValue) && !string.IsNullOrWhiteSpace(domainMapping.Target))
                        {
                            var _result = domainMapping.Target.Contains(SPResources.UserName_Domain_Seperator) ?
                                String.Format(SPResources.UserName_Domain_Target_Format, Username, domainMapping.Target) :
                                String.Format(SPResources.UserName_Domain_Reverse_Target_Format, domainMapping.Target, Username);
                            mappedValue = _result;
                            return _result;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogCategory.General, SPResources.Mapping_Error, ex.Message);
            }
            // Reached when no mapping applied or an error was logged, and returns the value
            // unchanged.
            return mappedValue;
        }
        #endregion
    }
}
