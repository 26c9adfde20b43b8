/*
 * Copies one SharePoint web's structure to a target site and keeps a shared statistics report and
 * a per-web progress report current. ReplicateWebToWebApps first creates the target web through
 * ProceedAsync. Only if that succeeds does it read the new web's GUID and URL from instance state
 * and run features, permissions, site columns and content types in sequence, publishing a status
 * message before each step. The two AddRoleDefinition overloads create a permission level on the
 * target site collection, one through a SOAP user-group service and one through the client object
 * model. The client object model overload relies on GetPermissionsFromMask to turn a 64-bit rights
 * mask into PermissionKind values.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Web.Services.Protocols; 
using Pelvera.DocKIT.Utilities.UserGroupManagement;
using System.IO;
using System.Web.UI;
using System.IO.Ports;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using VT = Pelvera.DocKIT.Utilities;
using SP = Microsoft.SharePoint.Client;
using VC = Pelvera.DocKIT.Core;
using XML = System.Xml;
using WS = System.Web.Services;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities.SoapServiceHandlers;
using System.Runtime.Remoting;
using Pelvera.DocKIT.Utilities.RequestManagement;
using System.Runtime.CompilerServices;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Azure;
using System.Security;
using Newtonsoft.Json;
using Microsoft.SharePoint.Client.UserProfiles;
using System.Net.Http;
using Newtonsoft.Json.Linq;
using System.Security.Policy;
using System.Security.Principal;
using Microsoft.SharePoint.Client.WorkflowServices;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>
        /// Site field list exposed as the same list instance through LookupSiteFields.
        /// </summary>
        private List<VT.ISPFieldInfo> _siteFields;
        /// <summary>
        /// Target web URL exposed through TargetWebUrl; after ProceedAsync succeeds it is read as
        /// the URL that every follow-up step writes to.
        /// </summary>
        private string _targetWebUrl;
        /// <summary>
        /// Replicates one web, then its optional parts, in this order: site permissions
        /// and content types. Each optional part runs only if the project
        /// settings allow it. The progress report is emitted once, in the finally block.
        /// </summary>
        public async Task<ReplicationResult> ReplicateWebToWebApps(VT.SPWebInfo web, string targetPath, CMPackageCloudImportEntity entity)
        {
            // The report starts as Preparing at 0% with an empty WebID, and stays that way if
            // ProceedAsync reports failure.
            CMPackageCloudUploadProgressReport progReport = new CMPackageCloudUploadProgressReport();

            progReport.ActivityDate = DateTime.Now;
            progReport.ProjectName = _storageClient.Project.Name;
            progReport.UniqueID = Guid.NewGuid();
            progReport.WebID = Guid.Empty;
            progReport.BlobName = string.Format(Pelvera.DocKIT.UX.View.ata.hna(), web.Title, Pelvera.DocKIT.UX.View.ata.ksd());
            progReport.Path = web.Url;
            progReport.SourceIndex = 1;
            progReport.ObjectType = VC.Azure.FileSystemObjectType.Web;
            progReport.TargetPath = targetPath;
            progReport.EntityState = JobEntityState.Replicate;
            progReport.PercentageCompleted = 0;
            progReport.UploadState = CMPackageCloudUploadState.Preparing;
            ReplicationResult result = new ReplicationResult();

            // This cancellation return happens before the try block, so the finally block does not
            // run: the report set here is never sent, and the registry commit at the end is
            // skipped.
            if (!_storageClient.CanProceed)
            {
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(_storageClient.CorrelationID, ata.jbl(), ata.ljg(), targetPath, ata.ljj());
                });
                progReport.PercentageCompleted = 0;
                progReport.UploadState = CMPackageCloudUploadState.Cancelled;
                result.StatusMessage = ReplicationState.Cancelled;
                return result;
            }

            try
            {
                string webEntityName = string.Empty;
                // For special webs the entity name stays empty. Otherwise it is either the title
                // or the last URL segment; for example a local path of /sites/hr/finance gives
                // "finance". A URL with a trailing slash gives an empty name.
                if (!this.IsSpecialWebs)
                {
                    webEntityName = new Uri(web.Url).LocalPath == ata.И() ? web.Title : web.Url.Substring(web.Url.LastIndexOf('/') + 1);
                }

                // Remarks and status are copied from ProceedAsync whether it succeeded or not, so
                // the failure branch can reuse them in its audit entry.
                ReplicationResult siteResult = await ProceedAsync(targetPath, web, webEntityName, entity);
                result.Remarks = siteResult.Remarks;
                result.StatusMessage = siteResult.StatusMessage;

                if (siteResult.Result)
                {
                    result.Result = true;
                    // The statistics report is shared by the storage client, so its counters are
                    // raised with Interlocked. Both the completed count and the total count grow
                    // by one for each successful web.
                    Interlocked.Increment(ref _storageClient._statisticsReport._totalCompletedSites);
                    this._storageClient.StatisticsReporter.Report(this._storageClient._statisticsReport);
                    LogService.Trace(() =>
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, ata.jbl(), ata.ljg(), web.Url, targetPath, ata.ljt());
                    });
                    Interlocked.Increment(ref _storageClient._statisticsReport._totalSites);
                    this._storageClient.StatisticsReporter.Report(this._storageClient._statisticsReport);
                    // _newWebEntityValue must be in GUID format. Otherwise the constructor throws, and
                    // the catch marks the report Faulted.
                    Guid currentWebId = new Guid(this._newWebEntityValue);
                    // Captured once so that every later step targets the same web URL, even if the
                    // field changes while the awaits run.
                    string currentWebUrl = this._targetWebUrl;
                    // Both IDs switch from the placeholder GUIDs to the created web's GUID, so the
                    // progress report and tracker entry refer to the new web.
                    progReport.WebID = currentWebId;
                    progReport.UniqueID = currentWebId;
                    progReport.ActionResult = 1;
                    progReport.Status = ata.lje();
                    progReport.UploadState = CMPackageCloudUploadState.InProgress;

                    // Each web gets its own log folder, named by its GUID string, under the
                    // project's timestamped logs folder.
                    string siteLogFolder = Path.Combine(_storageClient.Project.TimestampLogsFolder, _newWebEntityValue);
                    if (!Directory.Exists(siteLogFolder))
                    {
                        Directory.CreateDirectory(siteLogFolder);
                    }

                    // Second cancellation check, made after the web exists. Because it returns
                    // inside try, the finally block sends the Cancelled report, but the registry
                    // commit after the try is still skipped.
                    if (!this._storageClient.CanProceed)
                    {                    
                        LogService.Trace(() =>
                        {
                            LogService.ActiveLogWriter.WriteLine(this._storageClient.CorrelationID, ata.jbl(), ata.ljg(), targetPath, ata.ljj());
                        });
                        progReport.PercentageCompleted = 0;
                        progReport.UploadState = CMPackageCloudUploadState.Cancelled;
                        result.StatusMessage = ReplicationState.Cancelled;
                        return result;
                    }

                    // Each optional part below is gated by a project setting, and the parts run
                    // one after another because each awaits the previous one.
                    if (Product.Project.SiteElement.Features)
                    {
                        _storageClient._statisticsReport._statusMsg = string.Format(ata.ljk(), web.Title);
                        _storageClient._statisticsReport._replicationText = string.Format(ata.ljl());
                        _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                        await TryGetWebFeatures(web, currentWebUrl);
                    }

                    if (Product.Project.SiteElement.Permission)
                    {
                        _storageClient._statisticsReport._statusMsg = string.Format(ata.ljm(), web.Title);
                        _storageClient._statisticsReport._replicationText = string.Format(ata.ljn());
                        _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                        // Web permissions are replicated against targetPath, while the
                        // permission-level step below uses the captured web URL.
                        await ReplicateWebPermissions(web, targetPath);
                        // SharePoint 2007 sources, which have no client object model, copy their
                        // permission levels; later versions go through the client object model.
                        if (web.Context.VersionFamily == VT.SPVersionFamily.SharePoint2007)
                        {
                            await ReplicateSitePermission(web, currentWebUrl);
                        }
                        else
                        {
                            await replicatePermissions(web, currentWebUrl);
                        }
                    }
                    // Site columns are not gated by a project setting, so they run for every
                    // successfully created web.
                    _storageClient._statisticsReport._statusMsg = string.Format(ata.ljo(), web.Title);
                    _storageClient._statisticsReport._replicationText = string.Format(ata.ljp());
                    _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                    await ReplicateSiteColumns(web, currentWebUrl);

                    if (Product.Project.SiteElement.ContentType)
                    {
                        _storageClient._statisticsReport._statusMsg = string.Format(ata.ljq(), web.Title);
                        _storageClient._statisticsReport._replicationText = string.Format(ata.ljr());
                        _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                        await replicateContentTypes(web, currentWebUrl);
                    }

                    // Clearing the status text tells listeners that the per-step messages are
                    // finished.
                    _storageClient._statisticsReport._statusMsg = string.Empty;
                    _storageClient._statisticsReport._replicationText = string.Empty;
                    _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                   
                    progReport.PercentageCompleted = 100;
                    progReport.UploadState = CMPackageCloudUploadState.Completed;
                    currentWebUrl = null;
                }
                else 
                {
                   
                    // Failure path: the progress report stays in Preparing state, and an audit
                    // entry with empty IDs records the source and target. If ProceedAsync gave no
                    // remarks, a default remark is used.
                    _storageClient._statisticsReport._statusMsg = string.Empty;
                    _storageClient._statisticsReport._replicationText = string.Empty;
                    _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
                    {
                        WebId = Guid.Empty,
                        ListId = Guid.Empty,
                        SourceUrl = web.Url,
                        TargetUrl = targetPath,
                        Action = ata.liz(),
                        Object = web.Title,
                        Status = Pelvera.DocKIT.UX.View.ata.ύ(),
                        Remarks = string.IsNullOrWhiteSpace(result.Remarks) ? ata.ljs() : result.Remarks,
                        Category = ata.hnw()
                    });
                }
            }
            catch (Exception e)
            {
                // Any exception, including a malformed GUID, lands here. result.Result stays
                // false, and the message is appended to _exceptionInfo, so remarks can hold
                // several messages.
                LogService.ActiveLogWriter.WriteError(_storageClient.CorrelationID, ata.jbl(), ata.ljg(), e.Message);
                _exceptionInfo += e.Message;
                progReport.UploadState = CMPackageCloudUploadState.Faulted; ;
            }
            finally
            {
                // Runs on success, on failure, on an exception and on the second cancellation. It
                // sends the progress report to both the reporter and the activity tracker, then
                // resets the category and title of the shared statistics.
                progReport.Remarks = _exceptionInfo;
                _storageClient.ProgressReporter.Report(progReport);
                _storageClient._tracker.WriteActivity(progReport);

                _storageClient._statisticsReport.ReplicationCategory = ReplicationCategory.None;
                _storageClient._statisticsReport.ReplicationTitle = string.Empty;
                _storageClient._statisticsReport._replicationText = string.Empty;
                _storageClient.StatisticsReporter.Report(_storageClient._statisticsReport);
            }
            // Reached only when neither cancellation return was taken, so registry changes are
            // committed after both success and caught errors.
            await _storageClient.CommitRegistryAsync();
            
            return result;
        }

        /// <summary>
        /// Creates a permission level through the SOAP user-group service at the site collection's
        /// ACL management URL, but only when no level with that name exists. An existing level is
        /// left unchanged. A SoapException is logged and rethrown as a RemotingException that
        /// carries the SOAP detail text; other exceptions propagate unchanged.
        /// </summary>
        public void AddRoleDefinition(SPWebCache targetWeb, string name, string description, ulong basepermissions)
        {
            UserGroup ug = null;
            XmlNode roleInfo = null;
            try
            {
                ug = new Pelvera.DocKIT.Utilities.UserGroupManagement.UserGroup(targetWeb.Context);
                ug.Url = HttpRequestManager.GetManagementUrl(targetWeb.Context.Site.Url, HttpRequestManager.ManagementType.AclManagement);
                try
                {
                    // A failed lookup is logged and treated as "not found", so a creation attempt
                    // still follows.
                    roleInfo = ug.GetRoleInfo(name);
                }
                catch (Exception ex)
                {
                    roleInfo = null;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.jbl(), ata.mie(), name, ex.Message);
                }
                if (roleInfo == null)
                {
                    ug.AddRoleDef(name, description, basepermissions);
                }
            }
            catch (SoapException se)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.jbl(), ata.mie(), name, se.Message, se.Detail?.InnerText ?? se.Message);
                throw new RemotingException(se.Detail?.InnerText ?? se.Message);
            }
            finally
            {
                // The service wrapper is disposed on every path, including after a rethrow.
                if (ug != null)
                {
                    ug.Dispose();
                    ug = null;
                }
            }
        }

        /// <summary>
        /// Each PermissionKind value v stands for bit v-1 of the mask. For example, ViewListItems
        /// (1) tests 0x1 and AddListItems (2) tests 0x2, so a mask of 0x3 yields both. Bit order
        /// follows enum order.
        /// </summary>
        public static List<PermissionKind> GetPermissionsFromMask(ulong val)
        {
            List<PermissionKind> permissionKinds = new List<PermissionKind>();
            var kinds = System.Enum.GetValues(typeof(SP.PermissionKind));
            foreach (var item in kinds)
            {
                PermissionKind value = (PermissionKind)Enum.Parse(typeof(SP.PermissionKind), item.ToString());

                switch (value)
                {
                    // EmptyMask (0) and FullMask (65) fall outside the 1..64 range. The shift
                    // count of a long is taken modulo 64, so including them would test bits 63 and
                    // 0 and add spurious kinds.
                    case PermissionKind.EmptyMask:
                        continue;
                    case PermissionKind.FullMask:
                        continue;

                    default:
                        long one = 1;
                        // The shift is done on a signed long and then cast, so a kind mapping to
                        // bit 63 still gives the mask 0x8000000000000000.
                        ulong num = (ulong)(one << ((int)value - 1));
                        if ((val & num) == num)
                        {
                            permissionKinds.Add(value);
                        }
                        break;
                }
            }
            return permissionKinds;
        }

        /// <summary>
        /// Creates a permission level on the root web of the target site collection through the
        /// client object model, using a context that is disposed after ExecuteQuery. Failures are
        /// not thrown; they are logged and returned through errorMessage, which is left untouched
        /// on success.
        /// </summary>
        public void AddRoleDefinition(SPWebCache targetWeb, VT.SPPermissionLevelInfo roldef, ref string errorMessage)
        {
            try
            {
                using (ClientContext targetCtx = targetWeb.Context.CreateClientContext())
                {
                    RoleDefinitionCreationInformation roleDefinitionInfo = new RoleDefinitionCreationInformation();
                    BasePermissions bp = new BasePermissions();
                    // BasePermissions is built bit by bit from the decoded kinds, because the mask
                    // cannot be assigned directly.
                    foreach (var permissionKindMapping in GetPermissionsFromMask((ulong)roldef.BasePermissions))
                    {
                        bp.Set(permissionKindMapping);
                    }
                    roleDefinitionInfo.BasePermissions = bp;
                    roleDefinitionInfo.Description = roldef.Description;
                    roleDefinitionInfo.Name = roldef.Name;
                    targetCtx.Site.RootWeb.RoleDefinitions.Add(roleDefinitionInfo);
                    targetCtx.ExecuteQuery();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.jbl(), ata.mie(), ex.Message, roldef.Name);
                errorMessage = ex.Message;
            }
        }

        /// <summary>
        /// Loads the BasePermissions of the binding's role definition with the given ID. The
        /// blocking ExecuteQuery runs on a separate task so the caller can await it. Any failure is
        /// only logged, with the path and ID.
        /// </summary>
        private async Task CreateCrossRef(RoleDefinitionBindingCollection roleDefCollection, string targetPath, int Id, SPWebCache targetWeb)
        {
            try
            {
                RoleDefinition roleDef = roleDefCollection.GetById(Id);
                roleDef.Context.Load(roleDef, rd => rd.BasePermissions);
                await Task.Factory.StartNew(() => roleDef.Context.ExecuteQuery());
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(this._storageClient.CorrelationID, ata.jbl(), ata.mis(), targetPath, Id.ToString(), ex.Message);
            }
        }
        private async Task CreateCrossRef(List<VT.ISPRoleDefinition> roleDefCollection, string targetPath, int Id, SPWebCache targetWeb)
        {
            try
            {
                // Matching compares the definition's string ID with the integer ID rendered as
                // text.
                VT.ISPRoleDefinition roleDef = roleDefCollection.Where(c => c.ID == Id.ToString()).FirstOrDefault();
                ClientContext crossRefCtx = targetWeb.Context.CreateClientContext();
                crossRefCtx.Load(roleDef);
                // The load runs on a new client context created from the target web, not on the
                // context the definition came from.
                await Task.Factory.StartNew(() => crossRefCtx.ExecuteQuery());
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(this._storageClient.CorrelationID, ata.jbl(), ata.mis(), targetPath, Id.ToString(), ex.Message);
            }
        }

        public string TargetWebUrl
        {
            get { return _targetWebUrl; }
        }

        /// <summary>
        /// Returns the same list instance that is held in _siteFields, not a copy.
        /// </summary>
        public IList<VT.ISPFieldInfo> LookupSiteFields
        {
            get { return _siteFields; }
        }
    }
}
