/*
 * Reads validation and calculated-column formulas out of field schema XML, rewrites query XML
 * without namespaces, and runs the whole schema replication for one list. MirrorSchema stores the
 * source list and target path in instance fields, then runs MirrorList, permissions, fields,
 * views, content types and a cache step in that order. The later steps read state such as _listid
 * and targetWeb, which are used only after the list step succeeds. Progress goes out through a
 * per-list progress report and through the storage client's shared statistics report, and
 * CanProceed is polled between stages to detect cancellation. The helper classes catch their own
 * exceptions, log them, and return empty or null values instead.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Linq;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        private sealed partial class FieldValidation
        {
            /// <summary>
            /// Copies the node into an XmlDocument element so that the Validation child and its
            /// message attribute can be read by name. Only a direct child of the node is examined,
            /// not deeper descendants.
            /// </summary>
            public static FieldValidation GetValidationFormulas(XElement node)
            {
                string validationMessage = string.Empty;
                string validationFormula = string.Empty;
                try
                {
                    XmlElement fieldElement = new XmlDocument().ReadNode(node.CreateReader()) as XmlElement;
                    if (fieldElement != null)
                    {
                        XmlElement validationElement = fieldElement[Constants.Node.Validation];
                        if (validationElement != null)
                        {
                            validationFormula = validationElement.InnerText;
                            if (validationElement.HasAttribute(Constants.Node.MessageAttribute))
                                validationMessage = validationElement.Attributes[Constants.Node.MessageAttribute].Value;
                        }
                    }
                    // A blank formula makes both values null even when a message attribute was
                    // present, so on this path a message never comes back without a formula.
                    if (string.IsNullOrWhiteSpace(validationFormula))
                    {
                        validationMessage = null;
                        validationFormula = null;
                    }
                    return new FieldValidation { ValidationMessage = validationMessage, ValidationFormula = validationFormula };
                }
                catch (Exception exp)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.General.SPOnlineListReplicator, Constants.General.GetValidationFormulas, exp.Message);
                }
                // Reached only after an exception, and here formula and message are nulled
                // independently. A message read before the failure can therefore be returned
                // alongside a null formula.
                if (string.IsNullOrWhiteSpace(validationFormula))
                    validationFormula = null;
                if (string.IsNullOrWhiteSpace(validationMessage))
                    validationMessage = null;
                return new FieldValidation { ValidationMessage = validationMessage, ValidationFormula = validationFormula };
            }

            /// <summary>
            /// Parses the field's SchemaXml and hands the element to the XElement overload.
            /// Malformed or null schema text is logged and yields an instance with both values
            /// null.
            /// </summary>
            public static FieldValidation GetValidationFormulas(ISPFieldInfo field)
            {
                XElement fieldNode;
                try
                {
                    fieldNode = XElement.Parse(field.SchemaXml);
                }
                catch (Exception exp)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.General.SPOnlineListReplicator, Constants.General.GetValidationFormulas, exp.Message);
                    return new FieldValidation { ValidationMessage = null, ValidationFormula = null };
                }
                return GetValidationFormulas(fieldNode);
            }

            /// <summary>
            /// Returns the inner text of the Formula child, or an empty string when there is no
            /// such child or reading fails. Unlike the validation reader, it returns empty rather
            /// than null for a missing value.
            /// </summary>
            public static string GetCalculatedColumnFormula(XElement node)
            {
                string formula = string.Empty;
                try
                {
                    XmlElement fieldElement = new XmlDocument().ReadNode(node.CreateReader()) as XmlElement;
                    if (fieldElement != null)
                    {
                        XmlElement formulaElement = fieldElement[Constants.Node.Formula];
                        if (formulaElement != null)
                            return formulaElement.InnerText;
                    }
                }
                catch (Exception exp)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.General.SPOnlineListReplicator, Constants.General.GetCalculatedColumnFormula, exp.Message);
                }
                return formula;
            }
        }

        private sealed class XmlQueryHelper
        {
            /// <summary>
            /// Parses the query text, rebuilds it with every element renamed to its local name,
            /// drops an xmlns attribute left on the root, and returns the re-serialized, trimmed
            /// XML. Any parse error is logged and yields an empty string, so an empty result means
            /// the input could not be processed.
            /// </summary>
            public static string RemoveNameSpace(string query)
            {
                string result = string.Empty;
                try
                {
                    XElement strippedNode = StripNamespace(XElement.Parse(query));
                    XmlElement queryElement = new XmlDocument().ReadNode(strippedNode.CreateReader()) as XmlElement;
                    if (queryElement != null)
                    {
                        // StripNamespace copies attributes unchanged, so a default namespace
                        // declaration on the root can still be present here. Only the root's
                        // declaration is removed, not those on child elements.
                        if (queryElement.HasAttribute(Constants.Node.XmlnsAttribute))
                            queryElement.RemoveAttribute(Constants.Node.XmlnsAttribute);
                        // Reading the element back through a navigator subtree gives an XElement
                        // whose ToString produces indented XML; Trim removes only outer
                        // whitespace.
                        result = XElement.Load(queryElement.CreateNavigator().ReadSubtree()).ToString().Trim();
                    }
                }
                catch (Exception exp)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.General.XmlQueryHelper, Constants.General.RemoveNameSpace, exp.Message);
                }
                return result;
            }

            /// <summary>
            /// Recursively rebuilds the tree using local names only. A leaf keeps its text value
            /// and attributes. An element with children keeps its attributes and its rebuilt child
            /// elements, but text or comments sitting between those children are not carried over.
            /// </summary>
            private static XElement StripNamespace(XElement node)
            {
                if (!node.HasElements)
                {
                    XElement strippedNode = new XElement(node.Name.LocalName);
                    strippedNode.Value = node.Value;
                    foreach (XAttribute attribute in node.Attributes())
                        strippedNode.Add(attribute);
                    return strippedNode;
                }
                return new XElement(node.Name.LocalName, node.Attributes(), node.Elements().Select(c => StripNamespace(c)));
            }
        }

        /// <summary>
        /// Returns the outcome of replicating one list's schema. The same ReplicationResult carries
        /// MirrorList's remarks, status and flag and is the object returned on every path.
        /// </summary>
        public async Task<ReplicationResult> MirrorSchema(ISPListInfo list, string targetPath)
        {
            _sourceList = list;
            _targetPath = targetPath;
            // Uri resolution decides the path. A list URL starting with a slash replaces the web
            // URL's whole path, while one without a leading slash replaces only the web URL's last
            // segment unless that URL ends in a slash.
            _contextUrl = new Uri(new Uri(_sourceList.ParentWeb.Url), _sourceList.Url).OriginalString;

            // The report starts in Preparing at 0 percent, with an empty web ID and a new random
            // ID. Once MirrorList succeeds, these are replaced with the target web ID and the list
            // ID.
            CMPackageCloudUploadProgressReport progressReport = new CMPackageCloudUploadProgressReport
            {
                ActivityDate = DateTime.Now,
                ProjectName = _storageClient.Project.Name,
                UniqueID = Guid.NewGuid(),
                WebID = Guid.Empty,
                BlobName = string.Format(Resource.TimestampLogFileNameFormat, list.Title, Resource.ListReplicationLog),
                Path = _contextUrl,
                SourceIndex = 1,
                ObjectType = FileSystemObjectType.List,
                TargetPath = _targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };

            var result = new ReplicationResult();
            // This cancellation check runs before the try block. The report set to Cancelled is
            // never sent, the statistics are not reset, and the final registry commit does not
            // run.
            if (!_storageClient.CanProceed)
            {
                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID, Constants.General.SPOnlineListReplicator, Constants.General.MirrorSchema, list.Url, targetPath, Resource.CloudPartnerContainer));
                progressReport.PercentageCompleted = 0;
                progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                result.StatusMessage = ReplicationState.Cancelled;
                return result;
            }

            try
            {
                // Stamps the shared statistics report with the list category and title; the
                // finally block resets both.
                _storageClient._statisticsReport.ReplicationCategory = Pelvera.DocKIT.Core.Azure.ReplicationCategory.List;
                _storageClient._statisticsReport.ReplicationTitle = list.Title;
                _storageClient._statisticsReport._statusMsg = string.Format(Resource.ExportingList, list.Title);
                _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

                // The list is mounted and awaited before MirrorList and every later stage reads
                // from it.
                await list.MountAsync();

                // Captured before MirrorList runs. Together with the migration option, it decides
                // whether an update audit entry is written.
                var hasListExist = _parentContainer != null;
                var listResult = await MirrorList(list, _targetPath, targetWeb.Url);
                result.Remarks = listResult.Remarks;
                result.StatusMessage = listResult.StatusMessage;
                result.Result = listResult.Result;
                if (result.Result)
                {
                    result.Result = true;
                    // The counters are fields on the storage client's statistics report rather
                    // than on this replicator, and they are incremented atomically. Both the list
                    // total and the completed-library total rise by one for each successful list.
                    Interlocked.Increment(ref _storageClient._statisticsReport._totalLists);
                    Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedLibraries);
                    _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

                    // These fields are only read after MirrorList succeeds and are assumed to be
                    // set by then. _listid must be a parseable Guid string, or the constructor
                    // throws and the catch marks the report Faulted.
                    progressReport.WebID = targetWeb.ID;
                    progressReport.UniqueID = new Guid(_listid);
                    progressReport.TargetPath = this.targetListUrl;
                    progressReport.PercentageCompleted = 25;
                    progressReport.ActionResult = 1;
                    progressReport.UploadState = CMPackageCloudUploadState.InProgress;
                    // An Update audit entry is written only when a parent container was present
                    // and the list is not set to be deleted and recreated. With DeleteAndCreate,
                    // or with no container, nothing is audited here.
                    if (hasListExist && _entityResult.ListOptions.MigrationOption != ListMigrationOption.DeleteAndCreate)
                    {
                        progressReport.Status = Constants.EntityStatus.NewStatus;
                        await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation()
                        {
                            WebId = targetWeb.ID,
                            ListId = new Guid(_listid),
                            SourceUrl = _contextUrl,
                            TargetUrl = targetPath,
                            Action = Constants.Actions.UpdateAction,
                            Object = list.Title,
                            Status = Constants.EntityStatus.Successful,
                            Remarks = progressReport.Status,
                            Category = Resource.ListReplicationLog,
                        });
                    }
                    // Builds the per-list log folder under the project's timestamp logs folder,
                    // nested as web ID and then list ID.
                    var logFolderPath = Path.Combine(_storageClient.Project.TimestampLogsFolder, this.targetWeb.ID.ToString(), this._listid);
                    if (!Directory.Exists(logFolderPath))
                        Directory.CreateDirectory(logFolderPath);
                    // A return inside try still runs finally, so the Cancelled report is sent and
                    // the statistics are reset, but CommitRegistryAsync after the finally block is
                    // skipped.
                    if (!_storageClient.CanProceed)
                    {
                        LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID, Constants.General.SPOnlineListReplicator, Constants.General.MirrorSchema, list.Url, targetPath, Resource.CloudPartnerContainer));
                        progressReport.PercentageCompleted = 0;
                        progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                        result.StatusMessage = ReplicationState.Cancelled;
                        return result;
                    }
                    if (Product.Project.ListElement.Permission)
                    {
                        _storageClient._statisticsReport._statusMsg = string.Format(Resource.ExportingPermissionOnLists);
                        _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

                        // SharePoint 2007 sites go through a separate permission-mirroring
                        // routine, and every other version family uses MirrorListPermissions.
                        if (list.Context.VersionFamily == SPVersionFamily.SharePoint2007)
                            await MirrorSPMOSSListPermissions(list, _targetPath);
                        else
                            await MirrorListPermissions(list, _targetPath);
                    }
                    if (Product.Project.ListElement.Columns)
                    {
                        _storageClient._statisticsReport._statusMsg = string.Format(Resource.ExportingColumnOnLists, list.Title);
                        _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                        await MirrorFields(list);
                    }
                    {
                        // Views are mirrored unconditionally. Permissions, columns and content
                        // types each depend on a project setting, and content types also require
                        // the list to allow them.
                        _storageClient._statisticsReport._statusMsg = string.Format(Resource.ExportingViewOnLists, list.Title);
                        _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                        await MirrorViews();
                    }
                    if (Product.Project.ListElement.ContentTypes && list.AllowContentTypes)
                    {
                        _storageClient._statisticsReport._statusMsg = string.Format(Resource.ExportingContentTypeOnLists, list.Title);
                        _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                        await MirrorListContentTypes(list);
                    }
                    // A null cache store is only logged. The run still proceeds to the success
                    // message, and result.Result stays true.
                    var cacheStore = await ReplicateListsToCache(new Guid(_listid));
                    if (cacheStore == null)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.General.SPOnlineListReplicator, Constants.General.MirrorSchema, Resource.UnableToStoreListInformation, _listid, list.Title, list.Url, targetPath);
                    }
                    {
                        _storageClient._statisticsReport._replicationText = string.Format(Resource.ReplicationSucceeded, list.Title);
                        _storageClient._statisticsReport._statusMsg = string.Empty;
                        _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                    }
                }
                // Reached whether or not MirrorList succeeded. Unlike the earlier check inside the
                // success branch, this one also clears the replication and status texts before
                // returning.
                if (!_storageClient.CanProceed)
                {
                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID, Constants.General.SPOnlineListReplicator, Constants.General.MirrorSchema, list.Url, targetPath, Resource.CloudPartnerContainer));
                    progressReport.PercentageCompleted = 0;
                    progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                    _storageClient._statisticsReport._replicationText = string.Empty;
                    _storageClient._statisticsReport._statusMsg = string.Empty;
                    _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                    result.StatusMessage = ReplicationState.Cancelled;
                    return result;
                }
                // Also reached when MirrorList returned false. The report then ends as Completed
                // at 100 percent while result.Result stays false and result carries MirrorList's
                // status.
                progressReport.PercentageCompleted = 100;
                progressReport.UploadState = CMPackageCloudUploadState.Completed;
            }
            catch (Exception exp)
            {
                // result.Result keeps whatever value it had when the exception was thrown.
                // _remarks accumulates messages across calls and becomes the report remarks in the
                // finally block.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.General.SPOnlineListReplicator, Constants.General.MirrorSchema, exp.Message);
                _remarks = _remarks + exp.Message;
                result.Remarks = exp.Message;
                // Faulted replaces whatever upload state was set before, and the percentage keeps
                // the value reached before the exception. For example, a failure thrown after
                // MirrorList succeeded leaves the report at 25 percent and Faulted.
                progressReport.UploadState = CMPackageCloudUploadState.Faulted;
            }
            finally
            {
                progressReport.Remarks = _remarks;
                // Inside the try, every path sends and records the report once per call, including
                // success, the later cancellations and failure, using whatever state was set last.
                _storageClient.ProgressReporter.Report(progressReport);
                _storageClient._tracker.WriteActivity(progressReport);
                _storageClient._statisticsReport.ReplicationCategory = Pelvera.DocKIT.Core.Azure.ReplicationCategory.None;
                _storageClient._statisticsReport._replicationTitle = string.Empty;
                _storageClient._statisticsReport._replicationText = string.Empty;
                _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
            }
            // Runs only when the try block finishes without an early return. This includes the
            // Faulted path, because the exception is caught rather than rethrown.
            await _storageClient.CommitRegistryAsync(null);
            return result;
        }
    }
}
