/*
 * Copies a source web's permission setup onto a target SharePoint Online web as part of the
 * partial replicator class. ReplicateSitePermission adds to the target web every source permission
 * level whose ID it lacks, handing each one to AddRoleDefinition. ReplicateSubsites replicates
 * role assignments. When the source web has unique permissions, it breaks inheritance on the
 * target through the REST API. It then visits each source role assignment, maps its member to a
 * target principal and assigns permissions by user or group. Progress goes to the storage client's
 * ProgressReporter as one web-level report plus one report per role assignment.
 */
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client.WorkflowServices;
using Newtonsoft.Json;
using System;
using System.Diagnostics;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;
using WorkflowServicesManager = Microsoft.SharePoint.Client.WorkflowServices.WorkflowServicesManager;
using FileSystemObjectType = Pelvera.DocKIT.Core.Azure.FileSystemObjectType;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>
        /// Matching is by role definition ID only, so a source level whose ID is absent on the
        /// target is passed to AddRoleDefinition even if the target has a level of the same name.
        /// </summary>
        private async Task ReplicateSitePermission(SPWebInfo web, string targetPath)
        {
            var progressReport = new CMPackageCloudUploadProgressReport
            {
                ActivityDate = DateTime.Now,
                ProjectName = _storageClient.Project.Name,
                UniqueID = new Guid(_newWebEntityValue),
                WebID = new Guid(_newWebEntityValue),
                BlobName = String.Format(DisplayText.ProgressReportUrlStructure, web.Title, DisplayText.ProgressReportWebPermission),
                Path = web.Url,
                SourceIndex = 1,
                ObjectType = FileSystemObjectType.Permission,
                TargetPath = targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };
            var targetWeb = await SPOnlineClaimsContext.CurrentContext.GetWebAsync(targetPath);
            // Awaited before the loop so that web.PermissionLevel is loaded when it is enumerated.
            await web.GetPermissionLevelAsync();
            // The target's role definitions are read once. Levels added during the loop are not
            // added to this snapshot, so each comparison runs against the target's state before
            // the loop began.
            var assignedPermission = await targetWeb.RoleDefinitions;

            var errorMesage = string.Empty;

            foreach (var permissionLevel in web.PermissionLevel)
            {
                try
                {
                    // Example: the source has levels with IDs 5 and 7 and the target already has
                    // ID 5, so only level 7 is added.
                    if (assignedPermission.Where(x => x.Id == permissionLevel.ID).ToList().Count == 0)
                    {
                        AddRoleDefinition(targetWeb, permissionLevel, ref errorMesage);
                    }
                }
                catch (Exception ex)
                {
                    // A failure on one level is logged with that level's name, and the loop goes
                    // on to the next level.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorMessage.ErrorCategory_Replication, ErrorMessage.ErrorCode_Replication_Site, DisplayText.ErrorMessageSiteCreateRole + permissionLevel.Name, ex.Message);
                }
            }
        }

        private async Task ReplicateSubsites(SPWebInfo web, string targetPath)
        {
            // Web-level report for the whole assignment run. Unlike the per-assignment reports, it
            // gets a fresh UniqueID. The finally block reports it on every exit path, including
            // the early returns below.
            var progressReport1 = new CMPackageCloudUploadProgressReport
            {
                ActivityDate = DateTime.Now,
                ProjectName = _storageClient.Project.Name,
                UniqueID = Guid.NewGuid(),
                WebID = new Guid(_newWebEntityValue),
                BlobName = String.Format(DisplayText.ProgressReportUrlStructure, web.Title, DisplayText.ProgressReportItemPermission),
                Path = web.Url,
                SourceIndex = 1,
                ObjectType = FileSystemObjectType.Permission,
                TargetPath = targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };

            try
            {
                // A source web that inherits its permissions has nothing of its own to copy. The
                // check is audited as skipped, the report is marked Ignored and the method returns
                // before touching the target.
                if (!web.HasUniquePermission)
                {
                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, ErrorMessage.ErrorCategory_Replication, ErrorMessage.ErrorCode_Replication_SiteService, web.Url, targetPath, ErrorMessage.ErrorCode_Replication_SiteCheckError_1));

                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
                    {
                        WebId = new Guid(_newWebEntityValue),
                        ListId = Guid.Empty,
                        SourceUrl = web.Url,
                        TargetUrl = targetPath,
                        Action = DisplayText.ReplicationActionCheck,
                        Object = web.Title,
                        Status = DisplayText.ReplicationStatusSkipped,
                        Remarks = DisplayText.ReplicationSiteSourceNotFoundRemark,
                        Category = DisplayText.AuditColumnSite
                    });

                    progressReport1.UploadState = CMPackageCloudUploadState.Ignored;
                    progressReport1.Status = DisplayText.ReplicationSiteSourceNotFoundRemark;
                    _storageClient.ProgressReporter.Report(progressReport1);
                    return;
                }

                // Cancellation is checked before any change is made to the target. The Cancelled
                // state set here is reported by the finally block.
                if (!_storageClient.CanProceed)
                {
                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID,
                        ErrorMessage.ErrorCategory_Replication,
                        ErrorMessage.ErrorCode_Replication_SiteService,
                        web.Url,
                        targetPath,
                        ErrorMessage.ErrorCode_Replication_SiteCheckError_2));
                    progressReport1.PercentageCompleted = 0;
                    progressReport1.UploadState = CMPackageCloudUploadState.Cancelled;
                    return;
                }

                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID,
                    ErrorMessage.ErrorCategory_Replication,
                    ErrorMessage.ErrorCode_Replication_SitePermission,
                    ErrorMessage.ErrorCode_Replication_SitePermission_2,
                    web.Url));

                // copyRoleAssignments=false stops the target from keeping its parent's
                // assignments, and clearSubscopes=true resets unique permissions on child objects.
                // The target therefore starts with no assignments before the source ones are
                // added.
                using (var response = await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format("{0}/_api/Web/BreakRoleInheritance(copyRoleAssignments=false,clearSubscopes=true)", targetPath)))
                {
                    // A failed break is only logged. The method still goes on to assign roles,
                    // which then land on whatever permission scope the target has.
                    if (response.IsSuccessStatusCode)
                    {
                        LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID,
                            ErrorMessage.ErrorCategory_Replication,
                            ErrorMessage.ErrorCode_Replication_SiteService,
                            "Site break role inheritance success.",
                            web.Url));
                        // The successful response is handed to the target context so it can cache
                        // a form digest for later requests.
                        _storageClient.TargetContext.CacheFormDigestIfAvailable(response);

                    }
                    else
                    {
                        LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID,
                            ErrorMessage.ErrorCategory_Replication,
                            ErrorMessage.ErrorCode_Replication_SiteService,
                            "Site break role inheritance failed.",
                            web.Url));
                    }
                }

                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID,
                    ErrorMessage.ErrorCategory_Replication,
                    ErrorMessage.ErrorCode_Replication_SiteService,
                    ErrorMessage.ErrorCode_Replication_SitePermission_4,
                    web.Url));
                // 25 percent marks that the inheritance step is done and the per-assignment phase
                // is starting.
                progressReport1.PercentageCompleted = 25;
                progressReport1.UploadState = CMPackageCloudUploadState.InProgress;
                progressReport1.Status = DisplayText.ReplicationStatusInProgress;
                _storageClient.ProgressReporter.Report(progressReport1);
                var targetWeb = await SPOnlineClaimsContext.CurrentContext.GetWebAsync(targetPath);
                // The callback runs once per source role assignment, and the storage client's
                // cancellation token is passed along.
                await web.GetRoleAssignmentsUsingCsomAsync(async (roleAssignment) =>
                {
                    MappedPrincipalCache mappedPrincipal = null;

                    // Cancellation is checked again for each assignment. Setting the web-level
                    // report to Cancelled is what stops the block after the loop from overwriting
                    // it with Completed. The return leaves only this callback.
                    if (!_storageClient.CanProceed)
                    {
                        progressReport1.PercentageCompleted = 0;
                        progressReport1.UploadState = CMPackageCloudUploadState.Cancelled;
                        return;
                    }
                    // Counts the assignment as one processed entity with an atomic increment, then
                    // reports the shared statistics object.
                    System.Threading.Interlocked.Increment(ref this._storageClient._statisticsReport._entities);
                    this._storageClient.StatisticsReporter.Report(this._storageClient._statisticsReport);
                    var progressReport = new CMPackageCloudUploadProgressReport
                    {
                        ActivityDate = DateTime.Now,
                        ProjectName = _storageClient.Project.Name,
                        UniqueID = new Guid(_newWebEntityValue),
                        WebID = new Guid(_newWebEntityValue),
                        BlobName = String.Format(DisplayText.ProgressReportUrlStructure, roleAssignment.Member.Title, DisplayText.ProgressReportRoleAssignments),
                        Path = web.Url,
                        SourceIndex = 1,
                        ObjectType = FileSystemObjectType.Permission,
                        TargetPath = targetPath,
                        EntityState = JobEntityState.Replicate,
                        PercentageCompleted = 0,
                        UploadState = CMPackageCloudUploadState.Preparing
                    };
                    try
                    {
                        // The source member is resolved to a target principal with full mapping
                        // scope before any permission is assigned. The result goes to both
                        // assignment paths.
                        mappedPrincipal = await _storageClient.TryGetMappedPrincipal(roleAssignment.Member, targetWeb, targetPath, MappingScope.FullMapping);

                        bool isSuccesful = false;
                        // This is an exact runtime type comparison. A member whose type is neither
                        // exactly User nor exactly Group takes neither branch, leaves isSuccesful
                        // false and ends up Faulted.
                        if (roleAssignment.Member.GetType() == typeof(User))
                        {
                            isSuccesful = await SetUniquePermissionUsingTargetAgent(web, roleAssignment, targetPath, targetWeb, mappedPrincipal);
                        }
                        else if (roleAssignment.Member.GetType() == typeof(Group))
                        {
                            isSuccesful = await AssignPermissionToPrincipal(roleAssignment, mappedPrincipal, targetPath, web, targetWeb);
                        }
                        // Each assignment is scored on its own: 100 percent and Completed on
                        // success, otherwise Faulted with its percentage left at 0.
                        if (isSuccesful)
                        {
                            progressReport.PercentageCompleted = 100;
                            progressReport.UploadState = CMPackageCloudUploadState.Completed;
                        }
                        else
                        {
                            progressReport.UploadState = CMPackageCloudUploadState.Faulted;
                        }
                        mappedPrincipal = null;
                    }
                    catch (Exception ex)
                    {
                        // An exception faults only this assignment, and the remaining assignments
                        // are still processed. The finally block always reports this assignment's
                        // report.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorMessage.ErrorCategory_Replication, ErrorMessage.ErrorCode_Replication_Site, DisplayText.ErrorMessageSiteCreateRoleAssignment + roleAssignment.Member.Title, ex.Message);
                        progressReport.UploadState = CMPackageCloudUploadState.Faulted;
                    }
                    finally
                    {
                        _storageClient.ProgressReporter.Report(progressReport);
                    }
                }, _storageClient.Token);
                // The run ends Completed at 100 percent unless some callback marked it Cancelled.
                // Faulted assignments do not change the web-level state.
                if (progressReport1.UploadState != CMPackageCloudUploadState.Cancelled)
                {
                    progressReport1.PercentageCompleted = 100;
                    progressReport1.UploadState = CMPackageCloudUploadState.Completed;
                    progressReport1.Status = DisplayText.ReplicationStatusReplicated;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ErrorMessage.ErrorCategory_Replication, ErrorMessage.ErrorCode_Replication_Site, ex.Message);
            }
            finally
            {
                _storageClient.ProgressReporter.Report(progressReport1);
            }
        }

    }
}
