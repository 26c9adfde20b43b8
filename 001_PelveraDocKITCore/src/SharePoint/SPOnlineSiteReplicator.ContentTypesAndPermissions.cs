/*
 * Copies content types and permission settings from a source web to the target site at targetPath
 * through the SharePoint client object model. The content-type method lists the source types
 * first, loads the target's types and available fields once, then sends each type through a
 * dataflow ActionBlock. That block creates missing types under a same-named parent, links the
 * fields named in the schema, writes audit entries and reports progress and counters through the
 * shared _storageClient. The permission method first creates missing permission levels by name. It
 * then binds each source group or user that already exists on the target to the level of the same
 * name.
 */
using System;
using System.Linq;
using Pelvera.DocKIT.Core.SharePoint;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Utilities;
using Microsoft.SharePoint.Client.Taxonomy;
using System.Threading;
using System.Xml;
using System.Text.RegularExpressions;
using System.Data;
using System.Data.SQLite;
using System.IO;
using DocumentFormat.OpenXml.Packaging;
using Microsoft.WindowsAzure.Storage;
using Microsoft.WindowsAzure.Storage.Blob;
using Microsoft.Online.SharePoint.TenantAdministration;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using Pelvera.DocKIT.Core.Logging;
using Newtonsoft.Json;
using System.Net.Http;
using System.Net.Http.Headers;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Azure;
using Microsoft.SharePoint.Client.WorkflowServices;
using Microsoft.SharePoint.Client.Publishing;
using Microsoft.SharePoint.Client.StrategyInsights;
using Microsoft.SharePoint.Client.Programmability.BusinessData;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineSiteReplicator
    {
        #region replicateContentTypes

        /// <summary>
        /// Creates on the target each source content type not yet there by name. Each type gets one
        /// progress report of Completed, Ignored or Faulted, unless the run is cancelled first.
        /// </summary>
        private async Task replicateContentTypes(SPWebInfo web, string targetPath)

        {

            var progressReport = new CMPackageCloudUploadProgressReport();

            var context = new ClientContext(targetPath);

            var contentTypes = new System.Collections.Generic.List<ISPContentTypeInfo>();
            // The callback only collects types, so the full list exists before anything is posted
            // to the block below.
            await web.GetContentTypesAsync(contentType => { contentTypes.Add(contentType); return Task.CompletedTask; }, _storageClient.Token);

            var spOWeb = context.Web;

            context.Load(spOWeb);

            context.ExecuteQuery();

            var targetContentTypeCollection = spOWeb.ContentTypes;

            var targetFields = spOWeb.AvailableFields;

            context.Load(targetContentTypeCollection);

            context.Load(targetFields);

            // This second round trip brings the target's content types and AvailableFields, which
            // also hold fields inherited from parent webs, into memory for the name lookups below.
            context.ExecuteQuery();

            // Copied into a List so types created during this run can be appended and found as
            // parents by later items. A child therefore resolves its parent only if the parent
            // came earlier in the list.
            var targetContentTypes = targetContentTypeCollection.ToList();

            // With default options an ActionBlock runs one item at a time, so the shared
            // ClientContext and the targetContentTypes list are used sequentially.
            var contentTypeBlock = new ActionBlock<ISPContentTypeInfo>(async content =>

            {

                // A cancelled item returns before the try, so it is neither counted nor reported.
                if (!_storageClient.CanProceed)

                {

                    progressReport.PercentageCompleted = 0;

                    progressReport.UploadState = CMPackageCloudUploadState.Cancelled;

                    return;

                }
                // Interlocked is used because _statisticsReport is a shared counter object.
                Interlocked.Increment(ref _storageClient._statisticsReport._totalContentTypes);

                Interlocked.Increment(ref _storageClient._statisticsReport._entities);

                _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                var ProgressReport = new CMPackageCloudUploadProgressReport();

                ProgressReport.ActivityDate = DateTime.Now;

                ProgressReport.ProjectName = _storageClient.Project.Name;

                // _newWebEntityValue must be a GUID string. This line is outside the try, so a bad
                // value faults the whole block, and the exception surfaces at the await of
                // Completion.
                ProgressReport.UniqueID = new Guid(this._newWebEntityValue);

                ProgressReport.WebID = new Guid(this._newWebEntityValue);

                ProgressReport.BlobName = String.Format(ata.hna(), content.Name, ata.jbq());

                ProgressReport.Path = web.Url;

                ProgressReport.SourceIndex = 1;

                ProgressReport.ObjectType = Azure.FileSystemObjectType.ContentType;

                ProgressReport.TargetPath = targetPath;

                ProgressReport.EntityState = JobEntityState.Replicate;
                ProgressReport.PercentageCompleted = 0;

                ProgressReport.UploadState = CMPackageCloudUploadState.Preparing;

                try

                {

                    // Names match case-insensitively. An existing type is never modified; it is
                    // only audited and reported as Ignored.
                    var child = targetContentTypes.FirstOrDefault(c => (c.Name.Equals(content.Name, StringComparison.InvariantCultureIgnoreCase)));

                    if (child == null)

                    {



                        ContentTypeCreationInformation info = new ContentTypeCreationInformation();

                        info.Name = content.Name;

                        info.Description = content.Description;

                        info.Group = content.Group;

                        if (!String.IsNullOrEmpty(content.Parent))

                        {

                            // The parent is looked up by name among the target types, including
                            // ones created earlier in this run. For example, source "Contract"
                            // with parent "Document" is created only if "Document" is found.
                            var parentContentType = targetContentTypes.FirstOrDefault(c => (c.Name.Equals(content.Parent, StringComparison.InvariantCultureIgnoreCase)));

                            info.ParentContentType = parentContentType;

                        }

                        // With no parent name, or a parent missing on the target, nothing is
                        // created and the item is later reported as Faulted.
                        if (info.ParentContentType != null)
                        {

                            var targetContentType = spOWeb.ContentTypes.Add(info);

                            // FieldLinks and Fields are loaded so the duplicate checks in the loop
                            // below can see what the new type already has, including anything from
                            // its parent.
                            context.Load(targetContentType, ct => ct.Name, ct => ct.Description,

                                ct => ct.Id, ct => ct.Group, ct => ct.FieldLinks, ct => ct.Fields);

                            context.ExecuteQuery();

                            await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                            {
                                WebId = new Guid(this._newWebEntityValue),
                                ListId = Guid.Empty,
                                SourceUrl = web.Url,
                                TargetUrl = targetPath,
                                Action = ata.jbr(),
                                Object = content.Name,
                                Status = ata.hmp(),
                                Remarks = ata.jbs(),
                                Category = ata.hnw()
                            });

                            Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedContentTypes);

                            var listFieldLinks = targetContentType.FieldLinks.ToList();

                            var TargetFields = targetContentType.Fields.ToList();

                            targetContentTypes.Add(targetContentType);

                            // XmlNodeList's indexer returns null when the index is past the end,
                            // so a schema with fewer than two child nodes skips field linking.
                            // Each child of the second node is read as a field reference.
                            if (content.SchemaXml.ChildNodes[1] != null)

                            {

                                foreach (XmlNode contentTypeMember in content.SchemaXml.ChildNodes[1].ChildNodes)

                                {

                                    try

                                    {

                                        // If the attribute is absent, the indexer yields null and
                                        // .Value throws. The catch below logs it and moves on to
                                        // the next member.
                                        var displayName = contentTypeMember.Attributes[ata.jbt()].Value;

                                        var targetField = targetFields.Where(c => (c.Title.Equals(displayName,

                                            StringComparison.InvariantCultureIgnoreCase))).FirstOrDefault();

                                        var fieldLink = listFieldLinks.Where(c => (c.Name.Equals(displayName,

                                            StringComparison.InvariantCultureIgnoreCase))).FirstOrDefault();

                                        var field = TargetFields.Where(c => (c.Title.Equals(displayName,

                                            StringComparison.InvariantCultureIgnoreCase))).FirstOrDefault();

                                        // A link is added only when the web offers a field with
                                        // that title and the new type has neither a link nor a
                                        // field by that title, e.g. one already inherited from the
                                        // parent.
                                        if (targetField != null && fieldLink == null && field == null)

                                        {

                                            FieldLinkCreationInformation fieldLinkInfo = new FieldLinkCreationInformation();

                                            fieldLinkInfo.Field = targetField;

                                            var contentTypeField = targetContentType.FieldLinks.Add(fieldLinkInfo);

                                            if (contentTypeMember.Attributes[ata.jbu()] != null)

                                            {

                                                // Hidden is set only when the attribute equals this
                                                // value, compared case-insensitively; otherwise the
                                                // link keeps its default.
                                                if (contentTypeMember.Attributes[ata.jbu()].Value

                                                    .Equals(ata.Е(), StringComparison.InvariantCultureIgnoreCase))

                                                    contentTypeField.Hidden = true;

                                            }

                                            if (contentTypeMember.Attributes[ata.jbv()] != null)

                                            {

                                                if (contentTypeMember.Attributes[ata.jbv()].Value.Equals(ata.Е(), 

                                                    StringComparison.InvariantCultureIgnoreCase))

                                                    contentTypeField.Required = true;

                                            }

                                        }

                                    }

                                    catch (Exception ex)

                                    {

                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.jbl(),

                                            ata.jbw(), ex.Message);

                                    }

                                }

                                // Update(true) also pushes the changes to inheriting types. All
                                // field links added in the loop are sent in the single
                                // ExecuteQuery that follows.
                                targetContentType.Update(true);

                                context.Load(targetContentType, ct => ct.Name, ct => ct.Group, ct => ct.Id, ct => ct.Description,

                                ct => ct.FieldLinks, ct => ct.Fields);

                                context.ExecuteQuery();

                            }

                        }

                        // Reached also when the schema had no member node. A creation that threw
                        // never gets here, because the outer catch marks it Faulted instead.
                        if (info.ParentContentType != null)
                        {
                            ProgressReport.PercentageCompleted = 100;

                            ProgressReport.UploadState = CMPackageCloudUploadState.Completed;
                        }
                        else
                            ProgressReport.UploadState = CMPackageCloudUploadState.Faulted;

                    }

                    else
                    {
                        // The existing-type branch records its own audit entry, separate from the
                        // one made for a created type.
                        await this._storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                        {
                            WebId = new Guid(this._newWebEntityValue),
                            ListId = Guid.Empty,
                            SourceUrl = web.Url,
                            TargetUrl = targetPath,
                            Action = ata.jbr(),
                            Object = content.Name, 
                            Status = ata.jbx(),
                            Remarks = ata.jby(),
                            Category = ata.hnw()
                        });

                        LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, ata.jbl(),

                            ata.jbz(), ata.lhk() + content.Name));

                        ProgressReport.UploadState = CMPackageCloudUploadState.Ignored;
                    }

                }

                catch (Exception ex)

                {

                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.jbl(),

                        ata.jbz(), ex.Message);

                    // Any failure while creating the type or saving its links lands here. Links
                    // already sent stay in place.
                    ProgressReport.UploadState = CMPackageCloudUploadState.Faulted;

                }

                finally

                {

                    // The report is sent on every path that entered the try, whether the item was
                    // Completed, Ignored or Faulted.
                    _storageClient.ProgressReporter.Report(ProgressReport);

                }

            });

            foreach (ISPContentTypeInfo content in contentTypes)

            {

                contentTypeBlock.Post(content);

            }

            // Complete stops new input. Awaiting Completion waits until every posted type has been
            // handled, or rethrows an exception that escaped the delegate.
            contentTypeBlock.Complete();

            await contentTypeBlock.Completion;

        }

        #endregion replicateContentTypes

        #region replicatePermissions

        /// <summary>
        /// Copies permission levels, then role assignments, from the source web to the target web.
        /// Groups and users are never created; only ones already on the target receive assignments.
        /// </summary>
        private async Task replicatePermissions(SPWebInfo web, string targetPath)

        {

            var targetContext = new ClientContext(targetPath);

            // The source context is used only to build the permission overview from the source
            // web.
            var servercontext = new ClientContext(web.Url);

            var targetOWeb = targetContext.Web;

            // Site groups are loaded with just Title, which is all the group lookup below reads.
            targetContext.Load(targetOWeb, c => c.RoleDefinitions, c => c.HasUniqueRoleAssignments,

                c => c.Webs, c => (c.SiteGroups).Include(s => s.Title));

            targetContext.ExecuteQuery();

            targetContext.Load(targetOWeb.RoleAssignments);

            targetContext.Load(targetOWeb.SiteUsers);

            targetContext.ExecuteQuery();

            var spPermissions = await SPWebCache.getPermissionsOverviewAsync(servercontext, web, false);

            var roleDefinitions = targetOWeb.RoleDefinitions;

            foreach (SPWebCache.SPRoleCache  s in spPermissions.RoleCache)
            {

                // Level names match with ==, so the comparison here is case-sensitive, unlike the
                // content-type lookups.
                if (targetOWeb.RoleDefinitions.FirstOrDefault(c => c.Name == s.Name) == null)
                {
                    RoleDefinitionCreationInformation roleCreationInfo = new RoleDefinitionCreationInformation();

                    roleCreationInfo.Description = s.Description;

                    roleCreationInfo.Name = s.Name;

                    // Convert.ToInt32 throws if Order can't be converted. Nothing catches it, so
                    // the method stops and the remaining levels and assignments are skipped.
                    roleCreationInfo.Order = Convert.ToInt32(s.Order);

                    roleCreationInfo.BasePermissions = new BasePermissions();

                    foreach (SPPermissionKindInfo PermissionKind in s.BasePermissionKindInfo.ToList())

                    {

                        // Each kind sets one bit in the mask, e.g. a source level with
                        // ViewListItems and AddListItems yields a mask with both bits set.
                        roleCreationInfo.BasePermissions.Set(PermissionKind.PermissionKind);

                    }

                    // Add does not put the new definition into the loaded RoleDefinitions
                    // collection, so the collection is loaded again in the same round trip and
                    // the lookups below find the level created here.
                    targetContext.Web.RoleDefinitions.Add(roleCreationInfo);

                    targetContext.Load(targetOWeb.RoleDefinitions);

                    targetContext.ExecuteQuery();

                }

            }

            var webRoleAssignments = targetOWeb.RoleAssignments;

            Principal principal;

            foreach (SPIdentityInfo SourceuserInfo in spPermissions.IdentityCache)

            {

                // Groups are matched by title and users by login name, against collections loaded
                // before the loop.
                if (SourceuserInfo.UserType == SPIdentity.SPUserType.SiteGroup)

                {

                    principal = targetOWeb.SiteGroups.FirstOrDefault(c => c.Title == SourceuserInfo.Name) as Principal;

                }

                else

                {

                    principal= targetOWeb.SiteUsers.Where(c => c.LoginName == SourceuserInfo.LoginName).FirstOrDefault() as Principal;

                }


                if (principal != null)

                {

                    // A new binding is created for each identity, so each assignment carries
                    // exactly the one level named by the source.
                    RoleDefinitionBindingCollection binding = new RoleDefinitionBindingCollection(targetContext);

                    var RoleDefinition = SourceuserInfo.RoleAssignment.RoleDefinition.Name;

                    var TargetRoleAssignment=targetOWeb.RoleDefinitions.FirstOrDefault(c => c.Name == RoleDefinition);

                    // An assignment is made only when a level with the same name exists on the
                    // target; otherwise the identity gets no assignment.
                    if (TargetRoleAssignment != null)
                    {
                        binding.Add(TargetRoleAssignment);

                        webRoleAssignments.Add(principal, binding);

                        // Each assignment takes its own round trip. A failure throws out of the
                        // method and leaves earlier assignments in place.
                        targetContext.ExecuteQuery();
                    }
                }
            }

        }

        #endregion replicatePermissions
    }
}
