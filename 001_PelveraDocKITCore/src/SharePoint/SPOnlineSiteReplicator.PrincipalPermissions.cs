/*
 * Replicates a source role assignment onto a target SharePoint path and records each step in the
 * replicator audit. Both methods first choose a "User" or "Group" label from the member's
 * principal type. They then branch on whether the mapped principal cache holds a target principal.
 * Without one, they register a skipped audit entry; with one, they register an in-progress entry,
 * call AssignRoleDefinitionsAsync and report success through a traced audit entry. The first
 * method takes the target principal id from the cache, while the second resolves the login in the
 * target web and uses that user's id.
 */
using System;
using System.Linq;
using Microsoft.SharePoint.Client;
using System.Text.RegularExpressions;
using Pelvera.DocKIT.Utilities;
using System.Net.Sockets;
using System.Web;
using System.Net.NetworkInformation;
using Pelvera.DMS;
using System.Diagnostics;
using System.Runtime.InteropServices;
using Pelvera.DocKIT.Core.Logging;
using Microsoft.SharePoint.Client.Taxonomy;
using System.Runtime.CompilerServices;
using Pelvera.DocKIT.Core.Utilities;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Azure;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>
        /// Works from a RoleAssignmentInfo snapshot and never queries the target web itself; the
        /// bindings are applied to the id stored in the cache's PrincipalCache.
        /// </summary>
        private async Task<bool> AssignPermissionToPrincipalUsingHTTPClient(
               RoleAssignmentInfo roleAssignment,
               string targetPath,
               MappedPrincipalCache userPrincipalCache,
               SPWebInfo sourceWeb,
               SPWebCache targetWeb)
        {
            // Stays false on the skip branch and after any exception, so true means
            // AssignRoleDefinitionsAsync finished without throwing.
            bool isRoleAssigned = false;
            // Principal types other than user and security group fall through the switch and keep
            // this label; for example, a SharePoint group is audited as "User".
            string principalType = Labels.User;
            try
            {
                switch (roleAssignment.Member.PrincipalType)
                {
                    case PrincipalType.User:
                        principalType = Labels.User;
                        break;
                    case PrincipalType.SecurityGroup:
                        principalType = Labels.Group;
                        break;
                }
                // A null PrincipalCache means no equivalent principal exists in the target, so the
                // assignment is only recorded as skipped and nothing is written to the target.
                if (userPrincipalCache.PrincipalCache == null)
                {
                    // The web id Guid is built inside the try, so a value the Guid constructor
                    // rejects is logged by the catch and yields false.
                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                    {
                        WebId = new Guid(_newWebEntityValue),

                        ListId = Guid.Empty,
                        SourceUrl = sourceWeb.Url,
                        TargetUrl = targetPath,
                        Action = Labels.AssignUserPermission,
                        Object = roleAssignment.Member.LoginName,
                        Status = Labels.AuditSkipped,
                        Remarks = $"Replication of {principalType} is skipped which is not equivalent in the target.",
                        Category = Labels.Permissions,
                    });
                }
                else
                {
                    // The in-progress entry is awaited before the role change, so the audit shows
                    // the attempt even if the assignment then throws.
                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                    {
                        WebId = new Guid(_newWebEntityValue),

                        ListId = Guid.Empty,
                        SourceUrl = sourceWeb.Url,
                        TargetUrl = targetPath,
                        Action = Labels.AssignUserPermission,
                        Object = roleAssignment.Member.LoginName,
                        Status = Labels.AuditInProgress,
                        Remarks = $"Assigning permission to {principalType}",
                        Category = Labels.Permissions,
                    });

                    await AssignRoleDefinitionsAsync(targetWeb, roleAssignment.RoleDefinitionBindings, targetPath, userPrincipalCache.PrincipalCache.ID);
                    isRoleAssigned = true;
                    // The success record is built inside a callback passed to LogService.Trace,
                    // and its RegisterAsync task is not awaited here, so the method can return
                    // before that entry is stored.
                    LogService.Trace(() =>
                    {
                        _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                        {
                            WebId = new Guid(_newWebEntityValue),

                            ListId = Guid.Empty,
                            SourceUrl = sourceWeb.Url,
                            TargetUrl = targetPath,
                            Action = Labels.AssignUserPermission,
                            Object = roleAssignment.Member.LoginName,
                            Status = Labels.AuditSuccess,
                            Remarks = $"Permission assigned to {principalType} : {roleAssignment.Member.LoginName}",
                            Category = Labels.Permissions
                        });
                    });
                }
            }
            catch (Exception assignPermissionToPrincipalWithRoleException)
            {
                // Only the exception message is logged, under an empty Guid rather than the web
                // id.
                LogService.ActiveLogWriter.WriteError(
                    Guid.Empty,
                    Labels.ReplicatorCategory,
                    Labels.AssignPermissionToPrincipalException,
                    new string[]{ 
                                Labels.ExceptionString,
                                assignPermissionToPrincipalWithRoleException.Message
                            }
                );
            }


            return isRoleAssigned;
        }

        /// <summary>
        /// The cache only decides whether to proceed; the member's login is resolved in the target
        /// web through targetWeb.ClientContext, and bindings go to the id returned by EnsureUser.
        /// </summary>
        private async Task<bool> AssignPermissionToPrincipal(RoleAssignment roleAssignment, MappedPrincipalCache mappedPrincipalCache, string targetPath, SPWebInfo sourceWeb, SPWebCache targetWeb)
        {
            bool isRoleAssigned = false;
            string principalType = Labels.User;
            try
            {
                switch (roleAssignment.Member.PrincipalType)
                {
                    case Microsoft.SharePoint.Client.Utilities.PrincipalType.User:
                        principalType = Labels.User;
                        break;
                    case Microsoft.SharePoint.Client.Utilities.PrincipalType.SecurityGroup:
                        principalType = Labels.Group;
                        break;
                }

                // A mapped principal is required here too; the null test is simply written the
                // other way round from the first method.
                if (mappedPrincipalCache.PrincipalCache != null)
                {
                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                    {
                        WebId = new Guid(_newWebEntityValue),
                        ListId = Guid.Empty,
                        SourceUrl = sourceWeb.Url,
                        TargetUrl = targetPath,
                        Action = Labels.AssignUserPermission,
                        Object = roleAssignment.Member.LoginName,
                        Status = Labels.AuditInProgress,
                        Remarks = $"Assigning permission to {principalType} : {roleAssignment.Member.LoginName}",
                        Category = Labels.Permissions

                    });
                    // LoadQuery sends the LoginName filter with the request, so the collection is
                    // filled only by the following ExecuteQuery, and Count() then runs in memory
                    // on the returned users.
                    var users = targetWeb.ClientContext.LoadQuery(targetWeb.ClientContext.Web.SiteUsers.Where(e => e.LoginName == roleAssignment.Member.LoginName));
                    targetWeb.ClientContext.ExecuteQuery();
                    if (users.Count() == 0)
                    {
                        // When no site user has that login, the name is looked up as a site group
                        // in its own round trip; any server error from this lookup ends in the
                        // catch and a false result.
                        Microsoft.SharePoint.Client.Group group = targetWeb.ClientContext.Web.SiteGroups.GetByName(roleAssignment.Member.LoginName);
                        targetWeb.ClientContext.Load(group);
                        targetWeb.ClientContext.ExecuteQuery();
                    }
                    // EnsureUser runs whether or not the group lookup happened; it resolves the
                    // login in the target site, adding it there if absent.
                    User user = targetWeb.ClientContext.Web.EnsureUser(roleAssignment.Member.LoginName);
                    targetWeb.ClientContext.Load(user);
                    targetWeb.ClientContext.ExecuteQuery();
                    // user.Id is populated only by the ExecuteQuery above, so the Load and
                    // ExecuteQuery must come before this call.
                    await AssignRoleDefinitionsAsync(targetWeb, roleAssignment.RoleDefinitionBindings, targetPath, user.Id);
                    isRoleAssigned = true;
                    // As in the first method, the success entry is raised through a
                    // LogService.Trace callback and is not awaited.
                    LogService.Trace(() =>
                    {
                        _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                        {
                            WebId = new Guid(_newWebEntityValue),
                            ListId = Guid.Empty,
                            SourceUrl = sourceWeb.Url,
                            TargetUrl = targetPath,
                            Action = Labels.AssignUserPermission,
                            Object = roleAssignment.Member.LoginName,
                            Status = Labels.AuditSuccess,
                            Remarks = $"Permission assigned to {principalType} : {roleAssignment.Member.LoginName}",
                            Category = Labels.Permissions

                        });
                    });
                }
                else
                {
                    // On this path no call reaches the target web; the remarks include the login
                    // name to identify the skipped principal.
                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                    {
                        WebId = new Guid(_newWebEntityValue),
                        ListId = Guid.Empty,
                        SourceUrl = sourceWeb.Url,
                        TargetUrl = targetPath,
                        Action = Labels.AssignUserPermission,
                        Object = roleAssignment.Member.LoginName,
                        Status = Labels.AuditSkipped,
                        Remarks = $"Replication of {principalType} : {roleAssignment.Member.LoginName} is skipped which is not equivalent in the target.",
                        Category = Labels.Permissions
                    });
                }

            }
            catch (Exception assignPermissionToPrincipalWithRoleException)
            {
                // Errors here are logged under SitePermissionsCategory, while the first method
                // uses ReplicatorCategory, so failures from the two paths appear in different log
                // categories.
                LogService.ActiveLogWriter.WriteError(
                    Guid.Empty,
                    Labels.SitePermissionsCategory,
                    Labels.AssignPermissionToPrincipalException,
                   new string[]{
                                Labels.ExceptionString,
                                assignPermissionToPrincipalWithRoleException.Message
                   }
                );
            }
            return isRoleAssigned;
        }
    }
}
