/*
 * Applies a list of role definitions to one item on the target site. It sends one REST request per
 * role to an address built from targetPath, the item Id and a target role-definition id. Each
 * source role name is first translated through the storage client's permission mapping and then
 * matched against the target web's cached role definitions. Successful responses are passed to the
 * target context, and failures are logged with the server's message. Nested try blocks mean that a
 * failing role or role name is logged and skipped instead of stopping the loop.
 */
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;
using Newtonsoft.Json;
using System.Net.Http.Headers;
using Microsoft.SharePoint.Client.Publishing;
using System.Net.Http;
using Pelvera.DocKIT.Core.Utilities;
using System.Windows;
using Microsoft.SharePoint.Client.Utilities;
using Pelvera.DocKIT.Core.SharePoint;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineSiteReplicator
    {

        /// <summary>
        /// The outer try catches failures while loading the cached role definitions; in that case
        /// no request is sent.
        /// </summary>
        public async Task UpdateSitePermissionsAsync(SPWebCache targetWeb, List<ISPRoleDefinition> roleDefCollection, string targetPath, int Id)
        {
            try
            {
                List<SPWebCache.SPRoleCache> spRoleCacheCollection = await targetWeb.RoleDefinitions;
                foreach (ISPRoleDefinition CurrentRoleDef in roleDefCollection)
                {
                    try
                    {
                        string targetRights = CurrentRoleDef.Name;

                        targetRights = _storageClient.HasPermissionMapped(targetRights);

                        // An exact, case-sensitive match on the whole mapped name is tried first.
                        var roleDefCache = spRoleCacheCollection.FirstOrDefault((roleDef) => roleDef.Name == targetRights);
                        if (roleDefCache != null)
                        {
                            string roleApiUrl = string.Format(ata.lfp(), targetPath, Id, roleDefCache.Id);
                            using (HttpResponseMessage responseRoleDef = await RestApiHelper.CreateContentRequestAsync("", roleApiUrl))
                            {
                                if (responseRoleDef.IsSuccessStatusCode)
                                {
                                    _storageClient.TargetContext.CacheFormDigestIfAvailable(responseRoleDef);
                                }
                                else
                                {
                                    LogService.ActiveLogWriter.WriteError(new Guid(), ata.jbl(), ata.lfs(), ata.lfq(), ata.lfr(), await _storageClient.TargetContext.GetMessage(responseRoleDef));
                                }
                            }
                        }
                        else
                        {
                            // With no exact match, the mapped name is treated as a comma list.
                            // Empty pieces are dropped, but the others are not trimmed, so "Read,
                            // Edit" looks up "Read" and " Edit" with its leading space.
                            var roles = targetRights.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);

                            foreach (var targetRole in roles)
                            {
                                try
                                {
                                    // Each piece is matched separately and gets its own request,
                                    // so a mapping to two names that both exist on the target
                                    // sends two requests.
                                    var spRoleCache = spRoleCacheCollection.FirstOrDefault(roleDef => roleDef.Name == targetRole);
                                    if (spRoleCache != null)
                                    {
                                        string roleSetApiUrlRF = string.Format(ata.lfp(), targetPath, Id, spRoleCache.Id);
                                        using (HttpResponseMessage responseRoleSetRF = await RestApiHelper.CreateContentRequestAsync("", roleSetApiUrlRF))
                                        {
                                            if (responseRoleSetRF.IsSuccessStatusCode)
                                            {
                                                _storageClient.TargetContext.CacheFormDigestIfAvailable(responseRoleSetRF);
                                            }
                                            else
                                            {
                                                LogService.ActiveLogWriter.WriteError(new Guid(), ata.jbl(), ata.lfs(), ata.lfq(), ata.lfr(), targetRole, await _storageClient.TargetContext.GetMessage(responseRoleSetRF));
                                            }
                                        }

                                    }
                                    else
                                    {
                                        // A piece with no target match falls back to the source
                                        // definition's own ID; if both pieces of "A,B" are
                                        // unmatched, the same request is sent twice.
                                        string roleApiUrlRF = string.Format(ata.lfp(), targetPath, Id, CurrentRoleDef.ID);
                                        using (HttpResponseMessage responseRoleDefRF = await RestApiHelper.CreateContentRequestAsync("", roleApiUrlRF))
                                        {
                                            if (responseRoleDefRF.IsSuccessStatusCode)
                                            {
                                                _storageClient.TargetContext.CacheFormDigestIfAvailable(responseRoleDefRF);
                                            }
                                            else
                                            {
                                                LogService.ActiveLogWriter.WriteError(new Guid(), ata.jbl(), ata.lfs(), ata.lfq(), ata.lfr(), targetRole, await _storageClient.TargetContext.GetMessage(responseRoleDefRF));
                                            }
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Only this piece is abandoned; the remaining pieces and
                                    // definitions are still processed.
                                    LogService.ActiveLogWriter.WriteError(new Guid(), ata.jbl(), ata.lfs(), ata.lfq(), ata.lft(), targetRole, ex.Message);
                                }
                            }
                        }

                    }
                    catch (Exception ex)
                    {
                        // Catches errors in mapping or matching one definition so that the next
                        // definition is still tried.
                        LogService.ActiveLogWriter.WriteError(new Guid(), ata.jbl(), ata.lfu(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(new Guid(), ata.jbl(), ata.lfs(), ex.Message);
            }
        }

    }
}
