/*
 * Replicates one source permission principal onto a target SharePoint Online web through REST
 * calls, and binds role definitions to a principal on that web. SetPermissionsByPrincipalRESTAsync
 * either creates a new site group on the target, when the principal cache holds no mapped
 * principal, or reuses a mapped SharePoint group's id. It then passes that id to
 * AssignRoleDefinitionsAsync and adds each source member to the group.
 * AssignMemberSecurityGroupsAsync resolves each source role binding through the project's
 * permission mapping to a cached target role, then posts a role assignment for the given principal
 * id. Results go to the log writer and, on many paths, to the replicator audit under the web id
 * parsed from _newWebEntityValue.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Net.Http;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WebParts;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Core;
using System.Xml.Xsl;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Utilities;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Azure;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>
        /// Returns true once a target group id is known, whether newly created or mapped, even if
        /// later member additions fail. Returns false when group creation is rejected or when the
        /// principal maps to something other than a SharePoint group. An exception after the id is
        /// known still returns true, because the outer catch does not reset status.
        /// </summary>
        private async Task<bool> SetPermissionsByPrincipalRESTAsync(RoleAssignmentInfo roleAssignment, MappedPrincipalCache mappedPrincipalCache
            , string targetPath, SPWebInfo sourceWeb, SPWebCache targetWeb)
        {
            var status = false;
            try
            {
                ISPPrincipal sourcePrincipal = roleAssignment.Member;
                // -1 means no target group yet. Only a positive id lets the role and member steps
                // run, so a principal that is neither newly created nor a mapped SharePoint group
                // falls through to the empty-group branch.
                var targetPrincipalValue = -1;
                var principalTitle = String.Empty;

                // A null principal cache means no target principal was mapped for this source
                // principal, so a new group is created on the target with the source's name and
                // description.
                if (mappedPrincipalCache.PrincipalCache == null)
                {
                    // The __metadata type marks the body as an SP.Group entity; the title is set
                    // now so that a failure audit below can name the source group.
                    var content = new { __metadata = new { type = "SP.Group" }, Description = sourcePrincipal.Description, Title = sourcePrincipal.Name };
                    principalTitle = sourcePrincipal.Name;

                    string addGroupContent = Newtonsoft.Json.JsonConvert.SerializeObject(content);
                    string webRequestUrl = string.Format("{0}/_api/web/sitegroups", targetPath);
                    using (HttpResponseMessage responseMessage = await RestApiHelper.CreateContentRequestAsync(addGroupContent, webRequestUrl))
                    {
                        if (responseMessage.IsSuccessStatusCode == true)
                        {
                            status = true;
                            _storageClient.TargetContext.CacheFormDigestIfAvailable(responseMessage);
                            using (var responseContent = await responseMessage.Content.ReadAsStreamAsync())
                            {
                                // The response is read as XML, so the new group's Id and Title are
                                // selected with XPath using the claims context's default
                                // namespaces; the returned Title replaces the source name in the
                                // audits that follow.
                                var xpathDocument = new XPathDocument(responseContent);
                                var xpathNavigator = xpathDocument.CreateNavigator();
                                targetPrincipalValue = xpathNavigator.SelectSingleNode(SPOnlineAPIConstants.IdXPath, SPOnlineClaimsContext.DefaultNamespaces).ValueAsInt;
                                principalTitle = xpathNavigator.SelectSingleNode(SPOnlineAPIConstants.TitleXPath, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                            }
                        }
                        else
                        {
                            // Creation was rejected, so the error text from the response is logged
                            // and audited, and the method returns false without attempting the
                            // role or member steps.
                            string errorMessage = await _storageClient.TargetContext.GetMessage(responseMessage);
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.CAT_MIGRATE, StatusMessages.UNABLE_TO_MIGRATE_PERMISSIONS,
                                new[] { SPOnlineAPIConstants.TAG_REPLICATION, mappedPrincipalCache.MappedUserTitleOrName, errorMessage });

                            await _storageClient._replicatorAudit.RegisterAsync(new Azure.CMPackageCloudStorageClient.AuditInformation
                                        {
                                            WebId = new Guid(_newWebEntityValue),
                                            ListId = Guid.Empty,
                                            SourceUrl = sourceWeb.Url,
                                            TargetUrl = targetPath,
                                            Action = StatusMessages.USER_SECURITIES,
                                            Object = principalTitle,
                                            Status = StatusMessages.FAILURE,
                                            Remarks = errorMessage
                                        });
                            return false;
                        }
                    }
                }
                else if (mappedPrincipalCache.PrincipalCache.Type == SPPrincipalType.SharePointGroup)
                {
                    // A principal already mapped to a SharePoint group on the target is reused by
                    // its id and title rather than creating another group.
                    targetPrincipalValue = mappedPrincipalCache.PrincipalCache.ID;
                    principalTitle = mappedPrincipalCache.PrincipalCache.Title;
                }

                if (targetPrincipalValue > 0)
                {
                    status = true;
                    // The success audit is registered before the role and member work, so it
                    // records the group regardless of how those later steps turn out.
                    await _storageClient._replicatorAudit.RegisterAsync(new Azure.CMPackageCloudStorageClient.AuditInformation
                    {
                        WebId = new Guid(_newWebEntityValue),
                        ListId = Guid.Empty,
                        SourceUrl = sourceWeb.Url,
                        TargetUrl = targetPath,
                        Action = StatusMessages.USER_SECURITIES,
                        Object = principalTitle,
                        Status = StatusMessages.SUCCESS,
                        Remarks = StatusMessages.MSG_E02_3_COMPLETED,
                        Category = StatusMessages.CATG_CONTENT_ITEM
                    });
                    // Roles are bound first with the group id as the principal; members are then
                    // added to the same id.
                    await AssignRoleDefinitionsAsync(targetWeb, roleAssignment.RoleDefinitionBindings, targetPath, targetPrincipalValue);

                    // Members are read from the source group, and each one is mapped and added on
                    // its own; the per-member try keeps one failing member from stopping the rest.
                    var sourceMembers = await sourceWeb.GetMembersAsync(sourcePrincipal);
                    foreach (ISPPrincipal sourceUser in sourceMembers)
                    {
                        try
                        {
                            string sourceLoginName = string.Empty;
                            string principalName = string.Empty;
                            // Each member is looked up with full mapping scope against the target
                            // web.
                            var targetPrincipalCache = await _storageClient.TryGetMappedPrincipal(sourceUser, targetWeb, targetPath, MappingScope.FullMapping);

                            // Only a mapping in Found state that carries a principal cache
                            // supplies the target identity; any other result falls back to the
                            // source user's name.
                            if (targetPrincipalCache != null && targetPrincipalCache.State == MappedPrincipalCacheState.Found && targetPrincipalCache.PrincipalCache != null)
                            {
                                sourceLoginName = targetPrincipalCache.PrincipalCache.LoginName;
                                principalName = targetPrincipalCache.PrincipalCache.Title;

                                //Treat _claims as prefix
                                if (string.IsNullOrWhiteSpace(sourceLoginName) || !sourceLoginName.StartsWith("_claims", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // For example, a mapped LoginName of "user1", which lacks the
                                    // "_claims" prefix, is replaced by the cached Name, while a
                                    // LoginName starting with "_CLAIMS" in any case is kept; an
                                    // empty or whitespace LoginName is also replaced.
                                    sourceLoginName = targetPrincipalCache.PrincipalCache.Name;
                                }
                            }
                            else
                            {
                                principalName = sourceUser.Name;
                                // Without a found mapping, the login name is built from the
                                // MSG_E02_2COMBINED format and the cache's MappedUserTitleOrName,
                                // while the title stays the source user's name.
                                sourceLoginName = string.Format(StatusMessages.MSG_E02_2COMBINED, targetPrincipalCache.MappedUserTitleOrName);
                            }

                            // The body describes an SP.User with the chosen title and login name
                            // and is posted to the group's users collection; for group id 12 the
                            // URL ends in /_api/web/sitegroups(12)/users.
                            string requestContent = Newtonsoft.Json.JsonConvert.SerializeObject(new { __metadata = new { type = "SP.User" }, Title = principalName, LoginName = sourceLoginName });
                            string webRequestUrl = string.Format("{0}/_api/web/sitegroups({1})/users", targetPath, targetPrincipalValue);
                            using (HttpResponseMessage responseMessage = await RestApiHelper.CreateContentRequestAsync(requestContent, webRequestUrl))
                            {
                                // The response goes to CacheFormDigestIfAvailable before the
                                // status check, so this also runs for failed additions.
                                _storageClient.TargetContext.CacheFormDigestIfAvailable(responseMessage);

                                if (responseMessage.IsSuccessStatusCode == false)
                                {
                                    // A rejected addition is logged with the member and group
                                    // names. It is audited against the group title, with the
                                    // server's message folded into the remarks through
                                    // MSG_E02_2_MAPPEDUSER.
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.CAT_MIGRATE, StatusMessages.UNABLE_TO_MIGRATE_PERMISSIONS,
                                                                          new[] { targetPath, String.Format(StatusMessages.MSG_E02_4COMBINED, principalName, principalTitle) });

                                    var parameters = new Azure.CMPackageCloudStorageClient.AuditInformation
                                    {
                                        WebId = new Guid(_newWebEntityValue),
                                        ListId = Guid.Empty,
                                        SourceUrl = sourceWeb.Url,
                                        TargetUrl = targetPath,
                                        Action = StatusMessages.USER_SECURITIES,
                                        Object = principalTitle,
                                        Status = StatusMessages.FAILURE,
                                    };

                                    string userTitle = principalName;
                                    var runtimeMessage = await _storageClient.TargetContext.GetMessage(responseMessage);
                                    string detailedMessage = String.Format(StatusMessages.MSG_E02_2_MAPPEDUSER, userTitle, runtimeMessage);
                                    parameters.Remarks = detailedMessage;
                                    parameters.Category = StatusMessages.CATG_CONTENT_ITEM;
                                    await _storageClient._replicatorAudit.RegisterAsync(parameters);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // An exception for one member is logged with both web urls and the
                            // member's source login name, and the loop continues with the next
                            // member.
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.CAT_MIGRATE, StatusMessages.UNABLE_TO_MIGRATE_PERMISSIONS,
                                                                  new[] { SPOnlineAPIConstants.TAG_REPLICATION, sourceWeb.Url, targetWeb.Url, mappedPrincipalCache.MappedUserTitleOrName, sourceUser.LoginName, ex.Message });
                        }
                    }
                }
                else
                {
                    // Reached when no positive group id exists, as when the mapped principal is
                    // not a SharePoint group. principalTitle is then still empty, so the audit
                    // object is blank and the remarks carry the mapped name instead.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.CAT_MIGRATE, StatusMessages.UNABLE_TO_MIGRATE_PERMISSIONS,
                                                          new[] { mappedPrincipalCache.MappedUserTitleOrName, StatusMessages.MSG_E02_4_EMPTYGROUPID });

                    await _storageClient._replicatorAudit.RegisterAsync(new Azure.CMPackageCloudStorageClient.AuditInformation
                       {
                           WebId = new Guid(_newWebEntityValue),
                           ListId = Guid.Empty,
                           SourceUrl = sourceWeb.Url,
                           TargetUrl = targetPath,
                           Action = StatusMessages.USER_SECURITIES,
                           Object = principalTitle,
                           Status = StatusMessages.FAILURE,
                           Remarks = string.Format(StatusMessages.MSG_E02_4_EMPTYGROUPS, mappedPrincipalCache.MappedUserTitleOrName),
                           Category = StatusMessages.CATG_CONTENT_ITEM
                       });
                }
            }
            catch (Exception ex)
            {
                // Errors outside the member loop, such as a failure while reading the creation
                // response, land here; status keeps whatever value it had reached before the
                // exception.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.CAT_MIGRATE, StatusMessages.UNABLE_TO_MIGRATE_PERMISSIONS,
                                                      new[] { ex.Message });
            }
            return status;
        }

        /// <summary>
        /// Binds each role in roleDefCollection to principal id on the target web by way of the
        /// permission mapping. A role with no mapped target counterpart is audited as a failure and
        /// skipped, and per-role exceptions are logged without stopping the loop.
        /// </summary>
        private async Task AssignMemberSecurityGroupsAsync(RoleDefinitionBindingCollection roleDefCollection, string targetPath
            , int id, SPWebCache targetWeb)
        {
            try
            {
                // Target roles are fetched once for all bindings, and a failure here skips every
                // role. ConfigureAwait(false) is used on each await in this method so
                // continuations need not resume on the caller's context.
                List<SPWebCache.SPRoleCache> targetRoleDefs = await _storageClient.TargetContext.GetRolesAsync().ConfigureAwait(false);
                foreach (RoleDefinition roleDef in roleDefCollection)
                {
                    try
                    {
                        string targetRole = roleDef.Name;
                        SPWebCache.SPRoleCache targetRoleCache = targetRoleDefs.Find(c => c.Name.Equals(targetRole, StringComparison.InvariantCultureIgnoreCase));
                        // The TARGETROLE_FULLCONTROL role is skipped without a request when the
                        // target web exposes no role definitions or none with that name.
                        if (targetRole == SPOnlineAPIConstants.TARGETROLE_FULLCONTROL
                            && ((await targetWeb.RoleDefinitions) == null
                                || (await targetWeb.RoleDefinitions).Exists(r => r.Name == SPOnlineAPIConstants.TARGETROLE_FULLCONTROL) == false))
                        {
                            //Do nothing!
                        }
                        else
                        {
                            // Every role is looked up by the name the project's permission mapping
                            // gives it. The match found just above is overwritten here, so a target
                            // role with the same name as the source role is not used unless the
                            // mapped name also matches it.
                            string targetRights = _storageClient.HasPermissionMapped(roleDef.Name);
                            // The warning records the source role and the mapped rights before the
                            // lookup, so it is written even when the mapped role then turns out to
                            // be missing.
                            LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Constants.CAT_MIGRATE, StatusMessages.MIGRATE_SECURITIES_CURRRIGHTS_W01_3,
                                                                    new[] { targetPath, roleDef.Name, targetRights });
                            // Example: a binding named "Contribute" that the mapping turns into
                            // "Edit" matches a cached target role "edit" with Id 7, because the
                            // comparison ignores case, and the request below then carries
                            // roledefid=7.
                            targetRoleCache = targetRoleDefs.Find(c => c.Name.Equals(targetRights, StringComparison.InvariantCultureIgnoreCase));
                            if (targetRoleCache != null)
                            {
                                // The body's type name is prefixed with SPONLINE_SP_XML_PREFIX and
                                // carries the same role definition id that appears in the URL.
                                string requestContent = Newtonsoft.Json.JsonConvert.SerializeObject(new { __metadata = new { type = string.Format("{0}{1}", SPWebExtension.SPONLINE_SP_XML_PREFIX, "SP.RoleDefinitionBinding") }, RoleDefinitionId = targetRoleCache.Id });
                                // The group id is the principalid of the web's new role assignment.
                                // Role definition ids come from the target context's cached roles,
                                // so a role that is missing there never produces a request.
                                string webRequestUrl = string.Format("{0}/_api/web/roleassignments/addroleassignment(principalid={1},roledefid={2})", targetPath, id, targetRoleCache.Id);
                                using (HttpResponseMessage responseMessage = await RestApiHelper.CreateContentRequestAsync(requestContent, webRequestUrl).ConfigureAwait(false))
                                {
                                    _storageClient.TargetContext.CacheFormDigestIfAvailable(responseMessage);

                                    // A rejected assignment is only logged; only a successful one
                                    // is audited, naming the target role and the path.
                                    if (responseMessage.IsSuccessStatusCode == false)
                                    {
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.CAT_MIGRATE, StatusMessages.UNABLE_TO_MIGRATE_LIST_PERMISSIONS,
                                                                              new[] { targetPath, await _storageClient.TargetContext.GetMessage(responseMessage).ConfigureAwait(false) });
                                    }
                                    else
                                        await _storageClient._replicatorAudit.RegisterAsync(new Azure.CMPackageCloudStorageClient.AuditInformation
                                        {
                                            WebId = new Guid(_newWebEntityValue),
                                            ListId = Guid.Empty,
                                            SourceUrl = String.Empty,
                                            TargetUrl = targetPath,
                                            Action = StatusMessages.USER_SECURITIES,
                                            Object = String.Format(StatusMessages.MSG_W02_ASSIGN_USER_SECURITIES, targetRoleCache.Name, targetPath),
                                            Status = StatusMessages.SUCCESS,
                                            Remarks = StatusMessages.MSG_M02_5_COMPLETED,
                                            Category = StatusMessages.CATG_CONTENT_ITEM
                                        }).ConfigureAwait(false);
                                }
                            }
                            else
                            {
                                // A mapped name with no matching target role gets a warning and a
                                // failure audit. SourceUrl is left empty in these audits because
                                // this method receives no source web.
                                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Constants.CAT_MIGRATE, StatusMessages.MIGRATE_SECURITIES_TARGET_UNKOWN,
                                                                    new[] { targetPath, roleDef.Name });
                                await _storageClient._replicatorAudit.RegisterAsync(new Azure.CMPackageCloudStorageClient.AuditInformation
                                {
                                    WebId = new Guid(_newWebEntityValue),
                                    ListId = Guid.Empty,
                                    SourceUrl = String.Empty,
                                    TargetUrl = targetPath,
                                    Action = StatusMessages.USER_SECURITIES,
                                    Object = roleDef.Name,
                                    Status = StatusMessages.FAILURE,
                                    Remarks = String.Format(StatusMessages.MSG_W02_3_UNKNOWNSITECOLLECTION, roleDef.Name),
                                    Category = StatusMessages.CATG_CONTENT_ITEM
                                }).ConfigureAwait(false);
                                continue;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // An exception for one role, including one raised while awaiting
                        // targetWeb.RoleDefinitions, is logged with the role name, and the next
                        // binding is tried.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.CAT_MIGRATE, StatusMessages.UNABLE_TO_MIGRATE_ROLEDEF,
                                                                new[] { targetPath, roleDef.Name, ex.Message });
                    }
                }
            }
            catch (Exception ex)
            {
                // Reached mainly when fetching the target roles fails, since per-role errors are
                // caught inside the loop.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.CAT_MIGRATE, StatusMessages.UNABLE_TO_MIGRATE_PERMISSION,
                                                      new[] { targetPath, ex.Message });
            }
        }
    }
}
