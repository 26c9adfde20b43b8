/*
 * Copies one list view from a source SharePoint list to the target list through REST calls, then
 * rebuilds that view's field set on the target. CopyViewAsync updates shared counters on
 * _storageClient, creates or merges the view by title and resolves the target view ID. It records
 * a web part mapping, re-adds each source view field under the matching target internal name, and
 * then sends a progress report and an audit entry. The view ID must be known before the field
 * calls, because their URLs are built from it.
 */
using System.Text.RegularExpressions;
using Microsoft.WindowsAzure.Storage;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Azure;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Core.SharePoint;
using System.Net.Http;
using System.Threading.Tasks;
using Newtonsoft.Json;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {

        /// <summary>
        /// Returns early without error in three cases: the client cannot proceed, the title is
        /// empty, or CanAllowLisView rejects the title. Per-field failures are logged and skipped,
        /// and any other exception marks the view as failed instead of propagating.
        /// </summary>
        public async Task CopyViewAsync(SPViewInfo view)
        {

            // Both counters are raised before any checks, so views that are later skipped or
            // cancelled still count toward the totals; Interlocked keeps the shared report
            // consistent when several views are copied at once.
            System.Threading.Interlocked.Increment(ref _storageClient._statisticsReport._totalViews);
            System.Threading.Interlocked.Increment(ref _storageClient._statisticsReport._entities);
            _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

            // This local report starts as Preparing at 0%; the finally block sends it whether the
            // copy completes, fails or returns early inside the try.
            var progressReport = new CMPackageCloudUploadProgressReport()
            {
                ActivityDate = DateTime.Now,
                ProjectName = _storageClient.Project.Name,
                UniqueID = new Guid(targetListID),
                WebID = targetWeb.ID,
                BlobName = string.Format(FrameworkConst.FIRST_BACKSLASH_AND_STRING_FORMAT, view.Title, FrameworkConst.DOCUMENT_NOT_FOUND),
                Path = sourceWebUrl,
                SourceIndex = 1,
                ObjectType = FileSystemObjectType.View,
                TargetPath = this.targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };

            // This check sits before the try, so returning here skips the finally: the local
            // report is never sent and no audit entry is registered. Only the instance field
            // progressReport is set to Cancelled.
            if (!_storageClient.CanProceed)
            {
                this.progressReport.PercentageCompleted = 0;
                this.progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                return;
            }

            var auditStatus = false;

            try
            {

                // Returning inside the try still runs the finally, so a Preparing report at 0% is
                // sent, but the audit call after the finally is skipped.
                if (string.IsNullOrEmpty(view.Title))
                {
                    return;
                }

                _storageClient._statisticsReport._replicationText = string.Format(FrameworkConst.VIEW_TEXT_FORMAT, view.Title);
                _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

                if (!_storageClient.CanAllowLisView(view.Title))
                {
                    return;
                }

                await view.MountAsync();

                // Matches of GROUP_BY_PATTERN are stripped from the source query before it is
                // sent; if the regex throws, the error is logged and the unmodified query is kept.
                var query = view.Query.Query;
                try
                {
                    query = Regex.Replace(query, FrameworkConst.GROUP_BY_PATTERN, FrameworkConst.EMPTY_STRING);
                }
                catch (System.Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, FrameworkConst.MODULE_NAME, FrameworkConst.METHOD_NAME, new[] { ErrorConst.GROUP_BY_REPLACE_ERROR, ex.Message });
                }

                // If stripping leaves nothing but whitespace, the original query is restored so
                // the target view is not created with an empty query.
                if (string.IsNullOrWhiteSpace(query))
                {
                    query = view.Query.Query;
                }

                // The anonymous object is serialized with a __metadata type entry, as the OData
                // verbose payload for a view expects; MobileView is always sent as false whatever
                // the source says.
                var json = JsonConvert.SerializeObject(new
                {
                    __metadata = new { type = FrameworkConst.ODATA_VIEW_TYPE },
                    IsDefaultView = view.IsDefaultView,
                    Hidden = view.Hidden,
                    MobileDefaultView = view.IsMobileDefaultView,
                    MobileView = false,
                    Paged = view.Paged,
                    RowLimit = view.RowLimit,
                    Title = view.Title,
                    Scope = view.Scope,
                    Query = query
                });

                string targetViewID = string.Empty;

                // A title not yet in viewCollection is created with a POST and its new ID is read
                // from the response; an existing title is merged in place and auditStatus marks
                // the outcome as an update.
                if (!viewCollection.Contains(view.Title))
                {


                    using (var sourceViewRequest = await RestApiHelper.CreateContentRequestAsync(json, this.requestUri))
                    {

                        if (sourceViewRequest.IsSuccessStatusCode)
                        {
                            _storageClient.TargetContext.CacheFormDigestIfAvailable(sourceViewRequest);
                            using (var document = await sourceViewRequest.Content.ReadAsStreamAsync())
                            {
                                targetViewID = new XPathDocument(document).CreateNavigator().SelectSingleNode(FrameworkConst.VIEWID_XPATH, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                            }
                        }
                    }

                }
                else
                {

                    auditStatus = true;

                    // The view is addressed by title, with PATH_DELIMITER replaced by WCHAR_SPACE;
                    // the lookup further down uses the same transformation so both calls reach the
                    // same view.
                    using (var sourceViewRequest = await RestApiHelper.MergeContentRequestAsync(json,
                        string.Format(FrameworkConst.LIST_SERVICE_FORMAT1,
                        this.requestUri,
                        (view.Title).Replace(FrameworkConst.PATH_DELIMITER, FrameworkConst.WCHAR_SPACE))))
                    {
                        if (sourceViewRequest.IsSuccessStatusCode)
                        {
                            _storageClient.TargetContext.CacheFormDigestIfAvailable(sourceViewRequest);
                        }
                    }

                }


                // The merge path never yields an ID, and a failed create leaves it empty too, so
                // the view is fetched by title here. When several property entries come back, the
                // last one's ID wins.
                if (string.IsNullOrWhiteSpace(targetViewID))
                {

                    var xmlDocument = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(string.Format(FrameworkConst.LIST_SERVICE_FORMAT1, this.requestUri,
                        (view.Title).Replace(FrameworkConst.PATH_DELIMITER, FrameworkConst.WCHAR_SPACE)), true);

                    foreach (XPathNavigator item in xmlDocument.CreateNavigator().Select(FrameworkConst.PROPERTIES_XPATH, SPOnlineClaimsContext.DefaultNamespaces))
                    {
                        _ = item.SelectSingleNode(FrameworkConst.TITLE_XPATH, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        targetViewID = item.SelectSingleNode(FrameworkConst.TARGET_VIEW_ID_XPATH, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    }

                }

                // One mapping per view URL is added to the shared _webPartDetails list; because
                // both sides of the predicate use view.Url, copying the same view again does not
                // add a duplicate.
                if (_storageClient._webPartDetails.Where(c => c.TargetViewUrl == view.Url && c.SourceViewUrl == view.Url).Count() == 0)
                {

                    this._storageClient._webPartDetails.Add(new WebPartManager()
                    {
                        SourceUrl = this.list.ParentWeb.Url,
                        SourceListId = this.list.Id.ToString(),
                        SourceViewUrl = view.Url,
                        TargetUrl = this.targetPath,
                        TargetListId = this.targetListID,
                        TargetViewUrl = view.Url,
                        TargetViewId = targetViewID,
                        ViewInfo = view,
                        SourceListTitle = this.list.Title,
                        SourceListUrl = this.list.Url,
                        TargetListTitle = this.TargetListTitle,
                        TargetListUrl = this.TargetListServerRelativeUrl,
                        SourceWebId = this.list.ParentWeb.ID.ToString(),
                        TargetWebId = this.TargetWebId
                    });

                }

                // Collects the field names the target view holds now; this list decides which
                // source fields get skipped in the loop below.
                var viewFields = new List<string>();

                var targetXmlDocument = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(string.Format(FrameworkConst.GET_VIEW_FIELDS_FORMAT, this.requestUri, targetViewID), true);

                foreach (XPathNavigator item in targetXmlDocument.CreateNavigator().Select(FrameworkConst.VALUE_XPATH, SPOnlineClaimsContext.DefaultNamespaces))
                {
                    viewFields.Add(item.Value);
                }

                // The call posts an empty body to UPDATE_VIEW_FORMAT. Only when it succeeds is
                // viewFields cleared, so every source field is added again. When it fails, the
                // error is logged and fields already on the target view stay in viewFields and are
                // skipped.
                using (var fieldRequest = await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format(FrameworkConst.UPDATE_VIEW_FORMAT, this.requestUri, targetViewID)))
                {

                    if (fieldRequest.IsSuccessStatusCode)
                    {
                        _storageClient.TargetContext.CacheFormDigestIfAvailable(fieldRequest);
                        viewFields.Clear();
                    }
                    else
                    {
                        var str = await _storageClient.TargetContext.GetMessage(fieldRequest);
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, FrameworkConst.MODULE_NAME, FrameworkConst.METHOD_NAME, new[] { ErrorConst.SYNC_FIELD_XML_FIELD_ERROR, view.Title, targetViewID, fieldRequest.ReasonPhrase, str });

                    }

                }

                // Each field has its own try, so a failure on one field is logged and the
                // remaining fields are still processed.
                foreach (var viewField in view.ViewFields)
                {
                    try
                    {
                        if (viewFields.Contains(viewField)) { continue; }

                        var dstInternalName = string.Empty;
                        try
                        {
                            // Name resolution tries two steps: a case-insensitive internal-name
                            // match in the target cache, then the source field's display name
                            // matched against target display names. For example, source field
                            // "col1" with display name "Region" is not found on the target, but
                            // target field "Region0" has display name "Region", so "Region0" is
                            // used.
                            if (this.targetListCache != null)
                            {
                                var matched = targetListCache.CachedFields.Where(c => string.Equals(c.InternalName, viewField, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                                if (matched != null)
                                {
                                    dstInternalName = matched.InternalName;
                                }
                                else
                                {
                                    var sourceField = list.Fields.Where(c => string.Equals(c.InternalName, viewField, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();

                                    if (sourceField != null)
                                    {
                                        matched = targetListCache.CachedFields.Where(c => string.Equals(c.DisplayName, sourceField.DisplayName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                                        if (matched != null)
                                        {
                                            dstInternalName = matched.InternalName;
                                        }

                                    }

                                }

                            }

                            // With no cache, or no match, the source name is used unchanged. If
                            // the lookup throws, this line is skipped, and the request below is
                            // sent with whatever name was set so far, possibly an empty string.
                            if (string.IsNullOrEmpty(dstInternalName)) { dstInternalName = viewField; }

                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, FrameworkConst.MODULE_NAME, FrameworkConst.METHOD_NAME, new[] { ErrorConst.GETTING_INTERNAL_NAME_TARGET_FORMAT + viewField, ex.Message });
                        }

                        using (var fieldRequest = await RestApiHelper.CreateContentRequestAsync(string.Empty, string.Format(FrameworkConst.UPDATE_VIEW_FIELDS_FORMAT, this.requestUri, targetViewID, dstInternalName)))
                        {
                            // The form digest is cached from every response here, successful or
                            // not, unlike the other calls that cache it only on success.
                            _storageClient.TargetContext.CacheFormDigestIfAvailable(fieldRequest);
                            if (!fieldRequest.IsSuccessStatusCode)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, FrameworkConst.MODULE_NAME, FrameworkConst.METHOD_NAME, new[] { viewField, dstInternalName, fieldRequest.ReasonPhrase });
                            }
                        }

                    }
                    catch (System.Exception ex1)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, FrameworkConst.MODULE_NAME, FrameworkConst.METHOD_NAME, new[] { ErrorConst.UPDATE_VIEW_SCHEMA_ERROR + viewField, ex1.Message });
                    }

                }
                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, FrameworkConst.MODULE_NAME, FrameworkConst.METHOD_NAME, new[] { list.Url, this.targetPath, view.Title, ErrorConst.EXIST_MESSAGE }));

                // The success entry goes into the auditLogInfo field and not a local, and
                // RegisterAsync reads that field after the finally. Remarks is UPDATE when the
                // title already existed and CREATE otherwise.
                this.auditLogInfo = new CMPackageCloudStorageClient.AuditInformation()
                {
                    WebId = this.targetWeb.ID,
                    ListId = new Guid(this.targetListID),
                    SourceUrl = this.sourceWebUrl,
                    TargetUrl = this.targetWebUrl,
                    Action = FrameworkConst.ACTION_REPLICATE,
                    Object = view.Title,
                    Status = LogConst.LABEL_SUCCESS,
                    Remarks = auditStatus ? LogConst.UPDATE : LogConst.CREATE,
                    Category = LogConst.REPLICATOR
                };


                // The completed-views counter is raised only on this success path, so the gap
                // between it and _totalViews counts views that were skipped, cancelled or failed.
                Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedViews);
                _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

                progressReport.PercentageCompleted = 100;
                progressReport.UploadState = CMPackageCloudUploadState.Completed;

            }
            catch (System.Exception ex)
            {
                // Any exception not caught by an inner handler ends up here, including a failed
                // view fetch or an invalid targetListID. The failure replaces auditLogInfo, and
                // the report is marked Faulted while keeping its last percentage.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, FrameworkConst.MODULE_NAME, FrameworkConst.METHOD_NAME, new[] { ErrorConst.SYNC_REPLICATOR_VIEW_ERROR + view.Title, ex.Message });
                this.auditLogInfo = new CMPackageCloudStorageClient.AuditInformation()
                {
                    WebId = this.targetWeb.ID,
                    ListId = new Guid(this.targetListID),
                    SourceUrl = this.sourceWebUrl,
                    TargetUrl = this.targetWebUrl,
                    Action = FrameworkConst.ACTION_REPLICATE,
                    Object = view.Title,
                    Status = LogConst.LABEL_FAILED,
                    Remarks = string.Format(ErrorConst.AZURE_REMARKS, ex.Message),
                    Category = LogConst.REPLICATOR
                };
                progressReport.UploadState = CMPackageCloudUploadState.Faulted;
            }
            finally
            {
                // The report is sent here on success, on failure and on every early return inside
                // the try, so the progress reporter sees each view that got past the CanProceed
                // check.
                _storageClient.ProgressReporter.Report(progressReport);
            }

            //Auditing
            await _storageClient._replicatorAudit.RegisterAsync(auditLogInfo);

        }

    }

}
