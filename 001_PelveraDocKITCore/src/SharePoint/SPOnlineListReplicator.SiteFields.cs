/*
 * Replicates site columns from a source web to a target path over SharePoint REST, reports
 * per-column progress and statistics, rebuilds list caches and reads the field names already on a
 * site. ReplicateFieldAsync drives a single column through these steps. It stops early when the
 * storage client cannot proceed and skips names already present in _siteFields. It queues lookup
 * fields in _replicateRequest.LookupSiteFields and otherwise first tries
 * ReplicateSiteFieldsUsingSchema. For types outside a fixed list, a failed schema attempt falls
 * back to a creation-information POST whose parsed reply is appended to _siteFields.
 * ExtractExisitingSiteFields turns a REST field feed into a name-to-type map, and LookupListCache
 * swaps a freshly mounted list cache into the shared _allListsCache.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using Newtonsoft.Json;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// Posts the field's schema XML to the target path's fields endpoint and returns true only
        /// when the response has a success status. A null field returns false without logging. A
        /// non-success status also returns false without logging, while an exception is logged and
        /// returns false.
        /// </summary>
        private async Task<bool> ReplicateFieldUsingSchema(ISPFieldInfo field, string targetPath)
        {
            if (field is null)
            {
                return false;
            }

            try
            {
                // The schema XML returned by NormalizeFieldSchema becomes the request payload
                // unchanged.
                string schemaXml = this.NormalizeFieldSchema(field);

                // The JSON body carries the metadata type name
                // SP.XmlSchemaFieldCreationInformation, a numeric option and the schema XML,
                // serialized by Newtonsoft.
                RestRequest<RestFieldParameters<RestMetadata<string>, int, string>> requestObject =
                    new RestRequest<RestFieldParameters<RestMetadata<string>, int, string>>(
                        new RestFieldParameters<RestMetadata<string>, int, string>(
                            new RestMetadata<string>("SP.XmlSchemaFieldCreationInformation"),
                            8,
                            schemaXml));

                string contentRequest = JsonConvert.SerializeObject(requestObject);
                var requestUri = string.Format(Local.PathFieldsRestFormat, targetPath);

                using (var response = await RestApiHelper.CreateContentRequestAsync(contentRequest, requestUri))
                {
                    // The target context is handed the response while it is still open, because
                    // the using block disposes it right after the status is read.
                    _storageClient.TargetContext.CacheFormDigestIfAvailable(response);
                    return response.IsSuccessStatusCode;
                }
            }
            catch (Exception e)
            {
                // The field cannot be null here, since the null case returned before the try
                // block.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.ModuleName, Local.TemplateTryGetFieldsReplicate, field.InternalName, field.DisplayName, e.Message);
            }

            return false;
        }

        /// <summary>
        /// Returns the replicated SiteFieldNode. It returns null when the client cannot proceed,
        /// when the name already exists, when the field is a lookup, or when replication fails or
        /// throws.
        /// </summary>
        private async Task<SiteFieldNode> ReplicateFieldAsync(ISPFieldInfo field, SPWebInfo web, string targetPath, CMPackageCloudUploadProgressReport progressReport)
        {
            SiteFieldNode replicatedField = null;

            // On this path the caller's progressReport is marked Cancelled at 0%. No entity count
            // or progress event is sent, because this return comes before the try/finally.
            if (!_storageClient.CanProceed)
            {
                progressReport.PercentageCompleted = 0;
                progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                return null;
            }

            // The entity counter is shared, so it is bumped atomically, and it counts every
            // attempt, including skipped and deferred lookup fields.
            Interlocked.Increment(ref _storageClient._statisticsReport._entities);
            _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
            // The event starts as Preparing at 0%, and each branch below overwrites the state.
            // WebID is parsed from the _webId string on every call.
            CMPackageCloudUploadProgressReport progressEvent = new CMPackageCloudUploadProgressReport
            {
                ActivityDate = DateTime.Now,
                ProjectName = _storageClient.Project.Name,
                UniqueID = Guid.NewGuid(),
                WebID = new Guid(_webId),
                BlobName = string.Format(Local.TemplateColumnBlobName, field.DisplayName, Local.TemplateDescriptionColumnName),
                Path = web.Url,
                SourceIndex = 1,
                ObjectType = FileSystemObjectType.Column,
                TargetPath = targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };

            try
            {
                try
                {
                    // The existence check compares the internal name case-insensitively, so a
                    // field "Title" is treated as present when _siteFields already holds "title".
                    // It is audited as cancelled, the event becomes Ignored, and
                    // PercentageCompleted stays 0.
                    if (_siteFields.Any(c => string.Equals(c.Name, field.InternalName, StringComparison.InvariantCultureIgnoreCase)))
                    {
                        await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
                        {
                            WebId = new Guid(_webId),
                            ListId = Guid.Empty,
                            SourceUrl = web.Url,
                            TargetUrl = targetPath,
                            Action = Local.TemplateColumnReplication,
                            Object = field.DisplayName,
                            Status = Local.StatusCancelled,
                            Remarks = Local.AuditColumnCancelled,
                            Category = Resources.AuditCat_Site_Fields
                        });

                        LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Local.ModuleName, Local.TemplateSiteFieldsReplicate, web.Url, targetPath, field.DisplayName, Local.CancellingReplication));
                        progressEvent.UploadState = CMPackageCloudUploadState.Ignored;
                    }
                    else if (String.Equals(field.FieldTypeKind, Local.TypeLookup, StringComparison.InvariantCultureIgnoreCase) ||
                        String.Equals(field.FieldTypeKind, Local.TypeMultipleLookup, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Lookup fields are queued once, as judged by Contains on the field
                        // objects, and the method returns null. The finally block still reports
                        // the event, which is left in the Preparing state.
                        if (!_replicateRequest.LookupSiteFields.Contains(field))
                        {
                            _replicateRequest.LookupSiteFields.Add(field);
                        }
                        return null;
                    }
                    else
                    {
                        // Both the listed types and all other types try
                        // ReplicateSiteFieldsUsingSchema with _listid first. Only the listed types
                        // get no fallback when that attempt fails.
                        if (String.Equals(field.FieldTypeKind, "Microsoft.SharePoint.Client.FieldText", StringComparison.InvariantCultureIgnoreCase) ||
                            String.Equals(field.FieldTypeKind, "SP.FieldNumber", StringComparison.InvariantCultureIgnoreCase) ||
                            String.Equals(field.FieldTypeKind, "SP.FieldCurrency", StringComparison.InvariantCultureIgnoreCase) ||
                            String.Equals(field.FieldTypeKind, "SP.FieldMultiLineText", StringComparison.InvariantCultureIgnoreCase) ||
                            String.Equals(field.FieldTypeKind, "SP.FieldDateTime", StringComparison.InvariantCultureIgnoreCase) ||
                            String.Equals(field.FieldTypeKind, "SP.FieldMultiChoice", StringComparison.InvariantCultureIgnoreCase))
                        {
                            ReplicationResult replicated = await this.ReplicateSiteFieldsUsingSchema(field, targetPath, _listid);
                            if (replicated.Result)
                            {
                                // The returned content is cast with as, so a non-SiteFieldNode
                                // content yields null even though the column is counted as
                                // completed.
                                replicatedField = replicated.Content as SiteFieldNode;
                                progressEvent.UploadState = CMPackageCloudUploadState.Completed;
                                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Local.ModuleName, Local.TemplateSiteFieldsReplicate, web.Url, targetPath, field.DisplayName, Local.ReplicationCompleted));
                                Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedColumns);
                            }
                            else
                            {
                                progressEvent.UploadState = CMPackageCloudUploadState.Faulted;
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.ModuleName, Local.TemplateSiteFieldsReplicate, web.Url, targetPath, field.DisplayName, "Replication Failed");
                            }
                        }
                        else
                        {
                            ReplicationResult replicated = await this.ReplicateSiteFieldsUsingSchema(field, targetPath, _listid);

                            if (replicated.Result)
                            {
                                replicatedField = replicated.Content as SiteFieldNode;
                                progressEvent.UploadState = CMPackageCloudUploadState.Completed;
                                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Local.ModuleName, Local.TemplateSiteFieldsReplicate, web.Url, targetPath, field.DisplayName, Local.ReplicationCompleted));
                                Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedColumns);
                            }
                            else
                            {
                                // This is the fallback after a failed schema attempt. The
                                // type-kind string is mapped to a number and passed to
                                // GetFieldCreationInformation, and null properties are left out of
                                // the JSON so only the values that are set are sent.
                                int fieldTypeKind = GetFieldTypeKind(field.FieldTypeKind);
                                object fieldCreationInformationObject = GetFieldCreationInformation(field, fieldTypeKind, false);
                                var contentRequest = JsonConvert.SerializeObject(fieldCreationInformationObject, Formatting.None, new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore });
                                var requestUri = string.Format(Local.PathFieldsRestFormat, targetPath);

                                HttpResponseMessage response = await RestApiHelper.CreateContentRequestAsync(contentRequest, requestUri);
                                using (response)
                                {
                                    if (response.IsSuccessStatusCode)
                                    {
                                        progressEvent.UploadState = CMPackageCloudUploadState.Completed;
                                        LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, Local.ModuleName, Local.TemplateSiteFieldsReplicate, web.Url, targetPath, field.DisplayName, Local.ReplicationCompleted));
                                        Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedColumns);

                                        // The reply body is read as XML, and its entry node
                                        // becomes the new SiteFieldNode. Within this method, only
                                        // this fallback appends to _siteFields, so a later call
                                        // for the same internal name takes the duplicate branch.
                                        using (Stream responseStream = await response.Content.ReadAsStreamAsync())
                                        {
                                            var responseDocument = new XPathDocument(responseStream);
                                            var responseNavigator = responseDocument.CreateNavigator().SelectSingleNode(Local.XPathToEntry, SPOnlineClaimsContext.DefaultNamespaces);
                                            replicatedField = new SiteFieldNode(responseNavigator);
                                            _siteFields.Add(replicatedField);
                                        }
                                    }
                                    else
                                    {
                                        progressEvent.UploadState = CMPackageCloudUploadState.Faulted;
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.ModuleName, Local.TemplateSiteFieldsReplicate, web.Url, targetPath, field.DisplayName, response.ReasonPhrase, "Replication Failed");
                                    }
                                }
                            }
                        }

                        // The event is set to 100% for every outcome of this branch, whether the
                        // state is Completed or Faulted.
                        progressEvent.PercentageCompleted = 100;
                    }
                }
                catch (Exception x)
                {
                    // A thrown exception marks the event Faulted. PercentageCompleted stays 0
                    // unless the 100% line was already reached.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.ModuleName, Local.TemplateSiteFieldsReplicate, Local.EventTaskExecute + field.DisplayName, x.Message);
                    progressEvent.UploadState = CMPackageCloudUploadState.Faulted;
                }
            }
            finally
            {
                // Every call that passes the CanProceed check reports its progress event exactly
                // once, including the lookup early return and the exception path.
                _storageClient.ProgressReporter.Report(progressEvent);
            }

            return replicatedField;
        }

        /// <summary>
        /// Builds a fresh cache for the target list in targetWeb, maps the project's columns onto
        /// it and stores it in _allListsCache. Any exception is logged and yields null.
        /// </summary>
        private async Task<SPListCache> LookupListCache(Guid targetListId)
        {
            SPListCache ret;
            try
            {
                // The old entry is dropped first so the TryAdd below normally succeeds. If TryAdd
                // still fails because another entry appeared for the same ID, the error is logged
                // and the new cache is returned anyway, without being stored.
                _storageClient.RemoveListCache(targetListId);

                ret = new SPListCache(_storageClient.TargetContext, targetWeb, targetListId);
                await ret.MountAsync().ConfigureAwait(false);
                // Column mapping runs only after MountAsync has completed on the new cache.
                ret.MapColumns(_storageClient._mappingColumns, _storageClient.Project);

                if (!_storageClient._allListsCache.TryAdd(targetListId, ret))
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.ModuleName, Local.TemplateListCacheLookup, nameof(_storageClient._allListsCache.TryAdd), ret.Title, targetListId.ToString(), ret.ServerRelativeUrl);
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.ModuleName, Local.TemplateListCacheLookup, targetListId.ToString(), e.Message);

                ret = null;
            }

            return ret;
        }

        /// <summary>
        /// Fetches the feed at requestUri through SPOnlineClaimsContext.CurrentContext and returns
        /// a map from each field's internal name to its type-kind string. A failure fetching or
        /// reading the feed is logged and returns whatever was collected so far, which may be
        /// empty.
        /// </summary>
        private async Task<Dictionary<string, string>> ExtractExisitingSiteFields(string requestUri)
        {
            Dictionary<string, string> existingFields = new Dictionary<string, string>();
            try
            {
                var document = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(requestUri, true);
                foreach (XPathNavigator resultNavigator in document.CreateNavigator().Select(Local.XPathToEntry, SPOnlineClaimsContext.DefaultNamespaces))
                {
                    // Each entry has its own try block, so one malformed entry is logged with its
                    // XML and skipped, and the remaining entries are still read.
                    try
                    {
                        string internalName = resultNavigator.SelectSingleNode(Local.XPathToInternalNameFromXml, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                        string typeKindString = resultNavigator.SelectSingleNode(Local.XPathTypeKindString, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();

                        // Blank names are dropped, and for a repeated name the first entry wins.
                        // If two entries are both named "Title", only the type of the first is
                        // kept.
                        if (!string.IsNullOrWhiteSpace(internalName) && !existingFields.ContainsKey(internalName))
                        {
                            existingFields.Add(internalName, typeKindString);
                        }
                    }
                    catch (Exception e)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.ModuleName, Local.TemplateExtractExisitingSiteFields, resultNavigator.OuterXml, e.Message);
                    }
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.ModuleName, Local.TemplateExtractExisitingSiteFields, e.Message);
            }

            return existingFields;
        }
    }
}
