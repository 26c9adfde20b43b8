/*
 * Replicates one source SharePoint web into the target site, either by creating it through a REST
 * call or by reusing a web that already exists there. When the entity's migration option is
 * DeleteAndCreate and the target web exists, the target and its subsites are deleted first and the
 * lookup is repeated. Every outcome is written to the replicator audit and returned as a
 * ReplicationResult. A single progress report is built up along the way and published in the
 * finally block. The new or reused web's ID and URL are kept in instance fields, and the pair is
 * queued in the storage client's default-page web part list.
 */
using System;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;
using Newtonsoft.Json;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>
        /// Returns a ReplicationResult whose Remarks and StatusMessage describe the outcome, with
        /// Result true on creation or reuse and false on failure or cancellation.
        /// </summary>
        public async Task<ReplicationResult> ProceedAsync(string targetPath, SPWebInfo web, string webEntityName, CMPackageCloudImportEntity entity)
        {
            ReplicationResult _result = new ReplicationResult();
            // The report starts with an empty WebID and the source URL as Path; on success the
            // create and reuse paths overwrite UniqueID, WebID and TargetPath with the target
            // web's ID and URL.
            var _progressReport = new CMPackageCloudUploadProgressReport
            {
                ActivityDate = DateTime.Now,
                ProjectName = _storageClient.Project.Name,
                UniqueID = Guid.NewGuid(),
                WebID = Guid.Empty,
                BlobName = string.Format("{0}.{1}", web.Title, FileExtension.XMLFile),
                Path = web.Url,
                SourceIndex = 1,
                ObjectType = FileSystemObjectType.Web,
                TargetPath = targetPath,
                EntityState = JobEntityState.Replicate,
                PercentageCompleted = 0,
                UploadState = CMPackageCloudUploadState.Preparing
            };

            // This early return sits before the try, so the finally that publishes the progress
            // report does not run on cancellation and the Cancelled state set below is never
            // reported.
            if (_storageClient.CanProceed == false)
            {
                // The WebAppUrl assignment is inside a lambda handed to LogService.Trace; it uses
                // the web application context's web when one is present and otherwise the current
                // web.
                LogService.Trace(() => _storageClient.TargetContext.WebAppUrl =
                (SPOnlineClaimsContext.CurrentContext.WebAppContext == null ?
                SPOnlineClaimsContext.CurrentContext.Web.GetWebApplicationUrl() :
                SPOnlineClaimsContext.CurrentContext.WebAppContext.Web.GetWebApplicationUrl()));
                _progressReport.PercentageCompleted = 0;
                _progressReport.UploadState = CMPackageCloudUploadState.Cancelled;
                _result.StatusMessage = ReplicationState.Cancelled;

                return _result;
            }

            try
            {
                // Mounting is awaited before web.WebTemplate is read, so the template name below
                // is read only after the mount completes.
                await web.MountAsync();

                var webTemplateName = web.WebTemplate;

                // The target web is looked up under targetPath by webEntityName; a null result is
                // treated as "does not exist" and leads to creation below.
                var targetWeb = await _storageClient.TargetContext.GetWebAsync(targetPath, webEntityName);

                // Deletion only happens when a target web was found and the option is
                // DeleteAndCreate; any other option with an existing web falls through to the
                // reuse branch.
                if(targetWeb != null && entity.SiteOptions.MigrationOption == Settings.SiteOption.DeleteAndCreate)
                {
                    // The target web goes onto the shared _subSites stack, which LoadSubSitesAsync
                    // fills further and DeleteSubSitesAsync works from.
                    _subSites.Push(new SubSiteInfo { URL = targetWeb.Url, Id = targetWeb.ID.ToString(), Title = targetWeb.Title });

                    if(_subSites.Count > 0)
                    {
                        await LoadSubSitesAsync(_storageClient.TargetContext, targetWeb.Url);

                        DeleteSubSiteResult _deleteStatus = await DeleteSubSitesAsync();

                        if(_deleteStatus.Result == false)
                        {
                            _progressReport.UploadState = CMPackageCloudUploadState.Faulted;
                            // The audit names the site that failed: if the delete result carries
                            // no SiteInfo, the target web's ID and targetPath are used; otherwise
                            // the failing subsite's Id string is parsed as a Guid along with its
                            // URL.
                            await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
                            {
                                WebId = _deleteStatus.SiteInfo == null ? targetWeb.ID : new Guid(_deleteStatus.SiteInfo.Id),
                                ListId = Guid.Empty,
                                SourceUrl = string.Empty,
                                TargetUrl = _deleteStatus.SiteInfo == null ? targetPath : _deleteStatus.SiteInfo.URL,
                                Action = SPObjectActionStrings.Delete,
                                Object = web.Title,
                                Status = SPObjectStatusStrings.Failed,
                                Remarks = string.IsNullOrWhiteSpace(_deleteStatus.Remarks) ? SPObjectRemarksStrings.DeleteSubSiteFailed : _deleteStatus.Remarks,
                                Category = AuditCategory.Replicate
                            });

                            // The caller gets the fixed DeleteSubSiteFailed remark even when the
                            // audit recorded a more specific one from the delete result.
                            _result.Remarks = SPObjectRemarksStrings.DeleteSubSiteFailed;
                            _result.StatusMessage = ReplicationState.Failed;
                            _result.Result = false;

                            return _result;
                        }

                        targetWeb = null;

                        // The lookup is repeated after deletion; a null result sends the code into
                        // the creation branch below.
                        targetWeb = await _storageClient.TargetContext.GetWebAsync(targetPath, webEntityName);
                    }
                }

                if (targetWeb == null)
                {
                    // A non-blank TargetTemplateName overrides the source template unless it
                    // equals "Default" in any casing. For example "default" keeps the source web's
                    // template, while "X" replaces it with "X".
                    if (!string.IsNullOrWhiteSpace(entity.SiteOptions.TargetTemplateName) &&
                        !string.Equals(entity.SiteOptions.TargetTemplateName, "Default", StringComparison.InvariantCultureIgnoreCase))
                        webTemplateName = entity.SiteOptions.TargetTemplateName;

                    // An empty template name, whether from the source web or left after the
                    // override check, cannot be used to create a web, so this path audits and
                    // fails without calling the REST endpoint.
                    if (string.IsNullOrEmpty(webTemplateName))
                    {
                        _progressReport.UploadState = CMPackageCloudUploadState.Faulted;
                        _exceptionInfo += SPExceptionStrings.InvalidWebTemplateEntry;

                        await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
                        {
                            WebId = Guid.Empty,
                            ListId = Guid.Empty,
                            SourceUrl = web.Url,
                            TargetUrl = targetPath,
                            Action = SPObjectActionStrings.Create,
                            Object = string.Empty,
                            Status = SPObjectStatusStrings.Failed,
                            Remarks = SPObjectRemarksStrings.InvalidWebTemplate,
                            Category = AuditCategory.Replicate
                        });

                        _result.Remarks = SPExceptionStrings.InvalidWebTemplateEntry;
                        _result.StatusMessage = ReplicationState.Failed;
                        _result.Result = false;

                        return _result;
                    }

                    // The template must be offered by the current context's root web; it is
                    // matched by Title, ignoring case.
                    var _rootWeb = await SPOnlineClaimsContext.CurrentContext.GetWebAsync(SPOnlineClaimsContext.CurrentContext.Web.Url);
                    var _webTemplates = await _rootWeb.WebTemplates;

                    // No matching title means the create request is not sent; the same message is
                    // appended to _exceptionInfo, written to the audit and returned as the remark.
                    if (_webTemplates.Where(s => s.Title.Equals(webTemplateName, StringComparison.InvariantCultureIgnoreCase)).Select(s => s.Title).Count() == 0)
                    {
                        _progressReport.UploadState = CMPackageCloudUploadState.Faulted;
                        _exceptionInfo += SPExceptionStrings.WebTemplateDoesnotExists + webTemplateName + SPExceptionStrings.InvalidWebTemplateSuffix;
                        await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
                        {
                            WebId = _rootWeb.ID,
                            ListId = Guid.Empty,
                            SourceUrl = web.Url,
                            TargetUrl = targetPath,
                            Action = SPObjectActionStrings.Create,
                            Object = string.Empty,
                            Status = SPObjectStatusStrings.Failed,
                            Remarks = SPExceptionStrings.WebTemplateDoesnotExists + webTemplateName + SPExceptionStrings.InvalidWebTemplateSuffix,
                            Category = AuditCategory.Replicate
                        });

                        _result.Remarks = SPExceptionStrings.WebTemplateDoesnotExists + webTemplateName + SPExceptionStrings.InvalidWebTemplateSuffix;
                        _result.StatusMessage = ReplicationState.Failed;
                        _result.Result = false;

                        return _result;
                    }
                    _rootWeb = null;

                    #region Web Creation
                    // The anonymous object is serialized with Newtonsoft into the JSON body, with
                    // the creation settings nested under "parameters" and tagged by the __metadata
                    // type. UseUniquePermissions is always true, and Url is the leaf name
                    // webEntityName rather than a full URL.
                    var _newWeb = new
                     {
                         parameters = new
                         {
                             __metadata = new { type = SPObjectMetadata.SubWebParameter },
                             Description = web.Description,
                             Language = web.Language,
                             Title = web.Title,
                             UseUniquePermissions = true,
                             Url = webEntityName,
                             WebTemplate = webTemplateName
                         }
                     };

                    // The create request is posted to the endpoint formed from targetPath, so the
                    // new web is created beneath that parent.
                    var _uploadURL = string.Format(SPObjectMetadata.ProcessWebsURL, targetPath);

                    // The response is disposed when this block ends, so its content stream and
                    // form digest must be used inside it.
                    using (HttpResponseMessage _request = await RestApiHelper.CreateContentRequestAsync(JsonConvert.SerializeObject(_newWeb), _uploadURL))
                    {
                        if (_request.IsSuccessStatusCode)
                        {
                            _result.Result = true;
                            var _metaInformation = await _request.Content.ReadAsStreamAsync();

                            // The success response body is read as XML and navigated with XPath,
                            // using the context's default namespaces to find the content node,
                            // then the ID and URL beneath it.
                            XPathDocument _newWebDocument = new XPathDocument(_metaInformation);
                            XPathNavigator _parentNode = _newWebDocument.CreateNavigator().SelectSingleNode(SPObjectMetadata.TargetContentNode, SPOnlineClaimsContext.DefaultNamespaces);

                            // _newWebEntityValue and _targetWebUrl are instance fields, so the new
                            // web's ID and URL stay on the replicator after this call returns.
                            _newWebEntityValue = _parentNode.SelectSingleNode(SPObjectMetadata.ID, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                            _targetWebUrl = _parentNode.SelectSingleNode(SPObjectMetadata.URL, SPOnlineClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();

                            // This throws if the ID node is missing or empty. The catch below then
                            // marks the report Faulted and the result failed, even though the site
                            // may already exist.
                            Guid _siteID = new Guid(_newWebEntityValue);

                            _progressReport.UniqueID = _siteID;
                            _progressReport.WebID = _siteID;
                            _progressReport.TargetPath = _targetWebUrl;
                            // ActionResult is 1 on this creation path and 20 on the reuse path
                            // below.
                            _progressReport.ActionResult = 1;
                            _progressReport.PercentageCompleted = 100;
                            _progressReport.UploadState = CMPackageCloudUploadState.Completed;

                            await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
                            {
                                WebId = _siteID,
                                ListId = Guid.Empty,
                                SourceUrl = web.Url,
                                TargetUrl = _targetWebUrl,
                                Action = SPObjectActionStrings.Create,
                                Object = web.Title,
                                Status = SPObjectStatusStrings.Verified,
                                Remarks = SPObjectRemarksStrings.WebCreated,
                                Category = AuditCategory.Replicate
                            });

                            _result.Remarks = SPObjectRemarksStrings.WebCreated;
                            _result.StatusMessage = ReplicationState.Complete;

                            // The source and target web IDs are paired for later default-page web
                            // part handling; the reuse path adds the same kind of entry.
                            _storageClient._defaultPageWebparts.Add(new WebPartManager
                            {
                                SourceUrl = web.Url,
                                TargetUrl = _targetWebUrl,
                                SourceWebId = web.ID.ToString(),
                                TargetWebId = _newWebEntityValue
                            });

                            // The response is handed to the target context so a form digest it
                            // carries can be cached for later requests.
                            _storageClient.TargetContext.CacheFormDigestIfAvailable(_request);

                            // _newWebs gets each new site ID only once, even if this method runs
                            // again for the same web.
                            if (_storageClient._newWebs.Contains(_siteID) == false)
                                _storageClient._newWebs.Add(_siteID);

                            _siteID = Guid.Empty;
                        }
                        else
                        {
                            // The target context's parsed error message is preferred, with the
                            // HTTP reason phrase used when it is blank.
                            string _errorMessage = await _storageClient.TargetContext.GetMessage(_request);
                            _result.Remarks = (string.IsNullOrWhiteSpace(_errorMessage) ? _request.ReasonPhrase : _errorMessage);
                            _result.StatusMessage = ReplicationState.Failed;
                            _progressReport.UploadState = CMPackageCloudUploadState.Faulted;
                            _exceptionInfo += SPExceptionStrings.WebCreationFailed;
                        }
                    }
                    #endregion
                }
                else
                {
                    // An existing web is logged as a warning and then treated as a successful
                    // replication without any change on the target.
                    LogService.ActiveLogWriter.WriteWarning(_storageClient.CorrelationID, LogInformationTypeStrings.SiteReplication,
                                                                LogInformationActionStrings.Processing, "Site", web.Url);

                    _storageClient._defaultPageWebparts.Add(new WebPartManager
                    {
                        SourceUrl = web.Url,
                        TargetUrl = targetWeb.Url,
                        SourceWebId = web.ID.ToString(),
                        TargetWebId = targetWeb.ID.ToString()
                    });

                    _result.Remarks = SPObjectRemarksStrings.WebAlreadyExists;
                    _result.StatusMessage = ReplicationState.Complete;
                    _result.Result = true;

                    await _storageClient._replicatorAudit.RegisterAsync(new CMPackageCloudStorageClient.AuditInformation
                        {
                            WebId = targetWeb.ID,
                            ListId = Guid.Empty,
                            SourceUrl = web.Url,
                            TargetUrl = targetWeb.Url,
                            Action = SPObjectActionStrings.Create,
                            Object = web.Title,
                            Status = SPObjectStatusStrings.Verified,
                            Remarks = SPObjectRemarksStrings.WebAlreadyExists,
                            Category = AuditCategory.Replicate
                        });

                    _newWebEntityValue = targetWeb.ID.ToString();
                    _targetWebUrl = targetWeb.Url;
                    _progressReport.UniqueID = targetWeb.ID;
                    _progressReport.WebID = targetWeb.ID;
                    _progressReport.TargetPath = _targetWebUrl;
                    _progressReport.ActionResult = 20;
                    _progressReport.Remarks = SPObjectRemarksStrings.WebAlreadyExists;
                    _progressReport.Status = SPObjectRemarksStrings.WebAlreadyExists;
                    _progressReport.UploadState = CMPackageCloudUploadState.Completed;
                    // WebAlreadyExists is appended to _exceptionInfo even though this path reports
                    // success.
                    _exceptionInfo += SPObjectRemarksStrings.WebAlreadyExists;
                }

            }
            catch (Exception _exception)
            {
                // Any exception marks the report Faulted and the returned result failed.
                LogService.ActiveLogWriter.WriteError(_storageClient.CorrelationID, LogInformationTypeStrings.SiteReplication, LogInformationActionStrings.Failed, _exception.Message);
                // The exception message is recorded in three places: the accumulated
                // _exceptionInfo, the result remarks and the log entry above.
                _progressReport.UploadState = CMPackageCloudUploadState.Faulted;
                _exceptionInfo += _exception.Message;
                _result.Remarks = _exception.Message;
                _result.StatusMessage = ReplicationState.Failed;
                _result.Result = false;
            }
            finally
            {
                // The finally runs on every exit from the try, including the early returns for
                // failed deletion and template errors, so each of those outcomes is reported with
                // the state set just before it.
                _storageClient.ProgressReporter.Report(_progressReport);
            }
            return _result;
        }
    }
}
