/*
 * Binds role definitions to an object on the target site through REST requests, handling one
 * source role definition at a time. Both overloads of AssignRoleDefinitionsAsync read the target
 * web's role definitions once. They pass each source name through
 * _storageClient.HasPermissionMapped and look for a target definition with that name, ignoring
 * case. A name with no exact match is split on commas, and each piece goes out as its own request.
 * Every failure is written through LogService.ActiveLogWriter and is not thrown, so one bad role
 * does not stop the rest.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;
namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>
        /// Handles client-object-model RoleDefinition items. targetPath and Id go into the request
        /// path together with the chosen role id. The task completes normally even when every
        /// request fails, because errors only reach the log.
        /// </summary>
        private async Task AssignRoleDefinitionsAsync(SPWebCache targetWeb, RoleDefinitionBindingCollection roleDefCollection, string targetPath, int Id)
        {
            // The outer catch covers the await on targetWeb.RoleDefinitions and the enumeration of
            // roleDefCollection. A failure there ends the whole method after one log entry, unlike
            // a failure inside a single item.
            try
            {
                // Loaded once before the loop, so every lookup below searches the same in-memory
                // collection and does not query the target again.
                var targetRoleDefinitions = await targetWeb.RoleDefinitions;
                foreach (RoleDefinition roleDefItem in roleDefCollection)
                {
                    // Per-item catch: an exception for one role definition, such as a null mapped
                    // name reaching Split, is logged with ata.lfv() and the loop moves on to the
                    // next item.
                    try
                    {
                        var targetRights = roleDefItem.Name;
                        // The mapped value replaces the source name. It may name one target role
                        // or several separated by commas, as the split below expects.
                        targetRights = _storageClient.HasPermissionMapped(targetRights);
                        // The exact match is tried first, so a target role whose own name contains
                        // a comma is used whole and not split.
                        var role = targetRoleDefinitions.FirstOrDefault(c => c.Name.Equals(targetRights, StringComparison.InvariantCultureIgnoreCase));
                        if (role == null)
                        {
                            // Example: a mapped value of "Read,,Contribute" gives two pieces, Read
                            // and Contribute, because RemoveEmptyEntries drops the empty one, and
                            // each piece is bound by its own request. A value made only of commas
                            // gives no pieces and sends no request.
                            var targetPermissionRoles = targetRights.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                            foreach (var targetRole in targetPermissionRoles)
                            {
                                // The per-piece catch keeps one failing piece from skipping the
                                // pieces after it, and its log entry names that piece.
                                try
                                {
                                    var role1 = targetRoleDefinitions.FirstOrDefault(c => c.Name.Equals(targetRole, StringComparison.InvariantCultureIgnoreCase));
                                    if (role1 != null)
                                    {
                                        // The format from ata.lfp() is filled with the target
                                        // path, the Id passed in and the matched target role's id,
                                        // in that order.
                                        var apiPath = string.Format(ata.lfp(), targetPath, Id, role1.Id);
                                        // The response is disposed when the using block ends, so
                                        // the error text is read inside it.
                                        using (var response = await RestApiHelper.CreateContentRequestAsync("", apiPath))
                                        {
                                            if (response.IsSuccessStatusCode)
                                            {
                                                // On success the target context may take a form
                                                // digest carried by the response.
                                                _storageClient.TargetContext.CacheFormDigestIfAvailable(response);
                                            }
                                            else
                                            {
                                                var logWriter = LogService.ActiveLogWriter;
                                                var rightsMapped = targetRole;
                                                // The response is turned into a message, so the log
                                                // shows the server's reason next to the role piece.
                                                var result = await _storageClient.TargetContext.GetMessage(response);
                                                logWriter.WriteError(Guid.Empty, ata.jbl(), ata.lfs(), new[] { ata.lfr(), rightsMapped, result });
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // When a piece has no matching target definition, the
                                        // request is still sent, with the source definition's Id
                                        // in place of a target id.
                                        var apiPath = string.Format(ata.lfp(), targetPath, Id, roleDefItem.Id);
                                        using (var response = await RestApiHelper.CreateContentRequestAsync("", apiPath))
                                        {
                                            if (response.IsSuccessStatusCode)
                                            {
                                                _storageClient.TargetContext.CacheFormDigestIfAvailable(response);
                                            }
                                            else
                                            {
                                                var logWriter = LogService.ActiveLogWriter;
                                                // The log names the piece, not the source
                                                // definition, even though the source id went into
                                                // the path.
                                                var rightsMapped = targetRole;
                                                var result = await _storageClient.TargetContext.GetMessage(response);
                                                logWriter.WriteError(Guid.Empty, ata.jbl(), ata.lfs(), new[] { ata.lfr(), rightsMapped, result });
                                            }
                                        }
                                    }
                                }
                                catch (Exception pe)
                                {
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.jbl(), ata.lfs(), new[] { ata.lft(), targetRole, pe.Message });
                                }
                            }
                        }
                        else
                        {
                            // Exact match: one request with the matched target id and no
                            // splitting.
                            var apiPath = string.Format(ata.lfp(), targetPath, Id, role.Id);
                            using (var response = await RestApiHelper.CreateContentRequestAsync("", apiPath))
                            {
                                if (response.IsSuccessStatusCode)
                                {
                                    _storageClient.TargetContext.CacheFormDigestIfAvailable(response);
                                }
                                else
                                {
                                    var logWriter = LogService.ActiveLogWriter;
                                    var result = await _storageClient.TargetContext.GetMessage(response);
                                    // Unlike the split branch, this entry carries no role name,
                                    // only the server message.
                                    logWriter.WriteError(Guid.Empty, ata.jbl(), ata.lfs(), new[] { ata.lfr(), result });
                                }
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.jbl(), ata.lfv(), new[] { e.Message });
                    }
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.jbl(), ata.lfs(), new[] { e.Message });
            }
        }

        /// <summary>
        /// Runs the same steps as the overload above for a List of ISPRoleDefinition, reading the
        /// source id from ID. An empty list sends nothing once the role definitions are loaded. A
        /// null list throws at the foreach, which the outer catch logs.
        /// </summary>
        private async Task AssignRoleDefinitionsAsync(SPWebCache targetWeb, List<ISPRoleDefinition> roleDefCollection, string targetPath, int Id)
        {
            try
            {
                var targetRoleDefinitions = await targetWeb.RoleDefinitions;
                foreach (var roleDefItem in roleDefCollection)
                {
                    try
                    {
                        var targetRights = roleDefItem.Name;
                        targetRights = _storageClient.HasPermissionMapped(targetRights);
                        var role = targetRoleDefinitions.FirstOrDefault(c => c.Name.Equals(targetRights, StringComparison.InvariantCultureIgnoreCase));
                        if (role == null)
                        {
                            // Splitting on the string "," gives the same pieces as the char split
                            // in the first overload.
                            var targetPermissionRoles = targetRights.Split(new[] { "," }, StringSplitOptions.RemoveEmptyEntries);
                            foreach (var targetRole in targetPermissionRoles)
                            {
                                try
                                {
                                    var role1 = targetRoleDefinitions.FirstOrDefault(c => c.Name.Equals(targetRole, StringComparison.InvariantCultureIgnoreCase));
                                    if (role1 != null)
                                    {
                                        var apiPath = string.Format(ata.lfp(), targetPath, Id, role1.Id);
                                        using (var response = await RestApiHelper.CreateContentRequestAsync("", apiPath))
                                        {
                                            if (response.IsSuccessStatusCode)
                                            {
                                                _storageClient.TargetContext.CacheFormDigestIfAvailable(response);
                                            }
                                            else
                                            {
                                                var logWriter = Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter;
                                                var rightsMapped = targetRole;
                                                var result = await _storageClient.TargetContext.GetMessage(response);
                                                logWriter.WriteError(Guid.Empty, ata.jbl(), ata.lfs(), new[] { ata.lfr(), rightsMapped, result });
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Falls back to the source item's ID, as the first
                                        // overload does.
                                        var apiPath = string.Format(ata.lfp(), targetPath, Id, roleDefItem.ID);
                                        using (var response = await RestApiHelper.CreateContentRequestAsync("", apiPath))
                                        {
                                            if (response.IsSuccessStatusCode)
                                            {
                                                _storageClient.TargetContext.CacheFormDigestIfAvailable(response);
                                            }
                                            else
                                            {
                                                var logWriter = Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter;
                                                var rightsMapped = targetRole;
                                                var result = await _storageClient.TargetContext.GetMessage(response);
                                                logWriter.WriteError(Guid.Empty, ata.jbl(), ata.lfs(), new[] { ata.lfr(), rightsMapped, result });
                                            }
                                        }
                                    }
                                }
                                catch (Exception pe)
                                {
                                    // Pieces that throw are logged with ata.lft(), while pieces
                                    // that get an unsuccessful response are logged with ata.lfr().
                                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, ata.jbl(), ata.lfs(), new[] { ata.lft(), targetRole, pe.Message });
                                }
                            }
                        }
                        else
                        {
                            var apiPath = string.Format(ata.lfp(), targetPath, Id, role.Id);
                            using (var response = await RestApiHelper.CreateContentRequestAsync("", apiPath))
                            {
                                if (response.IsSuccessStatusCode)
                                {
                                    _storageClient.TargetContext.CacheFormDigestIfAvailable(response);
                                }
                                else
                                {
                                    var logWriter = LogService.ActiveLogWriter;
                                    var result = await _storageClient.TargetContext.GetMessage(response);
                                    // Logged without a role name, so the failing target id appears
                                    // only in the request path.
                                    logWriter.WriteError(System.Guid.Empty, ata.jbl(), ata.lfs(), new[] { ata.lfr(), result });
                                }
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        // Item-level failures are logged with ata.lfv() as the third argument, and
                        // request failures with ata.lfs().
                        LogService.ActiveLogWriter.WriteError(System.Guid.Empty, ata.jbl(), ata.lfv(), new[] { e.Message });
                    }
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, ata.jbl(), ata.lfs(), new[] { e.Message });
            }
        }
    }
}
