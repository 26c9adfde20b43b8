/*
 * Replicates three parts of a source SharePoint list onto the target web: its views, a folder
 * named after the list, and the alerts users hold on it. Each Replicate method builds a
 * CMPackageCloudUploadProgressReport, checks _storageClient.CanProceed for cancellation, and
 * reports 25 percent, then 50 or 100 percent, through the storage client's progress reporter. Once
 * a method enters its try block, the finally block sends whatever state the report last held. The
 * methods share the class fields targetWeb, _listid, _contextUrl and _storageClient. The existence
 * helpers compare view titles or folder names with the list title after FormReplaceChars has
 * transformed it.
 */
using System;
using System.IO;
using System.Xml.XPath;
using System.Net.Http;
using System.Xml.Serialization;
using System.Collections.Generic;
using System.Windows.Markup;
using System.Windows;
using System.Data;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DMS;
using Pelvera.DocKIT.Utilities;
using Newtonsoft.Json;
using QuanoVex;
using Pelvera.DocKIT.UX;
using Microsoft.SharePoint.Client.UserProfiles;
using System.Diagnostics;
using System.Reflection.Emit;
using Microsoft.WindowsAzure.Storage.Core.Auth;
using Microsoft.WindowsAzure.Storage.File;
using Microsoft.WindowsAzure.Storage.Blob;
using System.Runtime.Remoting.Channels;
using System.Security;
using System.Security.AccessControl;
using System.Security.Principal;
using Microsoft.WindowsAzure.Storage.Table;
using Microsoft.WindowsAzure.Storage;
using System.Data.SQLite;
using System.Security.Cryptography.X509Certificates;
using Stream = System.IO.Stream;
using FileSystemObjectType = Pelvera.DocKIT.Core.Azure.FileSystemObjectType;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.Win32;

namespace Pelvera.DocKIT.Core.SharePoint {
    public partial class SPOnlineListReplicator {

        /// <summary>
        /// Returns true when any view of the list has a title equal, ignoring case, to the list
        /// title after FormReplaceChars. The loop does not stop at the first match, and an empty
        /// view collection gives false.
        /// </summary>
        public async Task<bool> IsViewExistsAsync(ISPListInfo list) {
            bool _isviewexists = false;
            SPViewCollection vcol = list.GetViews();
            // The collection is loaded and the query is run on the source claims context before
            // the loop, so the loop reads the values fetched by that round trip.
            vcol.Load();
            await _sourceSPClaimscontext.ExecuteQueryAsync();
            foreach (SPView sview in vcol) {
                if (string.Equals(sview.Title, 
                    _storageClient.FormReplaceChars(list.Title, "/", "_", "&", "_", " ", "", "(", "_", ")", "_", "&", "_", "%", "_", "#", "_", ":", "_"),
                    StringComparison.InvariantCultureIgnoreCase)) {
                    _isviewexists = true;
                }
            }
            return _isviewexists;
        }

        /// <summary>
        /// Uses the same pattern as IsViewExistsAsync, but compares folder names instead of view
        /// titles. ReplicateFolders relies on it to skip creating a folder that already exists.
        /// </summary>
        public async Task<bool> IsFolderExistsAsync(ISPListInfo list) {
            bool _isviewexists = false;
            SPFolderCollection col = list.GetFolders();
            col.Load();
            await _sourceSPClaimscontext.ExecuteQueryAsync();
            foreach (SPFolder sview in col) {
                if (string.Equals(sview.Name,
                    _storageClient.FormReplaceChars(list.Title, "/", "_", "&", "_", " ", "", "(", "_", ")", "_", "&", "_", "%", "_", "#", "_", ":", "_"),
                    StringComparison.InvariantCultureIgnoreCase)) {
                    _isviewexists = true;
                }
            }
            return _isviewexists;
        }

        /// <summary>
        /// Returns true if any content type id, as a string, starts with "0x010200" ignoring case.
        /// An empty content type collection gives false.
        /// </summary>
        public async Task<bool> IsContentTypeExistsAsync(ISPListInfo list) {
            bool iscontentTypeExists = false;
            foreach (var item in list.ContentTypes) {
                // The one-millisecond delay makes each iteration await once. It does not change
                // the result.
                await Task.Delay(1);
                if (item.Id.ToString().StartsWith("0x010200", StringComparison.InvariantCultureIgnoreCase)) {
                    iscontentTypeExists = true;
                }
            }
            return iscontentTypeExists;
        }
        #region implementation
        /// <summary>
        /// Reads the view titles the target list already has through REST. It then passes each
        /// source view not yet mapped in targetListCache to WebSvcResolver, and registers a mapping
        /// when the response holds no Fault.
        /// </summary>
        public async Task ReplicateViews(ISPListInfo list, SPListCache targetListCache) {
            var targetPath = targetWeb.Url;
            List<string> viewCollection = null;
            // The report is built before the try so the finally block can send it in any state.
            // For a list titled "Docs" the blob name is "Docs_views.xml". new Guid(_listid) throws
            // FormatException here, outside the try, if _listid is not a GUID string.
            var progressReport = new CMPackageCloudUploadProgressReport {
                ActivityDate = DateTime.Now,
                ProjectName = _storageClient.Project.Name,
                UniqueID = new Guid(_listid),
                WebID = targetWeb.ID,
                BlobName = string.Format("{0}_{1}.xml", list.Title, "views"),
                Path = _contextUrl,
                SourceIndex = 1,
                ObjectType = FileSystemObjectType.View,
                TargetPath = targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };

            try {
                LogService.Trace(() => {
                    LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID, "SharePoint", "List/Site",
                     new string[] {"started", list.Url});
                });
                // On cancellation the report is set to Cancelled at 0 percent. The return runs
                // inside the try, so the finally block still reports that state.
                var canproceed = _storageClient.CanProceed;
                if (!canproceed) {
                    LogService.Trace(() => {
                        LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID, "SharePoint", "List/Site",
                        new string[] { "Job cancellation detected", targetPath, "terminating the replicate thread" });
                    });

                    progressReport.PercentageCompleted = 0;
                    progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                    return;
                }
                // Reaching 25 percent means the cancellation check passed. The statistics reporter
                // is also told which list's views have started.
                progressReport.PercentageCompleted = 25;
                progressReport.UploadState = CMPackageCloudUploadState.InProgress;
                progressReport.Status = "Replicating";
                _storageClient.ProgressReporter.Report(progressReport);
                _storageClient._statisticsReport._replicationText = string.Format("List Views Replication {0} started", list.Title);
                _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

                // For target web URL W and list id L, this requests W/_api/web/lists('L')/views on
                // the current claims context.
                XPathDocument _listDoc = (await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(string.Format("{0}/_api/web/lists('{1}')/views", targetPath, _listid), true));
                // Each d/results/element node is one existing target view. Its Title attribute is
                // collected into viewCollection, which is passed to CreateXPathDocument below.
                XPathNodeIterator iterator = _listDoc.CreateNavigator().Select("d/results/element", SPOnlineClaimsContext.DefaultNamespaces);
                viewCollection = new List<string>();
                foreach (XPathNavigator item in iterator) {
                    viewCollection.Add(item.SelectSingleNode("@Title", SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty());
                }
                progressReport.PercentageCompleted = 50;
                progressReport.Status = "Replicating";
                _storageClient.ProgressReporter.Report(progressReport);
                string requestUri = string.Format(@"{0}/_api/web/lists('{1}')/views", targetPath, _listid);
                CMPackageCloudStorageClient.AuditInformation auditLogInfo = new CMPackageCloudStorageClient.AuditInformation();
                // The callback runs once per source view and receives the job token. Views already
                // recorded in targetListCache are skipped, so a rerun does not replicate them
                // again.
                await list.GetViewsAsync(async (view) => {
                    if (!targetListCache.IsViewMapInformationExists(view)) {
                        XPathDocument document =
                            _storageClient.TargetContext.WebSvcResolver(requestUri).CreateXPathDocument(view.Properties, viewCollection,
                                      "Extension", view.Properties.GetAttribute("DefaultViewUrl", ""));
                        // A mapping is registered only when the response has no root Fault
                        // element. A faulted view is passed over silently.
                        if (document.CreateNavigator().Select("/Fault", SPOnlineClaimsContext.DefaultNamespaces).Count == 0) {
                            await _storageClient._replicatorMetadata.RegisterMapping(view, document);
                        }
                    }


                }, _storageClient.Token);
                // Completed is set only after every view callback returns. An exception skips
                // this, so the finally block reports the last state (InProgress at 50 percent)
                // after the message is logged under an empty Guid.
                progressReport.PercentageCompleted = 100;
                progressReport.UploadState = CMPackageCloudUploadState.Completed;
                progressReport.Status = "Replicating";
            } catch (Exception ex) {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SharePoint", "List/Site",
                                                                  new string[] { ex.Message });
            } finally {
                _storageClient.ProgressReporter.Report(progressReport);
            }
        }

        /// <summary>
        /// Creates, on the target, a folder named after the list, beside the list under the URL's
        /// parent path. This happens only for DocumentLibrary or MySiteDocumentLibrary base types
        /// that have a content type named "Folder" and no matching folder yet. In every other case
        /// the method returns without sending any progress report.
        /// </summary>
        public async Task ReplicateFolders(ISPListInfo list, SPListCache targetListCache) {


            // Base type and content types come from the source selector's copy of the list, found
            // by parent web id and list id, and not from the list argument.
            var _list = _storageClient.SourceContext.Selector.GetList(list.ParentWeb.ID, list.Id);
            if( string.Equals(_list.BaseType,"DocumentLibrary", StringComparison.InvariantCultureIgnoreCase) ||
                string.Equals(_list.BaseType, "MySiteDocumentLibrary", StringComparison.InvariantCultureIgnoreCase)) {
                // The "Folder" name test is case-sensitive, unlike the base type comparison above.
                if (_list.ContentTypes.Where(c => c.Name.Equals("Folder")).Count() == 0) return;

                if (await IsFolderExistsAsync(list)) return;

                // The parent folder is found by removing the last "/" segment from the list
                // URL. For "/sites/a/Docs", this gives "/sites/a".
                SPFolderInfo _siteFolder = new SPFolderInfo(_storageClient.TargetContext, list.Url.Substring(0, Math.Max(list.Url.LastIndexOf('/'), 0)));
                // The parent folder is filled before CreateFolder is called on it below.
                _siteFolder.Fill(SPFolderFillOption.None);
                var targetPath = targetWeb.Url;
                Guid listId = new Guid(_listid);
                // A new Guid in the blob name gives each call a distinct name, for example
                // "fl_Docs_<guid>.xml" for a list titled "Docs".
                var progressReport = new CMPackageCloudUploadProgressReport {
                    ActivityDate = DateTime.Now,
                    ProjectName = _storageClient.Project.Name,
                    UniqueID = new Guid(_listid),
                    WebID = targetWeb.ID,
                    BlobName = string.Format("fl_{0}_{1}.xml", _list.Title, Guid.NewGuid()),
                    Path = _contextUrl,
                    SourceIndex = 1,
                    ObjectType = FileSystemObjectType.View,
                    TargetPath = targetPath,
                    EntityState = JobEntityState.Replicate,
                    PercentageCompleted = 0,
                    UploadState = CMPackageCloudUploadState.Preparing
                };

                try {
                    LogService.Trace(() => {
                        LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID, "SharePoint", "List/Site",
                         new string[] { "started", list.Url});
                    });
                    // Cancellation is handled the same way as in ReplicateViews: the report is set
                    // to Cancelled at 0 percent and the finally block sends it.
                    var canproceed = _storageClient.CanProceed;
                    if (!canproceed) {
                        LogService.Trace(() => {
                            LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID, "SharePoint", "List/Site",
                            new string[] { "Job cancellation detected", targetPath, "terminating the replicate thread" });
                        });

                        progressReport.PercentageCompleted = 0;
                        progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                        return;
                    }
                    progressReport.PercentageCompleted = 25;
                    progressReport.UploadState = CMPackageCloudUploadState.InProgress;
                    progressReport.Status = "Replicating";
                    _storageClient.ProgressReporter.Report(progressReport);
                    _storageClient._statisticsReport._replicationText = string.Format("{0} started", _list.Title);
                    _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);

                    // Reads the target list's own REST entry, W/_api/web/lists('L'), before the 50
                    // percent report.
                    XPathDocument _listDoc = (await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(string.Format("{0}/_api/web/lists('{1}')", targetPath, _listid), true));
                    XPathNodeIterator iterator = _listDoc.CreateNavigator().Select("d", SPOnlineClaimsContext.DefaultNamespaces);

                    progressReport.PercentageCompleted = 50;
                    progressReport.Status = "Replicating";
                    _storageClient.ProgressReporter.Report(progressReport);
                    
                    
                    string requestUri = string.Format(@"{0}/_api/web/lists('{1}')/rootfolder/", targetPath, _listid);
                    CMPackageCloudStorageClient.AuditInformation auditLogInfo = new CMPackageCloudStorageClient.AuditInformation();

                    // The folder name is the list title passed through FormReplaceChars with the
                    // "/" and "&" arguments.
                    _siteFolder.CreateFolder(_storageClient.FormReplaceChars(list.Title, "/", "_", "&", "_"));

                    progressReport.PercentageCompleted = 100;
                    progressReport.UploadState = CMPackageCloudUploadState.Completed;
                    progressReport.Status = "Replicating";
                } catch (Exception ex) {
                    // Unlike the other handlers in this file, this one logs ex.ToString(), so the
                    // stack trace is kept along with the message.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SharePoint", "SPPackageServiceAgent.cs ReplicateFolders",
                                                                      new string[] { ex.ToString() });
                } finally {
                    _storageClient.ProgressReporter.Report(progressReport);
                }

            }


        }

        /// <summary>
        /// A list whose title is null, empty or whitespace is skipped with no report at all.
        /// Otherwise the method writes one UserAlertInformation record for each alert on the list,
        /// mapping the source user to a target user, and then commits the registry.
        /// </summary>
        public async Task ReplicateAlerts(ISPListInfo list) {
            if (!string.IsNullOrWhiteSpace(list.Title)) {
                var targetPath = targetWeb.Url;
                // UniqueID is a new Guid on each call, while ReplicateViews uses the list id.
                var progressReport = new CMPackageCloudUploadProgressReport {
                    ActivityDate = DateTime.Now,
                    ProjectName = _storageClient.Project.Name,
                    UniqueID = Guid.NewGuid(),
                    WebID = targetWeb.ID,
                    BlobName = string.Format("{0}_{1}.xml", list.Title, "alerts"),
                    Path = _contextUrl,
                    SourceIndex = 1,
                    ObjectType = FileSystemObjectType.View,
                    TargetPath = targetPath,
                    EntityState = JobEntityState.Replicate,
                    PercentageCompleted = 0,
                    UploadState = CMPackageCloudUploadState.Preparing
                };

                try {
                    LogService.Trace(() => {
                        LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID, "SharePoint", "List/Site",
                         new string[] { "started", list.Url});
                    });
                    // Cancellation is handled as in the other methods. The report ends Cancelled
                    // at 0 percent and is sent by the finally block.
                    var canproceed = _storageClient.CanProceed;
                    if (!canproceed) {
                        LogService.Trace(() => {
                            LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID, "SharePoint", "Job cancellation detected",
                            new string[] { list.Url, targetPath, "terminating the replicate thread" });
                        });

                        progressReport.PercentageCompleted = 0;
                        progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                        return;
                    }
                    progressReport.PercentageCompleted = 25;
                    progressReport.UploadState = CMPackageCloudUploadState.InProgress;
                    progressReport.Status = "Replicating";
                    _storageClient.ProgressReporter.Report(progressReport);

                    #region Check whether alerts are supported
                    // When the source context has no web service, an audit entry with status
                    // Failed is registered and the report is marked Ignored at 0 percent before
                    // the method returns. If this check throws, the error is logged and alert
                    // reading continues.
                    try {
                        if (!_storageClient.SourceContext.HasWebService) {
                            // The source URL is built by resolving list.Url against the parent web
                            // URL. A root-relative list URL such as /sites/a/Docs replaces the web
                            // URL's path while keeping its scheme and host.
                            await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation {
                                WebId = targetWeb.ID,
                                ListId = new Guid(_listid),
                                SourceUrl = new Uri(new Uri(list.ParentWeb.Url), list.Url).OriginalString,
                                TargetUrl = new Uri(new Uri(targetWeb.Url), targetListUrl).OriginalString,
                                Action = "List/View Migration",
                                Object = list.Title,
                                Status = "Failed",
                                Remarks = "ClientObjectManager is Supported",
                                Category = "View"
                            });
                            progressReport.Status = "Ignored";
                            progressReport.Remarks = "ClientObjectManager is Supported";
                            progressReport.PercentageCompleted = 0;
                            progressReport.UploadState = CMPackageCloudUploadState.Ignored;
                            return;
                        }
                    } catch (Exception ex) {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "SharePoint", "Include Permissions",
                                                            new string[] { "List Omitted", list.Url, ex.Message });
                    }
                    #endregion

                    #region
                    // Alerts are requested by the list id string, with the job's cancellation
                    // token.
                    var alerts = list.GetAlerts(list.Id.ToString(), _storageClient.Token);

                    // With no alerts (null or empty), the loop and CommitRegistryAsync are both
                    // skipped, yet the report still ends Completed at 100 percent.
                    if (alerts != null && alerts.Count() > 0) {
                        // Only alerts whose ListName equals the list title, ignoring case, are
                        // replicated.
                        var listalerts = alerts.Where(c => string.Equals(c.ListName, list.Title, StringComparison.InvariantCultureIgnoreCase));
                        foreach (var alert in listalerts) {
                            // Each alert has its own try block, so a failing alert is logged and
                            // the loop goes on to the next one.
                            try {
                                // The source user is matched on exact LoginName and may be null
                                // when no user matches. That null is passed on to
                                // TryGetMappedUser.
                                var user = _storageClient.SourceContext.Users.FirstOrDefault(c => c.LoginName.Equals(alert.UserName));
                                var mappedauser = _storageClient.TryGetMappedUser(user, targetWeb).MappedUserTitleOrName;
                                SPUserQueryResult spUser = null;
                                // When no mapped name is found, the first user mapping with
                                // IsMapped false supplies the target user to query. If there is no
                                // such mapping, spUser stays null.
                                if (string.IsNullOrEmpty(mappedauser)) {
                                    var mapping = _storageClient._userMappings.FirstOrDefault(c => c.IsMapped == false);
                                    if (mapping != null) {
                                        spUser = _storageClient.TargetContext.QueryUserID(mapping.Target);
                                    }
                                } else {
                                    spUser = _storageClient.TargetContext.QueryUserID(mappedauser);
                                    // A mapped name that the target does not know falls back to
                                    // the same first unmapped mapping.
                                    if (spUser.Status == SPUserQueryResultStatus.NotFound) {
                                        var mapping = _storageClient._userMappings.FirstOrDefault(c => c.IsMapped == false);
                                        if (mapping != null) {
                                            spUser = _storageClient.TargetContext.QueryUserID(mapping.Target);
                                        }
                                    }
                                }



                                var alertInfo = new UserAlertInformation();
                                alertInfo.SourceListTitle = alert.ListName;
                                alertInfo.SourceListId = list.Id.ToString();
                                alertInfo.SourceListType = list.BaseType;
                                alertInfo.SourceListUrl = list.Url;
                                alertInfo.SourceUser = alert.UserName;
                                alertInfo.SourceWebId = list.ParentWeb.ID.ToString();
                                alertInfo.SourceWebTitle = list.ParentWeb.Title;
                                alertInfo.SourceWebUrl = list.ParentWeb.Url;
                                alertInfo.SourceAlertTitle = alert.Title;
                                alertInfo.SourceAlertType = alert.AlertType;
                                alertInfo.SourceEventType = alert.EventType;
                                alertInfo.SourceAlertFrequency = alert.AlertFrequency;
                                // The delivery channel is copied only when it is positive.
                                // Otherwise the UserAlertInformation default stays.
                                if (alert.DeliveryChannel > 0) {
                                    alertInfo.SourceAlertDeliveryChannels = alert.DeliveryChannel;
                                }
                                alertInfo.SourceAlertTemplateName = alert.AlertTemplate;
                                alertInfo.TargetWebId = targetWeb.ID.ToString();
                                alertInfo.TargetWebTitle = targetWeb.Title;
                                alertInfo.TargetWebUrl = targetWeb.Url;
                                alertInfo.TargetListId = _listid;
                                alertInfo.TargetListTitle = _listTitle;
                                alertInfo.TargetListUrl = targetListUrl;
                                // A null AlertTime is stored as an empty string.
                                if (alert.AlertTime != null) {
                                    alertInfo.AlertTime = alert.AlertTime;
                                } else {
                                    alertInfo.AlertTime = string.Empty;
                                }
                                alertInfo.AlwaysNotify = alert.AlwaysNotify.ToString();

                                // A resolved target user supplies both id and name. Otherwise the
                                // id falls back to the target context's own UserID and TargetUser
                                // is left unset.
                                if (spUser != null && spUser.Status != SPUserQueryResultStatus.NotFound) {
                                    alertInfo.TargetUserId = spUser.UserId;
                                    alertInfo.TargetUser = spUser.UserName;
                                } else {
                                    alertInfo.TargetUserId = _storageClient.TargetContext.UserID;
                                }

                                #region Read Item Information
                                // An ItemID of 0 skips the item lookup. For a nonzero id the item
                                // is fetched by id, and if it is not found its name and URL stay
                                // unset.
                                if (alert.ItemID != 0) {
                                    alertInfo.SourceListItemId = alert.ItemID.ToString();
                                    var itemInfo = await list.GetItemByIdAsync(alertInfo.SourceListItemId);
                                    if (itemInfo != null) {
                                        alertInfo.SourceListItemName = itemInfo.Title;
                                        alertInfo.SourceListItemUrl = itemInfo.RelativeUrl;
                                    }
                                }
                                #endregion

                                // Each alert is written as soon as it is built. A later alert
                                // failing does not undo the earlier writes.
                                await _storageClient.WriteUserAlertInformationAsync(alertInfo);
                            } catch (Exception ex) {
                                LogService.ActiveLogWriter.WriteError(_storageClient.CorrelationID, "SharePoint", "List/Site",
                                 new string[] { "started", ex.Message });
                            }
                        }
                        // The registry is committed once, after all alerts, with a null argument.
                        // This happens only when the list had alerts.
                        await _storageClient.CommitRegistryAsync(null);
                    }
                    #endregion

               
                    progressReport.PercentageCompleted = 100;
                    progressReport.UploadState = CMPackageCloudUploadState.Completed;
                } catch (Exception ex) {
                    // An exception outside the per-alert blocks is logged by message. The finally
                    // block then reports the last state set.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SharePoint", "List/Site",
                                                                      new string[] { ex.Message });
                } finally {
                    _storageClient.ProgressReporter.Report(progressReport);
                }
            }
        }


        #endregion
    }
}
