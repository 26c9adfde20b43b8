/*
 * Copies a source list's columns onto a target web and reports progress through one mutable
 * progress record. ReplicateListAsync checks the storage client's CanProceed flag, makes sure the
 * target list exists, and reads field definitions fetched for targetPath and _listTitle into a map
 * keyed by internal name. It then walks the source fields once to record lookup-style names,
 * collect calculated fields and log each field. Only the collected calculated fields then go one
 * at a time to ReplicateFieldAsync, together with the maps and lists built during that walk.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.XPath;
using Newtonsoft.Json.Linq;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {        
        public async Task ReplicateListAsync(ISPListInfo list)
        {
            // One report instance is reused for the whole run: later steps change its percentage,
            // state and status and report it again, and UniqueID is new for each call.
            var cloudProgressInfo = new CMPackageCloudUploadProgressReport
            {
                ActivityDate = DateTime.Now,
                ProjectName = _storageClient.Project.Name,
                UniqueID = Guid.NewGuid(),
                WebID = targetWeb.ID,
                BlobName = string.Format(ata.hna(), list.Title, ata.lie()),
                Path = _contextUrl,
                SourceIndex = 1,
                ObjectType = Pelvera.DocKIT.Core.Azure.FileSystemObjectType.Column,
                TargetPath = targetWeb.Url,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };
            var targetPath = targetWeb.Url;
            try
            {
               

                LogService.Trace(() => { LogService.TraceHeader(list.Url.Replace("/", @"\")); });
                // When the client cannot proceed, nothing is created or read. The record is marked
                // Cancelled at 0 percent and is reported only by the finally block.
                if (_storageClient.CanProceed == false)
                {
                    LogService.Trace(() => { LogService.TraceHeader(ia.hhj() + list.Title); });
                    cloudProgressInfo.PercentageCompleted = 0;
                    cloudProgressInfo.UploadState = CMPackageCloudUploadState.Cancelled;
                }
                else
                {
                    // Progress stages are 25 after this check, 50 once the field definitions are
                    // read, and 100 on completion.
                    cloudProgressInfo.PercentageCompleted = 25;
                    cloudProgressInfo.UploadState = CMPackageCloudUploadState.InProgress;
                    cloudProgressInfo.Status = ata.lnp();
                    _storageClient.ProgressReporter.Report(cloudProgressInfo);
                    _storageClient._statisticsReport._replicationText = string.Format(ata.lnq());
                    _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                    // The list-creation call receives the source parent web and the target URL and
                    // returns a task, which is awaited separately below.
                    var exists = CreateListIfNotExists(list.ParentWeb, targetPath);
                    // The list-creation task is awaited before the field-definition download, so
                    // the target list exists before its fields are read and before any calculated
                    // field is recreated under listPath.
                    await exists;
                   
                    var listFieldCollection = new Dictionary<string, string>();
                    var bigResultTask = SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(string.Format(ata.lnr(), targetPath, _listTitle), true);
                    var xmlResponse = await bigResultTask;

                    // Each selected node yields one key/value pair. Dictionary.Add throws on a
                    // repeated key, and that exception reaches the outer catch, so the run ends
                    // Faulted.
                    var fieldsNodeCollection = xmlResponse.CreateNavigator().Select(ata.к(), SPOnlineClaimsContext.DefaultNamespaces);
                    foreach (XPathNavigator navigator in fieldsNodeCollection)
                    {
                        listFieldCollection.Add((navigator.SelectSingleNode(ata.ldb(), SPOnlineClaimsContext.DefaultNamespaces)) .EnsureAvailability(ata.ldc()).Value, (navigator.SelectSingleNode(ata.ч(), SPOnlineClaimsContext.DefaultNamespaces)).EnsureAvailability(ata.hkn()).Value);
                    }

                    cloudProgressInfo.PercentageCompleted = 50;
                    cloudProgressInfo.Status = ata.lnp();
                    _storageClient.ProgressReporter.Report(cloudProgressInfo);

                    var listPath = string.Format(ata.hmu(), targetPath, _listTitle);
                    var bcsfields = new Dictionary<string, bool>();
                    var bcsSecondryfields = new Dictionary<string, bool>();
                    var failedLookupFields = new List<string>();
                    List<ISPFieldInfo> calculatedFields = new List<ISPFieldInfo>();
                    var nonLoggerDependentFields = new List<string>();                    

                    // The callback sorts each field it receives. This pass only fills bcsfields,
                    // bcsSecondryfields and calculatedFields and writes log lines; no field is
                    // replicated here.
                    await list.GetFieldsAsync(async field =>
                    {
                        // Internal names containing the encoded colon mark these fields.
                        // bcsfields.Add throws if two such fields share a display name, and that
                        // also ends the run as Faulted.
                        if (field.InternalName.Contains(@"_x003a_"))
                        {
                            bcsfields.Add(field.DisplayName, true);
                            // FirstOrDefault returns a default pair whose Value is null when no
                            // key matches, which is what the null check below relies on.
                            var internalField = listFieldCollection.FirstOrDefault(c => c.Key == field.InternalName);
                            if (internalField.Value != null)
                            {
                                LogService.ActiveLogWriter.WriteLine(Guid.Empty, ei.а90(), ei.llw(), iп.lkf(), field.InternalName + $@" :: {field.Schema.InnerText}");
                                // The ContainsKey guard keeps repeated values from throwing,
                                // unlike the Add on bcsfields above.
                                if (!bcsSecondryfields.ContainsKey(internalField.Value))
                                {
                                    bcsSecondryfields.Add(internalField.Value, true);
                                }
                            }
                        }
                        if (field.FieldTypeKind == FieldType.Calculated.ToString())
                        {
                            calculatedFields.Add(field);
                        }
                        // Every field except this one internal name gets a single summary log
                        // line. The named field instead logs full details of its list and of
                        // itself, including the Type attribute of its schema.
                        if (field.InternalName != "OrderWeightProfessiona")
                        {
                            bool isCreated = false;
                            await Task.Run(() =>
                            {
                                LogService.ActiveLogWriter.WriteLine(Guid.Empty, ei.а90(), string.Format(iп.hhn(), list.ParentWeb.Url, list.Title, field.InternalName, field.DisplayName, field.Group, isCreated ? ia.lmj() : ia.lmi()));
                            });
                        }
                        else
                        {                            
                            await Task.Run(() =>
                            {
                                LogService.ActiveLogWriter.WriteLine(Guid.Empty, ei.а90(), string.Format(iп.hht(), list.Name, list.Id, list.Title, list.Url, list.ParentWeb.Url, list.ParentWeb.Title));

                                LogService.ActiveLogWriter.WriteLine(Guid.Empty, ei.а90(), string.Format(iп.hhu(), field.Name, field.InternalName, field.DisplayName, field.Description, field.Schema.Attributes["Type"].Value));
                            });
                        }
                    }, _storageClient.Token);

                    // Calculated fields are replicated in collection order and each call is
                    // awaited before the next starts. The shared collections are passed in, so
                    // every call sees the complete BCS maps and can append to failedLookupFields
                    // and nonLoggerDependentFields.
                    foreach (ISPFieldInfo field in calculatedFields)
                    {
                        await ReplicateFieldAsync(field, list, targetPath, failedLookupFields, cloudProgressInfo, listFieldCollection, listPath, nonLoggerDependentFields, bcsfields, bcsSecondryfields);
                    }

                    cloudProgressInfo.PercentageCompleted = 100;
                    cloudProgressInfo.UploadState = CMPackageCloudUploadState.Completed;
                    cloudProgressInfo.Status = ata.lns();
                }
            }
            catch (Exception ex)
            {
                // Errors are logged, not rethrown, so callers tell a failed run from a successful
                // one through the reported state, which is set to Faulted here.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.hki(), ata.lnb(), ex.Message);
                // PercentageCompleted is left at the last stage reached, so the final report shows
                // how far the run got before the error.
                cloudProgressInfo.UploadState = CMPackageCloudUploadState.Faulted;
            }
            finally
            {
                // This runs on the cancelled, completed and faulted paths alike, so the last state
                // is always reported exactly once at the end.
                _storageClient.ProgressReporter.Report(cloudProgressInfo);
            }
        }
    }
}
