/*
 * Replicates a source list's unique role assignments onto the matching target list through REST
 * requests, and feeds progress, statistics, audit entries and user mappings to the shared
 * _storageClient. When the list inherits permissions, it only writes an informational audit entry.
 * Otherwise it sends one list-level request, then walks the source role assignments, mapping each
 * member to a target principal and each bound role to a target role definition before granting it.
 * _storageClient.CanProceed is checked before the list-level request and again before each member.
 * Afterwards it commits the registry, appends unresolved member names to _remarks and, in the
 * finally block, sends the list-level progress report.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Web;

namespace Pelvera.DocKIT.Core.SharePoint
{
    using Pelvera.DocKIT.Core.Azure;
    using Pelvera.DocKIT.Core.Logging;
    using Pelvera.DocKIT.UX.View;
    using Pelvera.DocKIT.Utilities;

    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// Migration of list security.
        /// </summary>
        /// <param name="list"></param>
        /// <param name="targetPath"></param>
        /// <returns></returns>
        public async Task MigrateListPermissionAsync(ISPListInfo list, string targetPath)
        {
            // The list-level report starts as Preparing at 0% with a new Guid on every call. Each
            // branch below only changes its state, and the outer finally sends it.
            var progressReport = new CMPackageCloudUploadProgressReport
            {
                ActivityDate = DateTime.Now,
                ProjectName = _storageClient.Project.Name,
                UniqueID = Guid.NewGuid(),
                WebID = this.targetWeb.ID,
                BlobName = string.Format(Resources_Reports.ReplicatorReport_RoleAssignment_LOG, list.Title, Globalization.ReportsPermissions),
                Path = this._contextUrl,
                SourceIndex = 1,
                ObjectType = FileSystemObjectType.Permission,
                TargetPath = targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };

            try
            {
                // A list without unique permissions sends no REST request and enumerates no
                // members.
                if (list.HasUniquePermission)
                {
                    if (!_storageClient.CanProceed)
                    {
                        LogService.Trace(() =>
                            LogService.ActiveLogWriter.WriteLine("", Resources_Logs.Category_Trace, "The operation was cancelled by the user.", new string[] { list.Title })
                        );

                        // Cancellation caught here comes before any request, so nothing is sent,
                        // the registry is not committed and the report goes out as Cancelled at
                        // 0%.
                        progressReport.PercentageCompleted = 0;
                        progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                    }
                    else
                    {
                        // Holds the mapped titles of members with no target principal; they are
                        // folded into _remarks once enumeration ends.
                        var unresolvedUsers = new List<String>();

                        // This list-level request, built from the MigrateListPermission template
                        // with targetPath and _listid, is sent once and before any per-member
                        // grant.
                        await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format(Resources_Metadata.MigrateListPermission, targetPath, _listid)).ConfigureAwait(false);

                        LogService.Trace(() =>
                            LogService.ActiveLogWriter.WriteLine("", Resources_Logs.Category_Trace, "End Point = '{0}'", new string[] { RestApiHelper.GetContentAPIEndPoint(string.Empty) })
                        );

                        // This 25% InProgress report is sent right away, so listeners see progress
                        // before the first member is handled.
                        progressReport.PercentageCompleted = 25;
                        progressReport.UploadState = CMPackageCloudUploadState.InProgress;
                        progressReport.Status = Globalization.GENERATING_PING;
                        _storageClient.ProgressReporter.Report(progressReport);

                        await list.GetListRoleAssignmentsUsingCsomAsync(async (roleAssignment) =>
                        {
                            // On cancellation only the list-level report is marked Cancelled, and
                            // this assignment is skipped. The outer flow still goes on to commit,
                            // and the report keeps the Cancelled state.
                            if (!_storageClient.CanProceed)
                            {
                                progressReport.PercentageCompleted = 0;
                                progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                                return;
                            }

                            // Interlocked keeps the shared entity counter atomic. It counts every
                            // assignment that passes the cancellation check, including ones that
                            // later fail or stay unresolved.
                            Interlocked.Increment(ref _storageClient._statisticsReport._entities);
                            _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

                            // Per-member reports all use the list's id from _listid as UniqueID,
                            // while the list-level report has its own new Guid.
                            var roleProgressReport = new CMPackageCloudUploadProgressReport
                            {
                                ActivityDate = DateTime.Now,
                                ProjectName = _storageClient.Project.Name,
                                UniqueID = new Guid(_listid),
                                WebID = this.targetWeb.ID,
                                BlobName = string.Format(Resources_Reports.ReplicatorReport_RoleAssignment_LOG, roleAssignment.Member.Title, Globalization.ReportsRoleAssignment),
                                Path = this._contextUrl,
                                SourceIndex = 1,
                                ObjectType = FileSystemObjectType.Permission,
                                TargetPath = targetPath,
                                EntityState = JobEntityState.Replicate,
                                PercentageCompleted = 0,
                                UploadState = CMPackageCloudUploadState.Preparing
                            };

                            try
                            {
                                try
                                {
                                    var memberName = roleAssignment.Member.Title;
                                    // Principal types missing from the switch below keep this
                                    // default, the network-user label.
                                    var memberType = Resources_Reports.NetworkUserAccount;

                                    switch (roleAssignment.Member.PrincipalType)
                                    {
                                        case Microsoft.SharePoint.Client.Utilities.PrincipalType.SecurityGroup:
                                            memberType = Resources_Reports.SecurityGroup;
                                            break;
                                        case Microsoft.SharePoint.Client.Utilities.PrincipalType.User:
                                            memberType = Resources_Reports.NetworkUserAccount;
                                            break;
                                        case Microsoft.SharePoint.Client.Utilities.PrincipalType.DistributionList:
                                            memberType = Resources_Reports.DistributionList;
                                            break;
                                        case Microsoft.SharePoint.Client.Utilities.PrincipalType.SharePointGroup:
                                            memberType = Globalization.SPGroup;
                                            break;
                                    }

                                    // FullMapping asks the storage client to map the source member
                                    // to a principal in the target web. The result is used both
                                    // for the display name and for the target ID below.
                                    var principalCache = await _storageClient.TryGetMappedPrincipal(roleAssignment.Member, this.targetWeb, targetPath, MappingScope.FullMapping).ConfigureAwait(false);

                                    memberName = principalCache.MappedUserTitleOrName;

                                    // Target role definitions are fetched again for each member,
                                    // since this runs inside the per-assignment callback.
                                    var roleDefinitions = await targetWeb.RoleDefinitions.ConfigureAwait(false);

                                    // A targetID of 0 means unresolved. It changes only when the
                                    // cache state is Found and a PrincipalCache entry exists, so a
                                    // mapped ID of 0 also counts as unresolved.
                                    var targetID = 0;
                                    var targetUser = String.Empty;

                                    if (principalCache != null)
                                    {
                                        if (principalCache.State == MappedPrincipalCacheState.Found)
                                        {
                                            if (principalCache.PrincipalCache != null)
                                            {
                                                targetID = principalCache.PrincipalCache.ID;
                                                targetUser = principalCache.PrincipalCache.LoginName;

                                                // A blank login name falls back to the principal's
                                                // title. targetUser becomes TargetName in the
                                                // recorded user mapping.
                                                if (String.IsNullOrWhiteSpace(targetUser))
                                                {
                                                    targetUser = principalCache.PrincipalCache.Title;
                                                }
                                            }
                                        }
                                    }

                                    if (targetID != 0)
                                    {
                                        // Cleared by any role request that returns a non-success
                                        // status. It decides below whether the member is audited
                                        // as Success or left Faulted.
                                        var allRolesGranted = true;
                                        foreach (var roleDefinition in roleAssignment.RoleDefinitionBindings)
                                        {

                                            var targetRights = roleDefinition.Name;

                                            // The source role name is passed through the
                                            // permission mapping, and the exact result is then
                                            // matched against target role names with a
                                            // case-sensitive ==.
                                            targetRights = _storageClient.HasPermissionMapped(targetRights);

                                            var spRoleCache = roleDefinitions.FirstOrDefault(role => role.Name == targetRights);

                                            if (spRoleCache == null)
                                            {
                                                // With no exact match, the mapped value is read as a
                                                // comma-separated list; for example
                                                // "Read,,Contribute" gives two names, "Read" and
                                                // "Contribute". A value with no comma gives one
                                                // name, and an empty value gives none, so no request
                                                // is sent for that binding.
                                                var targetRightArray = targetRights.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);

                                                foreach (var targetRole in targetRightArray)
                                                {
                                                    // A throw for one split role is logged with that
                                                    // role's name, and the loop goes on to the next
                                                    // name.
                                                    try
                                                    {
                                                        // Each split name is looked up on its own; a found
                                                        // target role is granted by its target Id.
                                                        var spTargetRoleCache = roleDefinitions.FirstOrDefault(role1 => role1.Name == targetRole);

                                                        if (spTargetRoleCache != null)
                                                        {
                                                            using (var targetResponseMessage = await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format(Resources_Metadata.SetPermissions, targetPath, _listid, targetID, spTargetRoleCache.Id)).ConfigureAwait(false))
                                                            {
                                                                // Only a successful response updates the cached form
                                                                // digest. A failed status marks the member as not
                                                                // fully granted, so it is not audited as Success below.
                                                                if (targetResponseMessage.IsSuccessStatusCode)
                                                                {
                                                                    _storageClient.TargetContext.CacheFormDigestIfAvailable(targetResponseMessage);
                                                                }
                                                                else
                                                                    allRolesGranted = false;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            // A split name with no target role falls back to the
                                                            // Id of the source role definition binding, sent
                                                            // unchanged in the SetPermissions request.
                                                            using (var targetResponseMessage = await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format(Resources_Metadata.SetPermissions, targetPath, _listid, targetID, roleDefinition.Id)).ConfigureAwait(false))
                                                            {
                                                                if (targetResponseMessage.IsSuccessStatusCode)
                                                                {
                                                                    _storageClient.TargetContext.CacheFormDigestIfAvailable(targetResponseMessage);
                                                                }
                                                                else
                                                                    allRolesGranted = false;
                                                            }
                                                        }
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources_Logs.Category_Error, Resources_Logs.ExceptionMessageDetail, new string[] { string.Format(Resources_Migration.Validation_Migration_SetRoleAssignment_Error, targetRole, list.Title, targetPath), ex.Message });
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                // With an exact name match, a single SetPermissions
                                                // request grants the target role's Id.
                                                using (var targetResponseMessage = await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format(Resources_Metadata.SetPermissions, targetPath, _listid, targetID, spRoleCache.Id)).ConfigureAwait(false))
                                                {
                                                    if (targetResponseMessage.IsSuccessStatusCode)
                                                    {
                                                        _storageClient.TargetContext.CacheFormDigestIfAvailable(targetResponseMessage);
                                                    }
                                                    else
                                                        allRolesGranted = false;
                                                }
                                            }
                                        }


                                        // A rejected role request leaves the member Faulted; the
                                        // mapping is recorded and the member is audited as Success
                                        // only when every role request succeeded.
                                        if (!allRolesGranted)
                                        {
                                            // The return ends only this member's callback. The
                                            // finally below still sends its Faulted report, and no
                                            // user mapping or Success audit is written.
                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources_Logs.Category_Error, Resources_Logs.ExceptionMessage, new string[] { string.Format(Resources_Migration.Validation_Migration_SetRoleAssignment_Error, roleAssignment.Member.Title, list.Title, targetPath) });
                                            roleProgressReport.UploadState = CMPackageCloudUploadState.Faulted;
                                            return;
                                        }

                                        // The source-to-target principal pair is recorded for this
                                        // list before the Success audit entry is registered.
                                        await _storageClient.WriteTargetUsersAsync(new CMPackageCloudStorageClient.MappedUsers() { WebId = this.targetWeb.ID, ListId = new Guid(_listid), SourceId = roleAssignment.Member.Id, SourceName = roleAssignment.Member.LoginName, TargetId = targetID, TargetName = targetUser }).ConfigureAwait(false);

                                        await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation() { WebId = this.targetWeb.ID, ListId = new Guid(_listid), SourceUrl = _contextUrl, TargetUrl = targetWeb.Url, Action = Resources_Reports.Migration, Object = roleAssignment.Member.LoginName, Status = Resources_Reports.Success, Remarks = string.Format(Resources_Reports.Target_ListInfo, memberType), Category = Resources_Reports.ListLevelSecurity }).ConfigureAwait(false);

                                        LogService.Trace(() =>
                                            LogService.ActiveLogWriter.WriteLine("", Resources_Logs.Category_Trace, "Migration of View level security of the list {0} to {1} destination is successful.", new string[] { list.Title, targetPath })
                                        );

                                        // Only a member whose every role request returned success
                                        // reaches Completed at 100%.
                                        roleProgressReport.PercentageCompleted = 100;
                                        roleProgressReport.UploadState = CMPackageCloudUploadState.Completed;
                                    }
                                    else
                                    {
                                        // memberName here is the mapped title from the principal
                                        // lookup, not the source login name used in the audit
                                        // entry.
                                        unresolvedUsers.Add(memberName);

                                        await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation() { WebId = this.targetWeb.ID, ListId = new Guid(_listid), SourceUrl = _contextUrl, TargetUrl = targetWeb.Url, Action = Resources_Reports.Migration, Object = roleAssignment.Member.LoginName, Status = Resources_Logs.Warning, Remarks = string.Format(Resources_Reports.Target_ListInfo_Warning, memberType), Category = Resources_Reports.ListLevelSecurity }).ConfigureAwait(false);

                                        LogService.Trace(() =>
                                            LogService.ActiveLogWriter.WriteLine("", Resources_Logs.Category_Trace, "Translation is not available. Please check the target cache service for the translation of principal", new string[] { list.Title, targetPath })
                                        );

                                        // An unresolved member is reported Faulted at 0% and
                                        // audited as a Warning, and no SetPermissions request is
                                        // sent for it.
                                        roleProgressReport.UploadState = CMPackageCloudUploadState.Faulted;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A member-level exception is only logged, with the member
                                    // title, list title and target path. The report keeps whatever
                                    // state it had, and the next assignment is still processed.
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources_Logs.Category_Error, Resources_Logs.ExceptionMessage, new string[] { string.Format(Resources_Migration.Validation_Migration_SetRoleAssignment_Error, roleAssignment.Member.Title, list.Title, targetPath), ex.Message });
                                }
                            }
                            finally
                            {
                                // Runs on every path after the cancellation check, including the
                                // early return, so each processed member sends exactly one report.
                                _storageClient.ProgressReporter.Report(roleProgressReport);
                            }

                        }, _storageClient.Token).ConfigureAwait(false);

                        // The registry is committed once after enumeration, even if cancellation
                        // was hit partway through.
                        await _storageClient.CommitRegistryAsync().ConfigureAwait(false);

                        // For example, with two unresolved names "UserA" and "UserB", the
                        // formatted message holds them joined with Globalization.SPACE. With none,
                        // nothing is appended.
                        _remarks = _remarks + ((unresolvedUsers.Count > 0) ? String.Format(Resources_Migration.MigrateListPermission_UnresolvedUsers, String.Join(Globalization.SPACE, unresolvedUsers)) : "");

                        // A Cancelled state set inside the callback is kept, so an interrupted run
                        // is never reported as Completed.
                        if (progressReport.UploadState != CMPackageCloudUploadState.Cancelled)
                        {
                            progressReport.PercentageCompleted = 100;
                            progressReport.UploadState = CMPackageCloudUploadState.Completed;
                            progressReport.Status = Globalization.GENERATE_PING_SUCCESS;
                        }
                    }
                }
                else
                {
                    LogService.Trace(() =>
                        LogService.ActiveLogWriter.WriteLine(string.Empty, Resources_Logs.Category_Trace, "{0} does not have unique permission", new string[] { list.Title })
                    );

                    // Inheriting lists are audited as Information under list-level security. The
                    // list-level report is then sent still Preparing at 0%.
                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation() { WebId = this.targetWeb.ID, ListId = new Guid(_listid), SourceUrl = _contextUrl, TargetUrl = targetWeb.Url, Action = Resources_Reports.Migration, Object = list.Title, Status = Resources_Reports.Information, Remarks = Resources_Reports.ListLevelSecurity_InheritsPermission, Category = Resources_Reports.ListLevelSecurity }).ConfigureAwait(false);
                }
            }
            catch (Exception ex)
            {
                // Any failure outside the per-member handlers marks the whole list as Faulted and
                // appends a generic note to _remarks. The per-member reports already sent are
                // left as they are.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources_Logs.Category_Error, Resources_Logs.ExceptionMessage, new string[] { ex.Message });
                // The percentage is not reset, so a fault after the 25% report goes out Faulted at
                // 25%.
                progressReport.UploadState = CMPackageCloudUploadState.Faulted;
                _remarks = _remarks + Resources_Reports.ListLevelSecurity_ExceptionMessage;
            }
            finally
            {
                // Sends the list-level report exactly once per call, whichever branch ran or
                // failed.
                _storageClient.ProgressReporter.Report(progressReport);
            }
        }
    }
}
