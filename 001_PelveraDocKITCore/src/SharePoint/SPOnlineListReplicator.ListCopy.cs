/*
 * Finishes replication of a SharePoint Online list and maps its permissions. ReplicateListAsync
 * reads the target list back over REST and stores its id, title and path in shared instance
 * fields. It also adds a web part entry for the list, renames a freshly created list to the wanted
 * title, and writes a success or failure audit record. ReplicateSecurity then walks the source
 * list's role assignments, maps each member to a target principal, and records each found mapping
 * with an audit entry. ReplicateSecurity reads targetListId and targetListPath, so it must run
 * after ReplicateListAsync has set them for the same list.
 */
using Microsoft.Online.SharePoint.TenantAdministration;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;
using FileSystemObjectType = Pelvera.DocKIT.Core.Azure.FileSystemObjectType;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// List replication for SharePoint Online using CSOM and REST endpoint
    /// </summary>
    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// Only isCreated together with a non-empty listId takes the success path; any other input
        /// just writes a failure audit. Errors are logged and not rethrown, so the returned task
        /// completes either way.
        /// </summary>
        private async Task ReplicateListAsync(ISPListInfo list, string targetPath, bool isCreated, Guid listId, string requestUri, bool targetListCreatedAfresh, CMPackageCloudUploadProgressReport progressReport, bool targetListFound = false, string listTitle = null)
        {
            #region Add list entry to the CSV
            HttpResponseMessage requestContentResponse = null;

            try
            {

                // A null, empty or whitespace title falls back to the source list's title, and
                // that name drives both the rename check and the audit Object.
                if (string.IsNullOrWhiteSpace(listTitle))
                {
                    listTitle = list.Title;
                }

                if (isCreated && !listId.Equals(Guid.Empty))
                {
                    #region Get target list properties

                    // Fills the targetListId and targetListName fields, which later steps and
                    // ReplicateSecurity depend on.
                    XPathDocument listDetailDoc = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(
                     string.Format(SPOnlineAPIUrl.SPOnlineListGetByTitle, requestUri, listId), true);
                    XPathNavigator synchPropsNode = listDetailDoc.CreateNavigator().SelectSingleNode(SPRESTConstants.synchPropsNode, SPOnlineClaimsContext.DefaultNamespaces);

                    targetListId = synchPropsNode.SelectSingleNode(SPRESTConstants.idNode, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                    targetListName = synchPropsNode.SelectSingleNode(SPRESTConstants.titleNode, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();

                    #endregion

                    #region Get target list & Add record to the CSV and updates custom action and web part preference

                    // A second GET of the same URL; this response supplies the parent web URL.
                    XPathDocument XpthDocCreated = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(
                     string.Format(SPOnlineAPIUrl.SPOnlineListGetByTitle, requestUri, listId), true);
                    XPathNavigator eleStrNodeCreated = XpthDocCreated.CreateNavigator().SelectSingleNode(SPRESTConstants.synchPropsNode, SPOnlineClaimsContext.DefaultNamespaces);

                    targetListPath = new Uri(new Uri(targetPath),
                        eleStrNodeCreated.SelectSingleNode(SPRESTConstants.parentWebUrlNode, SPOnlineClaimsContext.DefaultNamespaces).Value).OriginalString;

                    // Unlike targetListPath, this keeps the raw parentWebUrl value without
                    // resolving it.
                    targetListUrl = eleStrNodeCreated.SelectSingleNode(SPRESTConstants.parentWebUrlNode, SPOnlineClaimsContext.DefaultNamespaces).Value;

                    sourceWebId = webInformation.ID.ToString();

                    // The local refers to the storage client's own List instance, so the entry
                    // added below outlives this call.
                    List<WebPartManager> webPartInfo = _storageClient._formPageWebparts;


                    // View fields stay empty and ViewInfo is null, so the entry carries list-level
                    // URLs and ids only. SourceUrl joins the parent web URL, minus any trailing
                    // slash, with list.Url.
                    webPartInfo.Add(new WebPartManager()
                    {
                        SourceUrl = list.ParentWeb.Url.TrimEnd('/') + list.Url,
                        TargetUrl = targetListPath,
                        SourceViewUrl = string.Empty,
                        TargetViewUrl = string.Empty,
                        SourceListId = list.Id.ToString(),
                        TargetListId = targetListId,
                        SourceListTitle = list.Title,
                        ViewInfo = null,
                        TargetViewId = string.Empty,
                        SourceListUrl = list.Url,
                        TargetListTitle = TargetListTitle,
                        TargetListUrl = TargetListServerRelativeUrl,
                        SourceWebId = list.ParentWeb.ID.ToString(),
                        TargetWebId = TargetWebId,
                    });

                    if (targetListCreatedAfresh)
                    {
                        Guid createdListId = new Guid(targetListId);

                        // The Contains check keeps each newly created list id in _newLists once,
                        // even if the same list is handled again.
                        if (!_storageClient._newLists.Contains(createdListId))
                        {
                            _storageClient._newLists.Add(createdListId);
                        }
                    }

                    #endregion

                    #region Update list

                    // Renames only a newly created list whose title differs ignoring case. For
                    // example, wanted "Docs" against "docs" sends nothing, while "Docs" against
                    // "Docs1" sends a MERGE.
                    if ((!string.Equals(listTitle, targetListName, StringComparison.InvariantCultureIgnoreCase)) && targetListCreatedAfresh)
                    {

                        // The REST MERGE body needs __metadata.type so the server knows the
                        // entity. Only the title is sent.
                        var arg = new
                        {
                            __metadata = new
                            {
                                type = "SP.List"
                            },
                            Title = listTitle
                        };

                        string obj = JsonConvert.SerializeObject(arg);
                        // The MERGE goes to the same list URL used for the reads above.
                        requestContentResponse = await RestApiHelper.MergeContentRequestAsync(obj,
                            string.Format(SPOnlineAPIUrl.SPOnlineListGetByTitle, requestUri, listId));

                        // The response is disposed whatever its status; a failed rename is neither
                        // reported nor retried.
                        using (requestContentResponse)
                        {
                            if (requestContentResponse.IsSuccessStatusCode)
                            {
                                // Only a successful response is passed to
                                // CacheFormDigestIfAvailable on the target context.
                                _storageClient.TargetContext.CacheFormDigestIfAvailable(requestContentResponse);
                            }

                        }
                    }

                    #endregion

                    // Ties the progress report to the target list. A targetListId that is not a
                    // GUID throws here, and control moves to the catch block before any audit is
                    // written.
                    progressReport.UniqueID = new Guid(targetListId);

                    #region Enqueue report for copying properties

                    string message = SR.ReplicationSuccessfulMessage;
                    // An existing list with NoOverwrite or DeleteAndCreate gets its
                    // option-specific message, and any other option keeps the generic one. A list
                    // that was not found gets the list-created message.
                    if (targetListFound)
                    {
                        if (_entityResult.ListOptions.MigrationOption == ListMigrationOption.NoOverwrite)
                            message = SR.ReplicationSuccessfulNoOverwriteMessage;
                        else
                            if (_entityResult.ListOptions.MigrationOption == ListMigrationOption.DeleteAndCreate)
                            message = SR.ReplicationSuccessfulDeleteAndCreateMessage;
                    }
                    else
                        message = SR.ReplicationSuccessfulListCreatedMessage;

                    progressReport.UploadState = CMPackageCloudUploadState.Completed;
                    progressReport.PercentageCompleted = 100;
                    progressReport.ActionResult = (int)AuditActionResult.Success;
                    progressReport.Status = message;
                    // ListId falls back to Guid.Empty when targetListId is empty.
                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                    {
                        WebId = webInformation.ID,
                        ListId = (string.IsNullOrEmpty(targetListId) ? Guid.Empty : new Guid(targetListId)),
                        SourceUrl = sourcePath,
                        TargetUrl = targetPath,
                        Action = SR.CopiedListAction,
                        Object = listTitle,
                        Status = StringResources.ReportSuccessMessage,
                        Remarks = message,
                        Category = SR.ListCategory
                    });

                    #endregion

                }
                else
                {
                    // Reached when isCreated is false or listId is empty; no REST calls are made.
                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                    {
                        WebId = webInformation.ID,
                        ListId = Guid.Empty,
                        SourceUrl = sourcePath,
                        TargetUrl = targetPath,
                        Action = SR.CopiedListAction,
                        Object = listTitle,
                        Status = StringResources.ReportFailureMessage,
                        Remarks = SR.ReplicationFailedMessage,
                        Category = SR.ListCategory
                    });
                }


            }
            catch (Exception ex)
            {
                // Only the exception message is logged. Fields and the web part list updated
                // before the failure stay as they are.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.ErrorMessage3, SR.ListCopyErrorMessageCategory, new[] { ex.Message });
            }

            #endregion


        }

        /// <summary>
        /// Reports one permission progress entry per source role assignment, and writes a mapping
        /// plus audit record only for members with a found target principal.
        /// </summary>
        private async Task ReplicateSecurity(ISPListInfo list, string targetPath)
        {

            #region Collect unique roles and groups from Source list

            // The callback runs once per assignment, and _storageClient.Token is passed so the
            // enumeration can be cancelled.
            await list.GetListRoleAssignmentsUsingCsomAsync(async roleAssignment =>
            {
                // The try sits inside the callback, so an exception from one assignment is logged
                // there and does not escape the callback.
                try
                {


                    #region Map
                    CMPackageCloudUploadProgressReport progressReport = new CMPackageCloudUploadProgressReport();
                    progressReport.ActivityDate = DateTime.Now;
                    progressReport.ProjectName = _storageClient.Project.Name;
                    // Parses the targetListId field written by ReplicateListAsync for this list.
                    progressReport.UniqueID = new Guid(targetListId);
                    progressReport.WebID = webInformation.ID;
                    // For a member titled "Team Members", the name is "Team Members" followed by
                    // the permission label in parentheses.
                    progressReport.BlobName = string.Format("{0} ({1})", roleAssignment.Member.Title, SR.PermissionLabel);
                    progressReport.Path = sourcePath;
                    progressReport.SourceIndex = 1;
                    progressReport.ObjectType = FileSystemObjectType.Permission;
                    progressReport.TargetPath = targetPath;
                    progressReport.EntityState = JobEntityState.Replicate;
                    progressReport.PercentageCompleted = 0;
                    progressReport.UploadState = CMPackageCloudUploadState.Preparing;

                    string memberTitle = roleAssignment.Member.Title;

                    // Resolved with MappingScope.FullMapping; the State and PrincipalCache of the
                    // result are checked below.
                    MappedPrincipalCache mappedPrincipal = await _storageClient.TryGetMappedPrincipal(
                        roleAssignment.Member, webInformation, targetPath, MappingScope.FullMapping);
                    string title = mappedPrincipal.MappedUserTitleOrName;

                    #endregion

                    #region Map principal

                    // Any other state, or a missing PrincipalCache, skips straight to the
                    // completion report with no mapping or audit written.
                    if (mappedPrincipal != null && mappedPrincipal.State == MappedPrincipalCacheState.Found && mappedPrincipal.PrincipalCache != null)
                    {
                        int principalId = mappedPrincipal.PrincipalCache.ID;

                        string loginName = mappedPrincipal.PrincipalCache.LoginName;
                        // A blank login name falls back to the principal's title.
                        if (string.IsNullOrWhiteSpace(loginName))
                            loginName = mappedPrincipal.PrincipalCache.Title;

                        // Stores the source-to-target principal id and name pair under the target
                        // list id.
                        await _storageClient.WriteTargetUsersAsync(new CMPackageCloudStorageClient.MappedUsers()
                        {
                            WebId = webInformation.ID,
                            ListId = new Guid(targetListId),
                            SourceId = roleAssignment.Member.Id,
                            SourceName = roleAssignment.Member.LoginName,
                            TargetId = principalId,
                            TargetName = loginName
                        });

                        // principal mapping - success
                        await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                        {
                            WebId = webInformation.ID,
                            ListId = new Guid(targetListId),
                            SourceUrl = sourcePath,
                            TargetUrl = targetListPath,
                            Action = SR.MappedUserAction,
                            Object = roleAssignment.Member.LoginName,
                            Status = StringResources.ReportSuccessMessage,
                            Remarks = SR.SuccessfulMessage
                        });
                    }
                    #endregion

                    // Progress is marked completed whether or not a mapping was found.
                    progressReport.PercentageCompleted = 100;
                    progressReport.UploadState = CMPackageCloudUploadState.Completed;

                    _storageClient.ProgressReporter.Report(progressReport);
                    progressReport = null;
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.ErrorMessage3, SR.ListItemErrorMessageCategory, new string[] { ex.Message });
                }
            }, _storageClient.Token);


            #endregion

        }
    }
}
