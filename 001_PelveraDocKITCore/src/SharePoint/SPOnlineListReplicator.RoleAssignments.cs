/*
 * Replicates one source role assignment onto a target list. The source member is resolved, mapped
 * to a target principal, and each of its role bindings becomes a role-assignment request sent to
 * the target list through the REST helper. Cancellation is checked on the storage client before
 * any work, and the shared statistics report is updated and published for each assignment. A fresh
 * progress report is built for each resolved principal and published once mapping has been
 * attempted. Successful grants record the source-to-target user pair and a success audit entry,
 * while unmapped principals go into the caller's list and are audited separately.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;

using Pelvera.DocKIT.Core.Logging;
using System.Web;

using Pelvera.DocKIT.Utilities.XPlicaListManagement12;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json;


using System.IO;
using System.Net.Http;
using System.Net.Http.Headers;

using System.Collections.Concurrent;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Linq;

using Pelvera.DocKIT.Core.Azure;

using Microsoft.SharePoint.Client.Publishing;



using Microsoft.SharePoint.Client.Taxonomy;



using System.Threading.Tasks.Dataflow;
using Microsoft.Online.SharePoint.TenantAdministration;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// Returns without touching the target when the client cannot proceed, when the assignment
        /// is null or has no bindings, or when its member id matches no user in the list's context.
        /// The passed progressReport changes only on cancellation. Every later outcome is written
        /// to a separate report object that the finally block publishes. unresolvedUsers is
        /// appended to and never cleared, so one list can gather names across many calls.
        /// </summary>
        private async Task CopyRoleAssignmentAsync(
            RoleAssignment roleAssignment,
            List<string> unresolvedUsers,
            ISPListInfo list,
            string targetPath,
            CMPackageCloudUploadProgressReport progressReport)
        {
            // On cancellation the caller's report is reset to zero percent and marked Cancelled,
            // and nothing is sent to the progress reporter here.
            if (!_storageClient.CanProceed)
            {
                progressReport.PercentageCompleted = 0;
                progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                return;
            }
            if (roleAssignment == null || string.IsNullOrWhiteSpace(roleAssignment.RoleBindings))
            {
                return;
            }
            _storageClient._statisticsReport._statusMsg = string.Format(ata.jee(), roleAssignment.MemberId);
            // Interlocked keeps the shared entity count correct if several assignments are copied
            // concurrently.
            Interlocked.Increment(ref _storageClient._statisticsReport._entities);
            _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
            // The member must be present in the context's loaded Users collection; if it is
            // missing, an error is logged and the call ends before any report is built.
            var principal = list.Context.Users.FirstOrDefault(c => c.Id.Equals(roleAssignment.MemberId));
            if (principal == null)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.jbm(), roleAssignment.MemberId, ata.в());
                return;
            }

            // This report covers the permission object for this principal only. It starts as
            // Preparing at zero percent and is published in the finally block whatever the
            // outcome.
            var report = new CMPackageCloudUploadProgressReport();
            report.ActivityDate = DateTime.Now;
            report.ProjectName = _storageClient.Project.Name;
            report.UniqueID = new Guid(_listid);
            report.WebID = targetWeb.ID;
            report.BlobName = string.Format(ata.hna(), principal.Name, ata.jef());
            report.Path = _contextUrl;
            report.SourceIndex = 1;
            report.ObjectType = FileSystemObjectType.Permission;
            report.TargetPath = targetPath;
            report.EntityState = JobEntityState.Replicate;
            report.PercentageCompleted = 0;
            report.UploadState = CMPackageCloudUploadState.Preparing;

            try
            {
                // The target web's role definitions are awaited once and reused for every binding
                // of this principal.
                var roleDefinitions = await targetWeb.RoleDefinitions;
                // The mapping uses full mapping scope. memberName takes the mapped title or name,
                // which is what the later logs and the unresolved list show.
                var mapped = await _storageClient.TryGetMappedPrincipal(principal, targetWeb, targetPath, MappingScope.FullMapping);
                var memberName = mapped.MappedUserTitleOrName;

                // The action label defaults to the SharePoint group label and changes with the
                // principal type; any other principal type keeps the default. The label only feeds
                // the audit remarks.
                var logSPAction = ata.hxi();
                switch (principal.PrincipalType)
                {
                    case PrincipalType.SecurityGroup:
                        logSPAction = ata.jeg();
                        break;
                    case PrincipalType.SharePointGroup:
                        logSPAction = ata.hxi();
                        break;
                    case PrincipalType.User:
                        logSPAction = ata.jeh();
                        break;
                }
                // A target id of zero means no usable mapping. Only a Found state with a cached
                // principal supplies the id and name, and the name falls back from the login name
                // to the title when the login name is blank.
                var roleUserId = 0;
                var roleUserName = default(string);
                if (mapped != null && mapped.State == MappedPrincipalCacheState.Found && mapped.PrincipalCache != null)
                {
                    roleUserId = mapped.PrincipalCache.ID;
                    roleUserName = mapped.PrincipalCache.LoginName;
                    if (string.IsNullOrWhiteSpace(roleUserName))
                    {
                        roleUserName = mapped.PrincipalCache.Title;
                    }
                }

                // A nonzero target id takes the granting path; otherwise the member is recorded as
                // unresolved.
                if (roleUserId != 0)
                {
                    //
                    // Copy all the bindings
                    //
                    var roleBindings = XElement.Parse(roleAssignment.RoleBindings);
                    // The local function below captures this flag, so a refused response for any
                    // binding marks the whole principal as not fully granted.
                    var allBindingsGranted = true;
                    foreach (var roleBinding in roleBindings.Nodes())
                    {
                        // Each child node is cast to XElement, so the bindings XML is expected to
                        // hold only element children. Each element carries the rights-name
                        // attribute and a second attribute whose value can be sent in place of a
                        // target role id.
                        var roleBindingElm = (XElement) roleBinding;
                        // A refused binding request is logged and leaves the principal not fully granted.
                        void LogRefusedBinding(HttpResponseMessage refused)
                        {
                            allBindingsGranted = false;
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.jej(),
                                string.Format(ata.jek(),
                                    roleBindingElm.Attribute(ata.г()).Value,
                                    list.Title,
                                    targetPath),
                                refused.StatusCode.ToString());
                        }
                        try
                        {
                            // The rights name first passes through the permission mapping, so a
                            // source name may be replaced by a target name before the
                            // case-insensitive lookup.
                            var targetRights = roleBindingElm.Attribute(ata.г()).Value;
                            targetRights = _storageClient.HasPermissionMapped(targetRights);

                            var targetRole = roleDefinitions.FirstOrDefault(
                                c => c.Name.Equals(targetRights, StringComparison.InvariantCultureIgnoreCase));
                            // Example: if the mapped value is "Read,Contribute" and no target role
                            // has that whole name, it is split into "Read" and "Contribute". Each
                            // piece is then looked up and granted separately, and empty pieces are
                            // dropped.
                            if (targetRole == null)
                            {
                                //
                                // Now, we could have a combinations of roles in the target rights.
                                //
                                var rights = targetRights.Split(
                                    new[] {','},
                                    StringSplitOptions.RemoveEmptyEntries);
                                foreach (var right in rights)
                                {
                                    var targetSpecialRole = roleDefinitions.FirstOrDefault(
                                        c => c.Name.Equals(right, StringComparison.InvariantCultureIgnoreCase));
                                    // A piece with no matching target role still produces a
                                    // request, which uses the binding's second attribute value
                                    // instead of a target role id.
                                    if (targetSpecialRole == null)
                                    {
                                        using (var response = await RestApiHelper.CreateContentRequestAsync(string.Empty,
                                            string.Format(ata.jei(),
                                                targetPath,
                                                _listid,
                                                roleUserId,
                                                roleBindingElm.Attribute(ata.ф()).Value
                                            )))
                                        {
                                            // A successful response can carry a fresh form digest,
                                            // which is cached so later POSTs can reuse it; failed
                                            // responses are logged and mark the principal as not
                                            // fully granted.
                                            if (response.IsSuccessStatusCode)
                                            {
                                                _storageClient.TargetContext.CacheFormDigestIfAvailable(response);
                                            }
                                            else
                                            {
                                                LogRefusedBinding(response);
                                            }
                                        }
                                        // continue moves on to the next piece, skipping the
                                        // request below that needs targetSpecialRole.
                                        continue;
                                    }

                                    using (var response = await RestApiHelper.CreateContentRequestAsync(string.Empty,
                                        string.Format(ata.jei(), 
                                            targetPath,
                                            _listid,
                                            roleUserId,
                                            targetSpecialRole.Id
                                        )))
                                    {
                                        if (response.IsSuccessStatusCode)
                                        {
                                            _storageClient.TargetContext.CacheFormDigestIfAvailable(response);
                                        }
                                        else
                                        {
                                            LogRefusedBinding(response);
                                        }
                                    }
                                }
                                // Once all pieces are sent the binding is finished, and continue
                                // skips the single-role request below.
                                continue;
                            }

                            // In the direct case the whole mapped name matched one target role, so
                            // a single request grants that role's id.
                            using (var response = await RestApiHelper.CreateContentRequestAsync(string.Empty,
                                string.Format(ata.jei(),
                                    targetPath,
                                    _listid,
                                    roleUserId,
                                    targetRole.Id
                                )))
                            {
                                if (response.IsSuccessStatusCode)
                                {
                                    _storageClient.TargetContext.CacheFormDigestIfAvailable(response);
                                }
                                else
                                {
                                    LogRefusedBinding(response);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // An exception here is logged and the loop goes on to the next
                            // binding. Unlike a refused response, it leaves allBindingsGranted
                            // unchanged, so it does not by itself fault the principal.
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.jej(),
                                string.Format(ata.jek(),
                                    roleBindingElm.Attribute(ata.г()).Value,
                                    list.Title,
                                    targetPath),
                                ex.Message);
                        }
                    }

                    // A rejected binding request leaves the principal Faulted; the user mapping and
                    // the success audit entry are written only when every request succeeded.
                    if (!allBindingsGranted)
                    {
                        // Returning here still runs the finally block, so the Faulted report is
                        // published.
                        report.UploadState = CMPackageCloudUploadState.Faulted;
                        return;
                    }

                    // int.Parse needs the source principal id to be a decimal integer string. A
                    // non-numeric id throws and lands in the outer catch, leaving the report in
                    // Preparing.
                    await _storageClient.WriteTargetUsersAsync(new CMPackageCloudStorageClient.MappedUsers()
                    {
                        ListId = new Guid(_listid),
                        SourceId = int.Parse(principal.Id),
                        SourceName = principal.LoginName,
                        TargetId = roleUserId,
                        TargetName = roleUserName
                    });

                    // The success entry shares its action and category with the unresolved case
                    // but has a different status, and its remarks include the action label.
                    await _storageClient._replicatorAudit.RegisterAsync(
                        new CMPackageCloudStorageClient.AuditInformation()
                        {
                            WebId = targetWeb.ID,
                            ListId = new Guid(_listid),
                            SourceUrl = _contextUrl,
                            TargetUrl = targetListUrl,
                            Action = ata.jel(),
                            Object = principal.LoginName,
                            Status = ata.hmp(),
                            Remarks = string.Format(ata.jem(), logSPAction),
                            Category = ata.hmq()
                        });

                    // The message is built inside a delegate passed to LogService.Trace, so its
                    // formatting is left to that call.
                    LogService.Trace(() =>
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, ata.hki(), ata.jcv(),
                            list.Url,
                            targetPath,
                            string.Format(ata.lop(), memberName));
                    });

                    // This is the only path that sets Completed, and the only one where
                    // PercentageCompleted leaves zero.
                    report.PercentageCompleted = 100;
                    report.UploadState = CMPackageCloudUploadState.Completed;
                }
                else
                {
                    // The name added comes from the mapping result rather than from the source
                    // login name.
                    unresolvedUsers.Add(memberName);

                    await _storageClient._replicatorAudit.RegisterAsync(
                        new CMPackageCloudStorageClient.AuditInformation()
                        {
                            WebId = targetWeb.ID,
                            ListId = new Guid(_listid),
                            SourceUrl = _contextUrl,
                            TargetUrl = targetListUrl,
                            Action = ata.jel(),
                            Object = principal.LoginName,
                            Status = ata.ύ(),
                            Remarks = string.Format(ata.jen(), logSPAction),
                            Category = ata.hmq()
                        });

                    LogService.Trace(() =>
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.jcv(),
                            list.Url,
                            targetPath,
                            string.Format(ata.loo(), memberName));
                    });

                    // The state is Faulted at zero percent because no grant request was sent for
                    // this principal.
                    report.UploadState = CMPackageCloudUploadState.Faulted;
                }
            }
            catch (Exception ex)
            {
                // Failures in mapping, XML parsing, user recording or auditing land here and are
                // only logged. The report keeps the last state it reached, often Preparing, before
                // the finally block publishes it.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.jbm(),
                    ata.igc(),
                    string.Format(ata.jek(),
                        principal.Name,
                        list.Title,
                        targetPath),
                    ex.Message);
            }
            finally
            {
                // This runs for every outcome after the principal was found, so each resolved
                // principal produces exactly one progress entry.
                _storageClient.ProgressReporter.Report(report);
            }
        }
    }
}
