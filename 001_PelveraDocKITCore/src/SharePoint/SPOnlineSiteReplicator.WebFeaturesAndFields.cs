/*
 * Replicates a source web's activated features and site columns onto a target web.
 * TryGetWebFeatures reads the feature IDs already active on the target into the shared
 * _targetFeatureIds set. It then walks the source web's activated features, deploys each one's
 * dependencies through DeployDependentFeaturesAsync and activates it with a REST request,
 * recording the outcome in the audit log, the statistics report and a progress report for each
 * feature. GetFieldCollection loads a target field list into a dictionary, which CreateFields
 * passes, together with one shared progress report, to ReplicateSiteColumn for each source field.
 * Errors are logged and absorbed rather than thrown, so callers learn of failure only through the
 * returned flag, the reports and the log.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Dynamic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Serialization;
using System.Xml.XPath;
using System.Windows;

using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;
using View = Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>
        /// Returns false only if something throws outside the per-feature handler, such as reading
        /// the target features or mounting the reader; that error is logged. Either way the overall
        /// progress report is sent once, from the finally block.
        /// </summary>
        public async Task<bool> TryGetWebFeatures(SPWebInfo web, string targetPath)
        {
            // Overall report for this web's feature pass. It starts at Preparing and 0%, moves to
            // InProgress and 25% once the target features are known, and ends at Completed and
            // 100% unless a callback marked it Cancelled.
            CMPackageCloudUploadProgressReport progressReport = new CMPackageCloudUploadProgressReport()
            {
                ActivityDate = DateTime.Now,
                ProjectName = this._storageClient.Project.Name,
                UniqueID = Guid.NewGuid(),
                WebID = new Guid(this._newWebEntityValue),
                BlobName = string.Format(View.ata.hna(), web.Title, View.ata.lim()),
                Path = web.Url,
                SourceIndex = 1,                                
                ObjectType = FileSystemObjectType.Feature,
                TargetPath = targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };
            // Set only after enumeration of the source features has returned, so any exception
            // before that point leaves the result false.
            bool processed = false;
            try
            {
                XPathDocument response = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(string.Format(View.ata.ilt(), targetPath), true).ConfigureAwait(false);
                // Seeds _targetFeatureIds with the features already active on the target, so the callback
                // skips them and the feature total below counts them.
                foreach (XPathNavigator item in response.CreateNavigator().Select(View.ata.к(), SPOnlineClaimsContext.DefaultNamespaces))                
                    this._targetFeatureIds.Add(item.SelectSingleNode(View.ata.ils(), SPOnlineClaimsContext.DefaultNamespaces).Value);

                // This report is sent before the feature reader is mounted, so progress shows even
                // if mounting is slow or fails.
                progressReport.PercentageCompleted = 25; 
                progressReport.UploadState = CMPackageCloudUploadState.InProgress;
                progressReport.Status = View.ata.lin();
                this._storageClient.ProgressReporter.Report(progressReport);

                // The reader is built from the source context's version family and must be mounted
                // before the callback calls TryGeFeatureDisplayname and TryGetDependentFeatures.
                SPFeatureReader featureReader = new SPFeatureReader(web.Context.VersionFamily);                
                await featureReader.MountAsync().ConfigureAwait(false);
                                
                // Interlocked keeps updates to the shared statistics counters atomic; the same
                // pattern is used for every counter below.
                Interlocked.Add(ref this._storageClient._statisticsReport._totalFeatures, this._targetFeatureIds.Count);
                this._storageClient.StatisticsReporter.Report(this._storageClient._statisticsReport);

                await web.GetActivatedWebFeaturesAsync(async featureId =>
                {                    
                    // On cancellation only the overall report is marked cancelled; it keeps that
                    // state after enumeration returns, though processed is still set then.
                    if (!this._storageClient.CanProceed)
                    {
                        // Returning nothing here just skips the feature; the enumeration itself
                        // stops through the token passed with the callback, not through this
                        // branch.
                        progressReport.PercentageCompleted = 0;
                        progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                    }
                    else if (!string.IsNullOrWhiteSpace(featureId) && !this._targetFeatureIds.Contains(featureId, StringComparer.InvariantCultureIgnoreCase))
                    {
                        // Features this filter rejects are dropped silently, with no counter
                        // change, progress report or audit entry.
                        if (this._storageClient.CanAllowSiteORWebFeature(featureId))
                        {
                            // Counted before any attempt, so features that are later ignored or
                            // faulted are included in _entities.
                            Interlocked.Increment(ref this._storageClient._statisticsReport._entities);
                            CMPackageCloudUploadProgressReport replicationReport = new CMPackageCloudUploadProgressReport();
                            replicationReport.ActivityDate = DateTime.Now;
                            replicationReport.ProjectName = this._storageClient.Project.Name;
                            replicationReport.UniqueID = new Guid(this._newWebEntityValue);
                            replicationReport.WebID = new Guid(this._newWebEntityValue);
                            replicationReport.BlobName = string.Format(View.ata.hna(), featureReader.TryGeFeatureDisplayname(featureId), View.ata.jcb());
                            replicationReport.Path = web.Url;
                            replicationReport.SourceIndex = 1;
                            replicationReport.ObjectType = FileSystemObjectType.Feature;
                            replicationReport.TargetPath = targetPath;
                            replicationReport.EntityState = JobEntityState.Replicate;
                            replicationReport.PercentageCompleted = 0;
                            replicationReport.UploadState = CMPackageCloudUploadState.Preparing;

                            try
                            {                                
                                // The trimmed ID is checked again with the default, case-sensitive
                                // Contains, because the earlier case-insensitive check saw the
                                // untrimmed value. For example, " abc " fails the first match
                                // against "abc" but is caught here. Returning marks the feature
                                // Ignored, and the finally block still reports it.
                                featureId = featureId.Trim();
                                if (this._targetFeatureIds.Contains(featureId))
                                {
                                    replicationReport.UploadState = CMPackageCloudUploadState.Ignored;
                                    return;
                                }

                                // A non-empty list returned by DeployDependentFeaturesAsync turns
                                // this feature's result into a failure whose remarks name those
                                // entries, even when the activation request itself succeeds.
                                FeatureInfo feature = featureReader.TryGetDependentFeatures(featureId);                                
                                List<string> dependentFeatures = await this.DeployDependentFeaturesAsync(feature, targetPath, featureReader).ConfigureAwait(false);
                                string activateRequestUri = string.Empty;
                                // IsSite chooses which of the two request URI formats is used, so
                                // the feature is activated at the scope its definition declares.
                                if (feature.IsSite)
                                    activateRequestUri = string.Format(View.ata.jcc(), targetPath, feature.Id);
                                else
                                    activateRequestUri = string.Format(View.ata.jcd(), targetPath, feature.Id);

                                // The activation request is sent with empty content, and the
                                // response is disposed once both branches have finished with it.
                                using (HttpResponseMessage responseMessage = await RestApiHelper.CreateContentRequestAsync(string.Empty, activateRequestUri).ConfigureAwait(false))
                                {
                                    // Success needs both a success status and an empty dependency
                                    // list; anything else, including a successful request with
                                    // leftover dependencies, goes to the failure branch.
                                    if (responseMessage.IsSuccessStatusCode && dependentFeatures.Count() == 0)
                                    {
                                        await this._storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                                        {
                                            WebId = new Guid(this._newWebEntityValue),
                                            ListId = Guid.Empty,
                                            SourceUrl = web.Url,
                                            TargetUrl = targetPath,
                                            Action = View.ata.jce(),
                                            Object = feature.DisplayName,
                                            Status = responseMessage.IsSuccessStatusCode ? View.ata.hmp() : View.ata.jbx(),
                                            Remarks = responseMessage.IsSuccessStatusCode ? View.ata.jcg() : View.ata.jcf(),
                                            Category = View.ata.hnw()
                                        });
                                        if (responseMessage.IsSuccessStatusCode)
                                        {
                                            // Keeps any form digest returned by the target so that
                                            // later requests can reuse it.
                                            this._storageClient.TargetContext.CacheFormDigestIfAvailable(responseMessage);

                                            // Recording the ID makes later callbacks for the same
                                            // feature, in any letter case, skip it through the
                                            // case-insensitive check above.
                                            this._targetFeatureIds.Add(featureId);
                                            Interlocked.Increment(ref this._storageClient._statisticsReport._totalCompletedFeatures);
                                            this._storageClient.StatisticsReporter.Report(this._storageClient._statisticsReport);
                                        }
                                        replicationReport.PercentageCompleted = 100;
                                        replicationReport.UploadState = CMPackageCloudUploadState.Completed;                                                                           
                                    }
                                    else
                                    {
                                        // The server's own message is read only for 500 responses.
                                        // Other failures, and 500s with no readable message, fall
                                        // back to the generic text from View.ata.jch.
                                        string errorMessage = string.Empty;
                                        if (responseMessage.StatusCode == HttpStatusCode.InternalServerError)
                                            errorMessage = await this._storageClient.TargetContext.GetMessage(responseMessage).ConfigureAwait(false);

                                        if (string.IsNullOrWhiteSpace(errorMessage))
                                            errorMessage = View.ata.jch();

                                        // When dependencies remain, the remarks list them joined
                                        // with a separator instead of showing the HTTP error
                                        // message.
                                        await this._storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                                        {
                                            WebId = new Guid(this._newWebEntityValue),
                                            ListId = Guid.Empty,
                                            SourceUrl = web.Url,
                                            TargetUrl = targetPath,
                                            Action = View.ata.jce(),
                                            Object = feature.DisplayName,
                                            Status = View.ata.ύ(),
                                            Remarks = dependentFeatures.Count() > 0 ? string.Format(View.ata.hna(), View.ata.jci(), string.Join(View.ata.ibv(), dependentFeatures.ToArray())) : errorMessage,
                                            Category = View.ata.hnw()
                                        });
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, View.ata.jbl(), View.ata.jcj(), responseMessage.ReasonPhrase, string.Format(View.ata.jck(), featureId), errorMessage);
                                        replicationReport.UploadState = CMPackageCloudUploadState.Faulted;
                                    }
                                }
                                dependentFeatures = null;
                                feature = null;                                                                
                            }
                            catch (Exception ex)
                            {
                                // An exception marks only this feature Faulted; the enumeration
                                // goes on with the next feature.
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, View.ata.jbl(), View.ata.jcj(), ex.Message);
                                replicationReport.UploadState = CMPackageCloudUploadState.Faulted;
                            }
                            finally
                            {
                                // Runs for every feature that passed the filter, including ignored
                                // and faulted ones, so each feature gets a final progress report
                                // and a statistics snapshot.
                                this._storageClient.ProgressReporter.Report(replicationReport);                                
                                this._storageClient.StatisticsReporter.Report(this._storageClient._statisticsReport);                                
                            }
                        }
                    }
                },
                this._storageClient.Token).ConfigureAwait(false);
                processed = true;
                if (progressReport.UploadState != CMPackageCloudUploadState.Cancelled)
                {
                    progressReport.PercentageCompleted = 100;
                    progressReport.UploadState = CMPackageCloudUploadState.Completed;
                    // The Status text changes only on normal completion; a cancelled report keeps
                    // the text set at 25%.
                    progressReport.Status = View.ata.lio();
                }
            }
            catch (Exception ex)
            {
                // The overall report keeps whatever state it had reached, Preparing or InProgress,
                // and is still sent by the finally block.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, View.ata.jbl(), View.ata.jcj(), ex.Message);
            }
            finally
            {
                this._storageClient.ProgressReporter.Report(progressReport);
            }
            return processed;
        }

        /// <summary>
        /// Builds a map from each entry's internal name to a second node value and never throws. It
        /// returns whatever was collected, which is empty if the request itself fails.
        /// </summary>
        public async Task<Dictionary<string, string>> GetFieldCollection(string requestUri)
        {
            Dictionary<string, string> fieldCollection = new Dictionary<string, string>();
            try
            {               
                XPathDocument response = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(requestUri, true).ConfigureAwait(false);                
                foreach (XPathNavigator navigator in response.CreateNavigator().Select(View.ata.к(), SPOnlineClaimsContext.DefaultNamespaces))
                {
                    try
                    {
                        string internalName = navigator.SelectSingleNode(View.ata.ldb(), SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                        string choiceValue = navigator.SelectSingleNode(View.ata.ч(), SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();

                        // Entries with an empty or whitespace name are skipped, and for duplicate
                        // names the first entry wins. For example, two entries named Title keep
                        // the value of the first one.
                        if (!string.IsNullOrWhiteSpace(internalName) && !fieldCollection.ContainsKey(internalName))
                            fieldCollection.Add(internalName, choiceValue);                        
                    }
                    catch (Exception ex)
                    {
                        // A malformed entry is logged with its raw XML and skipped, so the
                        // remaining entries are still collected.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, View.ata.jbl(), View.ata.lil(), navigator.OuterXml, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, View.ata.jbl(), View.ata.lil(), ex.Message);
            }
            return fieldCollection;
        }

        /// <summary>
        /// Replicates every source field onto the target. Failures are logged rather than thrown,
        /// so the method completes normally either way.
        /// </summary>
        public async Task CreateFields(SPWebInfo web, string targetPath)
        {           
            try
            {                
                // The target's fields are loaded once, up front, and the same dictionary is handed
                // to every ReplicateSiteColumn call instead of being fetched again for each field.
                Dictionary<string, string> fieldCollection = await this.GetFieldCollection(string.Format(View.ata.іxkњѩ(), targetPath)).ConfigureAwait(false);                
                // One report object is shared by all fields and handed to ReplicateSiteColumn;
                // this method never sends it itself.
                CMPackageCloudUploadProgressReport progressReport = new CMPackageCloudUploadProgressReport()
                {
                    ActivityDate = DateTime.Now,
                    ProjectName = _storageClient.Project.Name,
                    UniqueID = Guid.NewGuid(),
                    WebID = new Guid(_newWebEntityValue),
                    BlobName = string.Format(View.ata.hna(), _storageClient.TargetContext.Web.Title, View.ata.hog()),
                    Path = web.Url,
                    SourceIndex = 1,
                    ObjectType = FileSystemObjectType.Column,
                    TargetPath = targetPath,
                    EntityState = JobEntityState.Replicate,
                    PercentageCompleted = 0,
                    UploadState = CMPackageCloudUploadState.Preparing
                };
                await web.GetFieldsAsync(async (field) =>
                {
                    try
                    {
                        // Counted for each source field before replication, so fields that fail
                        // still add to _totalColumns.
                        Interlocked.Increment(ref this._storageClient._statisticsReport._totalColumns);
                        await this.ReplicateSiteColumn(web, targetPath, field, progressReport, fieldCollection).ConfigureAwait(false);
                    }
                    catch (Exception ex)
                    {
                        // A failure on one field is logged with its display name and the web URL,
                        // and enumeration continues with the next field.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, View.ata.jbl(), View.ata.jca(), field.DisplayName, web.Url, ex.Message);
                    }
                }, this._storageClient.Token);
            }
            catch (Exception ex)
            {
                // Reached when the target field list, the report setup or the enumeration itself
                // throws; the error is logged and nothing further is attempted.
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, View.ata.jbl(), View.ata.jbo(), ex.Message);
            }                        
        }
    }    
}
