/*
 * Replicates a source list's unique permissions onto a target list and reports progress through
 * one shared report object. If the list has no unique permissions, the code records an audit entry
 * and stops. Otherwise it issues a REST request for the target list and copies each role
 * assignment through CopyRoleAssignmentAsync. It then commits the registry and appends any
 * unmapped principals to _remarks. The report is passed into the copy step and is sent again in
 * finally, whatever the outcome.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;

/// <summary>
/// Represents the replication service for SPO lists and libraries.
/// </summary>
namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Represents the SPO list replicator.
    /// </summary>
    public partial class SPOnlineListReplicator
    {
        #region Private members

        /// <summary>
        /// Failures are caught here, logged, and marked on the report and in _remarks rather than
        /// thrown, so callers see them only through those two channels.
        /// </summary>
        private async Task CreateList(ISPListInfo list, string targetPath)
        {
            #region Progress Reporting
            // The report is built before the try block so the finally block can always send it; on
            // the early-skip path it goes out unchanged, at Preparing and 0 percent.
            var progressReport = new CMPackageCloudUploadProgressReport
            {
                ActivityDate = DateTime.Now,
                ProjectName = this._storageClient.Project.Name,
                UniqueID = Guid.NewGuid(),
                WebID = this.targetWeb.ID,
                BlobName = string.Format(Labels.PCLoMJODMToFGbeIbDJAAlIL, list.Title, Labels.PCLoMJbbFmHvdAyNnBAIq),
                Path = _contextUrl,
                SourceIndex = 1,
                ObjectType = FileSystemObjectType.Permission,
                TargetPath = targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };
            #endregion

            try
            {
                // If source list does not contain unique permission to replicate permission, skip the process
                if (!list.HasUniquePermission)
                {
                    Core.Logging.LogService.Trace(() => "List {0} does not contain unique permission to replicate...".LogService_ActiveLogWriter_WriteLine(Labels.PCLoMJbZTHw, Labels.PCLoMJOdTFbGBUUZfFeIioJ, new string[] { list.Title }));

                    // The audit entry records the skip. new Guid(this._listid) throws
                    // FormatException when _listid is not a GUID string, and the catch block then
                    // turns that into a Faulted report.
                    await this._storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
                    {
                        WebId = this.targetWeb.ID,
                        ListId = new Guid(this._listid),
                        SourceUrl = this._contextUrl,
                        TargetUrl = this.targetWeb.Url,
                        Action = Labels.PCLoMJOMNXyNsahOaGHObApIE,
                        Object = list.Title,
                        Status = Labels.PCLoMJMxoFpPpegLeBVREmYOl,
                        Remarks = Labels.PCLoMJOyUBNrHIx,
                        Category = Labels.PCLoMHCwMqULeRXUgdTNbA
                    });
                    // Returning inside try still runs finally, so the untouched report is still
                    // sent.
                    return;
                }

                // If the service is aborted or cancelled..
                if (!this._storageClient.CanProceed)
                {
                    // On cancellation no target request is made; only the state changes, and
                    // finally sends it.
                    Core.Logging.LogService.Trace(() => "Permission replicator has been cancelled by the user.".LogService_ActiveLogWriter_WriteLine(Labels.PCLoMJbZTHw, Labels.PCLoMJOdTFbGBUUZfFeIioJ));
                    progressReport.PercentageCompleted = 0;
                    progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                }
                else
                {
                    // If the service is still going on..
                    // First create the list again..
                    var unresolvedUsers = new List<string>();
                    // The request has an empty body; its target is built from targetPath and
                    // _listid.
                    await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format(Labels.PCLoMJPHrHLgDxgoFNFJVaPJyQmygWrQkiCeKdaYnyAE, targetPath, this._listid));
                    Core.Logging.LogService.Trace(() => "List {0} has been created successfully..".LogService_ActiveLogWriter_WriteLine(Labels.PCLoMJbZTHw, Labels.PCLoMJOdTFbGBUUZfFeIioJ, new string[] { list.Title }));

                    #region Progress Reporting
                    // After the list request succeeds, progress is set to 25 percent and sent at
                    // once, before any role assignment is copied.
                    progressReport.PercentageCompleted = 25;
                    progressReport.UploadState = CMPackageCloudUploadState.InProgress;
                    progressReport.Status = Labels.PCLoMJPHrHLgDxgoFNFGeGmMJECCBqTOycDYtVXwWz;
                    this._storageClient.ProgressReporter.Report(progressReport);
                    #endregion

                    // now replicate the permission the list..
                    await list.GetListRoleAssignmentsUsingAgentAsync(async obj =>
                    {
                        // Each source role assignment is granted to its mapped principal on the
                        // target list; principals that cannot be mapped are collected.
                        await CopyRoleAssignmentAsync(obj, unresolvedUsers, list, targetPath, progressReport);
                    }, this._storageClient.Token);

                    // This commit runs once, after every role assignment callback has finished,
                    // and not once per assignment.
                    await this._storageClient.CommitRegistryAsync(null);

                    // The principals that could not be mapped are named in the list's remarks.
                    this._remarks += (unresolvedUsers.Count > 0) ? string.Format(Labels.PCLoMJKheQBEADUhCbAYbHVeaNEJ, string.Join(Labels.PCLoMJbWBgDUV, unresolvedUsers)) : "";

                    #region Progress Reporting
                    // progressReport is passed by reference into CopyRoleAssignmentAsync, so its
                    // state may change during copying. A Cancelled state is kept and not
                    // overwritten with Completed.
                    if (progressReport.UploadState != CMPackageCloudUploadState.Cancelled)
                    {
                        progressReport.PercentageCompleted = 100;
                        progressReport.UploadState = CMPackageCloudUploadState.Completed;
                        progressReport.Status = Labels.PCLoMJPHrHLgDxgoFNFGinyQDAIyBBqMHpw;
                    }
                    #endregion
                }
            }
            catch (Exception exception)
            {
                // Log the exception and continue..
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Labels.PCLoMJKsUPDaRpkBOiPOucVMYOe, Labels.PCLoMJezqMX, new string[] { exception.Message });
                // PercentageCompleted is left at whatever it last reached, for example 25 if the
                // failure came while copying assignments.
                progressReport.UploadState = CMPackageCloudUploadState.Faulted;
                this._remarks += Labels.PCLoMJhLAenUhpfuZENOPrRoGHtRCaJwMCIWfe;
            }
            finally
            {
                // On the normal path this is the second send, after the 25 percent one; on skip,
                // cancel or fault it is the only send.
                this._storageClient.ProgressReporter.Report(progressReport);
            }
        }

        #endregion
    }
}
