/*
 * Copies a source web's role assignments onto a target web and records progress, statistics and
 * audit entries through the shared _storageClient. ReplicateWebPermissions stops early when the
 * source web inherits its permissions or the run is cancelled. Otherwise it primes a form digest
 * with a REST call and loads the target web once. It then lets GetRoleAssignmentsUsingAgentAsync
 * drive a callback that maps each assignment's principal and applies it through one of two
 * helpers. SetUniquePermissionUsingTargetAgent handles a single role assignment whose principal
 * mapping is already resolved: it audits the assignment and applies its role definitions only when
 * a mapped principal exists.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WebParts;
using Microsoft.SharePoint.Client.Publishing.Navigation;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client.UserProfiles;
using Microsoft.SharePoint.Client.Utilities;
using System.Collections.Concurrent;
using System.Data;
using System.Dynamic;
using System.IO;
using System.Net.Http;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Xml.XPath;
using Newtonsoft.Json.Linq;
using Pelvera.DocKIT.Utilities;
using FileSystemObjectType = Pelvera.DocKIT.Core.Azure.FileSystemObjectType;
using System.Windows;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;
using System.Web;
using Newtonsoft.Json;
using System.Net.Http.Headers;
using System.Data.Common;
using System.Data.SqlClient;
using Pelvera.DocKIT.Core.Azure;
using System.Diagnostics;
using Pelvera.DocKIT.UX;
using System.Windows.Controls;
using System.Windows.Media.Media3D;
using static Pelvera.DocKIT.Core.Azure.CMPackageCloudStorageClient;
using System.Security.Policy;
using System.Diagnostics.Contracts;
namespace Pelvera.DocKIT.Core.SharePoint
{
    ///This class deals with all replicating scenarios in SP Online Environment
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>
        /// This method replicates the Web Permissions of the Source Web from SharePoint Core to the Target
        /// </summary>
        /// <param name="web"></param>
        /// <param name="targetPath"></param>
        /// <returns></returns>
        public async Task ReplicateWebPermissions(SPWebInfo web, string targetPath)
        {
            // The outer report describes the whole web and gets a fresh UniqueID per call, while
            // WebID comes from _newWebEntityValue. This object sits before the try, so a
            // _newWebEntityValue that new Guid cannot parse throws straight to the caller, with no
            // report sent.
            var progressReport = new CMPackageCloudUploadProgressReport()
            {
                ActivityDate = DateTime.Now,
                ProjectName = _storageClient.Project.Name,
                UniqueID = Guid.NewGuid(),
                WebID = new Guid(_newWebEntityValue),
                BlobName = string.Format(UX.View.ata.hna(), web.Title, UX.View.ata.lgp()),
                Path = web.Url,
                SourceIndex = 1,
                ObjectType = FileSystemObjectType.Permission,
                TargetPath = targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing,
            };
            try
            {
                // A web that inherits its permissions has nothing of its own to copy. It is
                // audited and reported as Ignored. Because the return runs inside the try, the
                // finally at the end reports the same object a second time.
                if (!web.HasUniquePermission)
                {
                    LogService.Trace(() => $"- {web.Url} existing permission is garded.");

                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                    {
                        WebId = new System.Guid(_newWebEntityValue),
                        ListId = System.Guid.Empty,
                        SourceUrl = web.Url,
                        TargetUrl = targetPath,
                        Action = UX.View.ata.lfx(),
                        Object = web.Title,
                        Status = UX.View.ata.jbx(),
                        Remarks = UX.View.ata.lgq(),
                        Category = UX.View.ata.hnw()
                    });

                    progressReport.UploadState = CMPackageCloudUploadState.Ignored;
                    progressReport.Status = UX.View.ata.lgq();
                    _storageClient.ProgressReporter.Report(progressReport);

                    return;
                }

                // No report is sent here; the finally block publishes the Cancelled state with 0
                // percent on the way out.
                if (!_storageClient.CanProceed)
                {
                    LogService.Trace(() => $"- {web.Url} Copying permission(s) cancelled.");

                    progressReport.PercentageCompleted = 0;
                    progressReport.UploadState = CMPackageCloudUploadState.Cancelled;

                    return;
                }

                #region Added to fix access denied ISSUE

                LogService.Trace(() => $"- {web.Url} REST API - Initialize Request Digest with empty value.");
                // The form digest cached from this response goes onto TargetContext for later REST
                // writes. A failed status is only traced, and the method continues without the
                // digest.
                using (var responseMessage = await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format(UX.View.ata.lgr(), targetPath)))
                {
                    if (responseMessage.IsSuccessStatusCode)
                    {
                        LogService.Trace(() => $"- {web.Url} REST API - Caching Form Digest from response headers.");
                        _storageClient.TargetContext.CacheFormDigestIfAvailable(responseMessage);
                    }
                    else
                    {
                        LogService.Trace(() => $"- {web.Url} REST API - Problem in caching Form Digest from response headers.");
                    }
                }
                #endregion

                LogService.Trace(() => $"- {web.Url} Copying permission(s).");

                // A 25 percent InProgress report is published before any role assignment is read,
                // so observers see activity while the target web loads.
                progressReport.PercentageCompleted = 25;
                progressReport.UploadState = CMPackageCloudUploadState.InProgress;
                progressReport.Status = ata.lgs();
                _storageClient.ProgressReporter.Report(progressReport);

                // The target web is fetched once here and shared by every callback invocation
                // below, rather than loaded per assignment.
                var targetWeb = await SPOnlineClaimsContext.CurrentContext.GetWebAsync(targetPath);

                await web.GetRoleAssignmentsUsingAgentAsync(
                    async (roleAssignment) =>
                    {
                        // The callback runs once per role assignment, so cancellation is checked
                        // on every call. It only marks the shared outer report as Cancelled and
                        // skips this assignment; the outer report keeps that state once the
                        // enumeration returns.
                        if (!_storageClient.CanProceed)
                        {
                            progressReport.PercentageCompleted = 0;
                            progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                            return;
                        }

                        // Null assignments and assignments with no role definition bindings are
                        // skipped before counting, so they add nothing to the entity statistics
                        // and produce no inner report.
                        if (roleAssignment == null || roleAssignment.RoleDefinitionBindings.Count == 0)
                            return;

                        // Increment the count of processed entities
                        Interlocked.Increment(ref _storageClient._statisticsReport._entities);
                        _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

                        // The member is resolved against the source context's user list by Id. A
                        // member that is not in that list is logged and skipped after it has
                        // already been counted as an entity, and no inner report is sent for it.
                        var user = web.Context.Users.FirstOrDefault(c => c.Id == roleAssignment.Member.Id);

                        if (user == null)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, UX.View.ata.jbl(), UX.View.ata.jbm(), new string[] { roleAssignment.Member.Id, UX.View.ata.в() });

                            return;
                        }

                        // Each resolved member gets its own report. Unlike the outer report, its
                        // UniqueID is the same web Guid as WebID, so every inner report for this
                        // web carries an identical UniqueID.
                        var innerProgressReport = new CMPackageCloudUploadProgressReport()
                        {
                            ActivityDate = DateTime.Now,
                            ProjectName = _storageClient.Project.Name,
                            UniqueID = new System.Guid(_newWebEntityValue),
                            WebID = new System.Guid(_newWebEntityValue),
                            BlobName = string.Format(UX.View.ata.hna(), user.Name, UX.View.ata.jbn()),
                            Path = web.Url,
                            SourceIndex = 1,
                            ObjectType = FileSystemObjectType.Permission,
                            TargetPath = targetPath,
                            EntityState = JobEntityState.Replicate,
                            PercentageCompleted = 0,
                            UploadState = CMPackageCloudUploadState.Preparing
                        };

                        var isMapped = false;

                        try
                        {
                            // The mapping is looked up with FullMapping against the preloaded
                            // target web. The result is handed unchanged to whichever assignment
                            // helper the principal type selects below.
                            var userPrincipalCache = await _storageClient.TryGetMappedPrincipal(user, targetWeb, targetPath, MappingScope.FullMapping);

                            // Only users, security groups and SharePoint groups are mapped.
                            // Any other principal type leaves isMapped false, so its report ends
                            // as Faulted.
                            if (user.PrincipalType == Pelvera.DocKIT.Utilities.PrincipalType.User || user.PrincipalType == Pelvera.DocKIT.Utilities.PrincipalType.SecurityGroup)
                            {
                                // Users and security groups are applied through the HTTP client
                                // helper. Its boolean result becomes the report outcome: true
                                // marks the report Completed at 100, and false marks it Faulted.
                                isMapped = await this.AssignPermissionToPrincipalUsingHTTPClient(roleAssignment, targetPath, userPrincipalCache, web, targetWeb);
                            }
                            else if (user.PrincipalType == Pelvera.DocKIT.Utilities.PrincipalType.SharePointGroup)
                            {
                                // SharePoint groups take the REST helper instead; its boolean
                                // result decides the outcome in the same way.
                                isMapped = await this.SetPermissionsByPrincipalRESTAsync(roleAssignment, userPrincipalCache, targetPath, web, targetWeb);
                            }

                            if (isMapped)
                            {
                                innerProgressReport.PercentageCompleted = 100;
                                innerProgressReport.UploadState = CMPackageCloudUploadState.Completed;
                            }
                            else
                            {
                                innerProgressReport.UploadState = CMPackageCloudUploadState.Faulted;
                            }

                            userPrincipalCache = null;
                        }
                        catch (Exception ex)
                        {
                            // An exception from mapping or assignment is logged with the user's
                            // name and marks only this assignment Faulted. The enumeration
                            // continues with the next assignment.
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, UX.View.ata.jbl(), UX.View.ata.jbo(), new string[] { ata.jbp() + user.Name, ex.Message });
                            innerProgressReport.UploadState = CMPackageCloudUploadState.Faulted;
                        }
                        finally
                        {
                            // Every assignment that got past the user lookup publishes exactly one
                            // inner report, whether it ended Completed, Faulted or still
                            // Preparing.
                            _storageClient.ProgressReporter.Report(innerProgressReport);
                        }
                    }, _storageClient.Token);

                // Completed is set once enumeration returns, even when individual assignments
                // faulted, unless cancellation was hit inside the callback.
                if (progressReport.UploadState != CMPackageCloudUploadState.Cancelled)
                {
                    progressReport.PercentageCompleted = 100;
                    progressReport.UploadState = CMPackageCloudUploadState.Completed;
                    progressReport.Status = UX.View.ata.lgt();
                }
            }
            catch (Exception ex)
            {
                // Any exception escaping the steps above is logged and swallowed, so the caller's
                // task completes normally. The outer report keeps whatever state it had reached,
                // for example 25 percent InProgress, when the finally publishes it.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UX.View.ata.jbl(), UX.View.ata.jbo(), new string[] { ex.Message });
            }
            finally
            {
                _storageClient.ProgressReporter.Report(progressReport);
            }
        }

        /// <summary>
        /// This method registers the role assignment read by the target agent and ensures it on the target web
        /// </summary>
        /// <param name="sourceWeb"></param>
        /// <param name="roleAssignment"></param>
        /// <param name="targetPath"></param>
        /// <param name="targetWeb"></param>
        /// <param name="userPrincipalCache"></param>
        /// <returns></returns>
        public async Task<bool> SetUniquePermissionUsingTargetAgent(SPWebInfo sourceWeb, Microsoft.SharePoint.Client.RoleAssignment roleAssignment, string targetPath, SPWebCache targetWeb, MappedPrincipalCache userPrincipalCache)
        {
            // The method returns false unless the mapped principal exists and the role definitions
            // have been assigned without an exception.
            var isMapped = false;

            try
            {
                // The member is cast to a CSOM User. A member of any other runtime type makes the
                // cast throw, and the catch below turns that into false.
                var user = (Microsoft.SharePoint.Client.User)roleAssignment.Member;
                // userType starts with the same value as the User case. Principal types not
                // matched by the switch therefore keep that value in the audit remarks.
                var userType = UX.View.ata.hxi();

                switch (user.PrincipalType)
                {
                    case Microsoft.SharePoint.Client.Utilities.PrincipalType.SecurityGroup:
                        userType = UX.View.ata.jeg();
                        break;
                    case Microsoft.SharePoint.Client.Utilities.PrincipalType.User:
                        userType = UX.View.ata.hxi();
                        break;
                    case Microsoft.SharePoint.Client.Utilities.PrincipalType.SharePointGroup:
                        userType = UX.View.ata.jeo();
                        break;
                }

                // A missing PrincipalCache means no target principal was found. Only an audit
                // entry is written, with userType formatted into its remarks, and the method
                // returns false.
                if (userPrincipalCache.PrincipalCache == null)
                {
                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                    {
                        WebId = new System.Guid(_newWebEntityValue),
                        ListId = System.Guid.Empty,
                        SourceUrl = sourceWeb.Url,
                        TargetUrl = targetPath,
                        Action = UX.View.ata.lfx(),
                        Object = user.LoginName,
                        Status = UX.View.ata.ύ(),
                        Remarks = string.Format(UX.View.ata.jen(), userType),
                        Category = UX.View.ata.hnw()

                    });
                }
                else
                {

                    // The audit entry is registered before the assignment is attempted. If
                    // AssignRoleDefinitionsAsync then throws, the audit record already exists
                    // while the method still returns false.
                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                    {
                        WebId = new System.Guid(_newWebEntityValue),
                        ListId = System.Guid.Empty,
                        SourceUrl = sourceWeb.Url,
                        TargetUrl = targetPath,
                        Action = UX.View.ata.lfx(),
                        Object = user.LoginName,
                        Status = UX.View.ata.hmp(),
                        Remarks = string.Format(UX.View.ata.jem(), userType),
                        Category = UX.View.ata.hnw()

                    });
                    // All bindings of the source assignment are applied to the target web for the
                    // mapped principal's ID, so one call covers every role definition of the
                    // assignment.
                    await AssignRoleDefinitionsAsync(targetWeb, roleAssignment.RoleDefinitionBindings, targetPath, userPrincipalCache.PrincipalCache.ID);
                    isMapped = true;

                }
            }
            catch (Exception ex)
            {
                // The failure is logged with its message only, and isMapped keeps its last value.
                // That value is false, because it is set only after the assignment call succeeds.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UX.View.ata.jbl(), UX.View.ata.lgm(), new string[] { ex.Message });
            }

            return isMapped;
        }
    }
}
