/*
 * Replicates a source SharePoint list into a target site. ReplicateLists finds the list's cached
 * data in the storage client, then copies either its views or its folders, followed by its alerts
 * when that option is on. CreateTargetListAsync, BuildListMetadataAsync and UpdateTargetListAsync
 * create the target list through the client object model, build a REST metadata object for it, and
 * post an update to the target list. Status and progress go through the storage client's shared
 * report objects and reporters. Every method except BuildListMetadataAsync catches its exceptions
 * and writes them to the active log writer instead of throwing.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq.Expressions;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// Runs the replication steps for the list whose id is held in _listid, and does nothing
        /// unless CanProceed is true. Any failure is logged with the list title and target URL and
        /// then swallowed, so the returned task completes normally either way.
        /// </summary>
        public async Task ReplicateLists()
        {
            if (this._storageClient.CanProceed)
            {
                try
                {
                    SPListCache spListCache = null;
                    // new Guid throws FormatException if _listid is not a GUID string, and the
                    // catch below logs that with the exception text. A valid id that is missing
                    // from _allListsCache is logged with a fixed reason instead.
                    if (this._storageClient._allListsCache.TryGetValue(new Guid(this._listid), out spListCache))
                    {
                        // Views and folders are exclusive. When the project's Views option is set,
                        // only views are replicated; otherwise only folders are, with no status
                        // message posted.
                        if (Product.Project.ListElement.Views)
                        {
                            // The message is written into the shared statistics report before
                            // Report is called, so the list title is shown before the long copy
                            // starts.
                            this._storageClient._statisticsReport._statusMsg = string.Format(Pelvera.DocKIT.UX.View.ata.lkf(), this._sourceList.Title);
                            this._storageClient.StatisticsReporter.Report(this._storageClient._statisticsReport);
                            await this.ReplicateViews(this._sourceList, spListCache);
                        }
                        else
                        {
                            await this.ReplicateFolders(this._sourceList, spListCache);
                        }
                        // Checked again after the await, so alerts are skipped if CanProceed
                        // became false during the views or folders step.
                        if (this._storageClient.CanProceed)
                        {
                            if (Product.Project.SiteElement.Alerts)
                            {
                                this._storageClient._statisticsReport._statusMsg = string.Format(Pelvera.DocKIT.UX.View.ata.lqt(), this._sourceList.Title);
                                this._storageClient.StatisticsReporter.Report(this._storageClient._statisticsReport);
                                await this.ReplicateAlerts(this._sourceList);
                            }
                        }
                    }
                    else
                    {
                        Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.hki(), Pelvera.DocKIT.UX.View.ata.lqu(), new string[]
                        {
                            _listTitle,
                            targetListUrl,
                            Pelvera.DocKIT.UX.View.ata.lqv()
                        });
                    }
                    spListCache = null;
                }
                catch (Exception ex)
                {
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.hki(), Pelvera.DocKIT.UX.View.ata.lqu(), new string[]
                    {
                        _listTitle,
                        targetListUrl,
                        ex.Message
                    });
                }
            }
        }

        /// <summary>
        /// Posts an empty UTF-8 body with a form digest header to a URL built from the target site
        /// URL and the list id. Returns true only when the response has a success status. The
        /// list's progress report is sent as InProgress before the request and again in finally
        /// with its end state. If an exception is thrown, that end state is still InProgress,
        /// because only the success and failure branches change it.
        /// </summary>
        private async Task<bool> UpdateTargetListAsync(ISPListInfo list, string targetPath, string targetSiteUrl, Guid targetListId)
        {
            bool isUpdated = false;
            CMPackageCloudUploadProgressReport cmpackageCloudUploadProgressReport = new CMPackageCloudUploadProgressReport();
            cmpackageCloudUploadProgressReport.ActivityDate = DateTime.Now;
            cmpackageCloudUploadProgressReport.ProjectName = this._storageClient.Project.Name;
            cmpackageCloudUploadProgressReport.UniqueID = Guid.NewGuid();
            cmpackageCloudUploadProgressReport.WebID = this.targetWeb.ID;
            cmpackageCloudUploadProgressReport.BlobName = string.Format(Pelvera.DocKIT.UX.View.ata.hna(), list.Title, Pelvera.DocKIT.UX.View.ata.hmq());
            cmpackageCloudUploadProgressReport.Path = this._contextUrl;
            cmpackageCloudUploadProgressReport.SourceIndex = 1;
            cmpackageCloudUploadProgressReport.ObjectType = Pelvera.DocKIT.Core.Azure.FileSystemObjectType.List;
            cmpackageCloudUploadProgressReport.TargetPath = targetPath;
            cmpackageCloudUploadProgressReport.EntityState = JobEntityState.Replicate;
            cmpackageCloudUploadProgressReport.PercentageCompleted = 0;
            cmpackageCloudUploadProgressReport.UploadState = CMPackageCloudUploadState.Preparing;
            CMPackageCloudUploadProgressReport cloudUploadProgVO = cmpackageCloudUploadProgressReport;
            try
            {
                cloudUploadProgVO.UploadState = CMPackageCloudUploadState.InProgress;
                this._storageClient.ProgressReporter.Report(cloudUploadProgVO);
                StringContent content = new StringContent(string.Empty, Encoding.UTF8);
                HttpContentHeaders httpContentHeaders = content.Headers;
                // A new form digest is requested on every call, not reused from earlier calls.
                string formDigest = await SPOnlineClaimsContext.CurrentContext.GetFormDigestAsync();
                httpContentHeaders.Add(Pelvera.DocKIT.UX.View.ata.idv(), formDigest);
                httpContentHeaders = null;
                Uri reqUri = new Uri(string.Format(Pelvera.DocKIT.UX.View.ata.lqp(), targetSiteUrl, targetListId));
                using (HttpResponseMessage response = await this._storageClient.TargetContext.PostAsync(reqUri, content))
                {
                    if (response.IsSuccessStatusCode)
                    {
                        // isUpdated depends only on the status code. If reading or parsing the
                        // response XML fails afterwards, the catch logs an error, but the method
                        // still returns true and the final report still says Completed.
                        isUpdated = true;
                        cloudUploadProgVO.UploadState = CMPackageCloudUploadState.Completed;
                        using (Stream responseMessageContentStream = await response.Content.ReadAsStreamAsync())
                        {
                            // DTD processing is ignored and no resolver is set, so external
                            // entities are not fetched. The whole response is then logged as XML
                            // against the source list's id.
                            XPathDocument respMsgXPathDoc = new XPathDocument(XmlReader.Create(responseMessageContentStream, new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null }));
                            XPathNavigator respNavigator = respMsgXPathDoc.CreateNavigator();
                            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteLine(list.Id, Pelvera.DocKIT.UX.View.ata.jbl(), Pelvera.DocKIT.UX.View.ata.lqq(), new string[]
                            {
                                Pelvera.DocKIT.UX.View.ata.krl(),
                                respNavigator.OuterXml
                            });
                        }
                    }
                    else
                    {
                        Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.jbl(), Pelvera.DocKIT.UX.View.ata.lqr(), new string[]
                        {
                            targetSiteUrl,
                            targetListId.ToString(),
                            Pelvera.DocKIT.UX.View.ata.lqs()
                        });
                        // A failed status is logged with a fixed reason rather than the response
                        // body.
                        cloudUploadProgVO.UploadState = CMPackageCloudUploadState.Faulted;
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.jbl(), Pelvera.DocKIT.UX.View.ata.lqr(), new string[]
                {
                    targetSiteUrl,
                    targetListId.ToString(),
                    ex.Message
                });
            }
            finally
            {
                this._storageClient.ProgressReporter.Report(cloudUploadProgVO);
            }
            return isUpdated;
        }

        /// <summary>
        /// Builds an anonymous object that serializes as a REST list payload. It reads a schema
        /// document for the target path, takes the GUID from the matched node, and combines that
        /// GUID with versioning, folder and description settings copied from the source list.
        /// IsReplicatednow is always true.
        /// </summary>
        private async Task<object> BuildListMetadataAsync(ISPListInfo list, int parsedListTemplateType, string targetPath)
        {
            string baseQuery = null;
            // The list name is the last URL segment: a Url of /sites/a/Shared Documents gives
            // Shared Documents. A Url with no slash is used whole, because LastIndexOf returns -1
            // and Substring(0) returns the full string.
            string listName = list.Url.Substring(list.Url.LastIndexOf('/') + 1);
            // Only template types 433 and 851 pick a query, each with the target path formatted
            // into its own query string.
            if (parsedListTemplateType == 433)
            {
                baseQuery = string.Format(Pelvera.DocKIT.UX.View.ata.lql(), targetPath);
            }
            else if (parsedListTemplateType == 851)
            {
                baseQuery = string.Format(Pelvera.DocKIT.UX.View.ata.lqm(), targetPath);
            }
            XPathDocument docScheCont = await SPOnlineClaimsContext.CurrentContext.GetDocumentAsync(baseQuery, true);
            XPathNodeIterator xNodeIterator = docScheCont.CreateNavigator().Select(Pelvera.DocKIT.UX.View.ata.к(), SPOnlineClaimsContext.DefaultNamespaces);
            Guid guid = default(Guid);
            // Each match overwrites guid, so with several matches the last one wins, and with none
            // Id stays Guid.Empty.
            while (xNodeIterator.MoveNext())
            {
                XPathNavigator navigator = xNodeIterator.Current;
                // new Guid throws on a non-GUID value, and this method has no catch, so the
                // exception reaches its caller.
                guid = new Guid(navigator.SelectSingleNode(Pelvera.DocKIT.UX.View.ata.lqn(), SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(Pelvera.DocKIT.UX.View.ata.lqo()).Value);
            }
            // ModifiedDate uses the same format string that CreateTargetListAsync applies to
            // LastItemModifiedDate.
            return new
            {
                __metadata = new { type = Pelvera.DocKIT.UX.View.ata.low() },
                ListTemplateType = parsedListTemplateType,
                Id = guid,
                IsReplicatednow = true,
                Description = list.Description,
                EnableFolderCreation = list.EnableFolderCreation,
                EnableMinorVersion = list.EnableMinorVersion,
                EnableVersioning = list.EnableVersioning,
                ModifiedDate = list.LastModified.ToString(Pelvera.DocKIT.UX.View.ata.lox()),
                TargetListName = listName
            };
        }

        /// <summary>
        /// Creates the target list in three round trips: the add, a load of its id and URLs, and an
        /// update that copies the source settings. Returns (created, id, error message). If a later
        /// step throws, listCreated can already be true while the id is still Guid.Empty, so
        /// callers must check the error text as well as the flag.
        /// </summary>
        private async Task<Tuple<bool, Guid, string>> CreateTargetListAsync(ISPListInfo list, LibraryCreationInformation libCreationInformation)
        {
            bool listCreated = false;
            Guid listId = Guid.Empty;
            string errorMsg = string.Empty;
            await Task.Delay(1);
            // The client context is disposed when the using block ends, including after a caught
            // exception.
            using (ClientContext targetCtx = this._storageClient.TargetContext.CreateClientContext(libCreationInformation.TargetSiteUrl))
            {
                try
                {
                    Web webCtx = targetCtx.Web;
                    ListCreationInformation listCreationInfo = new ListCreationInformation();
                    listCreationInfo.Title = libCreationInformation.TargetListEntityName;
                    listCreationInfo.Description = list.Description;
                    listCreationInfo.DocumentTemplateType = libCreationInformation.TargetFileTemplateType;
                    listCreationInfo.TemplateType = libCreationInformation.TargetListTemplateId;
                    listCreationInfo.TemplateFeatureId = libCreationInformation.TargetTemplateFeatureId;
                    List newList = null;
                    newList = webCtx.Lists.Add(listCreationInfo);
                    // ExecuteQuery is synchronous and throws if the server rejects the new list,
                    // which the catch logs and returns as errorMsg.
                    targetCtx.ExecuteQuery();
                    if (newList != null)
                    {
                        listCreated = true;
                        newList.DocumentTemplateUrl = list.DocTemplateUrl;
                        targetCtx.Load(newList, new Expression<Func<List, object>>[]
                        {
                            (List l) => l.DefaultViewUrl,
                            (List l) => l.BaseType,
                            (List l) => l.ParentWebUrl,
                            (List l) => l.Id
                        });
                        // The id is loaded explicitly, because the object returned by Lists.Add
                        // holds no property values until a query loads them.
                        targetCtx.ExecuteQuery();
                        listId = newList.Id;
                        newList.EnableAttachments = list.EnableAttachments;
                        // When the source version family is known, meaning it is greater than
                        // Unknown, folder creation follows the source list. Otherwise folder
                        // creation is forced on.
                        if (this._storageClient.SourceContext.VersionFamily > SPVersionFamily.Unknown)
                        {
                            newList.EnableFolderCreation = list.EnableFolderCreation;
                        }
                        else
                        {
                            newList.EnableFolderCreation = true;
                        }
                        // Moderation and forced checkout are only ever switched on here, never
                        // off, so whatever the template sets stays unless the source list enables
                        // them.
                        if (list.EnableModeration)
                        {
                            newList.EnableModeration = list.EnableModeration;
                        }
                        if (list.EnableVersioning)
                        {
                            newList.EnableVersioning = list.EnableVersioning;
                            newList.MajorVersionLimit = list.MajorVersionLimit;
                            newList.EnableMinorVersions = list.EnableMinorVersion;
                            // The limit on major versions that keep minors is copied only when
                            // minor versions or moderation are on in the source list.
                            if (list.EnableMinorVersion || list.EnableModeration)
                            {
                                newList.MajorWithMinorVersionsLimit = list.MajorWithMinorVersionsLimit;
                            }
                        }
                        if (list.ForceCheckout)
                        {
                            newList.ForceCheckout = list.ForceCheckout;
                        }
                        newList.ExcludeFromOfflineClient = list.ExcludeFromOfflineClient;
                        newList.ContentTypesEnabled = list.AllowContentTypes;
                        // LastModified is formatted to text and parsed back with the invariant
                        // culture. The format string must therefore yield text that invariant
                        // parsing accepts; otherwise Convert.ToDateTime throws and the catch logs
                        // the error.
                        newList.LastItemModifiedDate = Convert.ToDateTime(list.LastModified.ToString(Pelvera.DocKIT.UX.View.ata.lox()), CultureInfo.InvariantCulture);
                        // The settings above are sent in this last round trip. If it fails, the
                        // list exists without them and listCreated is already true.
                        newList.Update();
                        targetCtx.ExecuteQuery();
                    }
                    else
                    {
                        listCreated = false;
                    }
                }
                catch (Exception ex)
                {
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.hki(), Pelvera.DocKIT.UX.View.ata.lqk(), new string[]
                    {
                        libCreationInformation.TargetSiteUrl,
                        list.Title,
                        ex.Message
                    });
                    errorMsg = ex.Message;
                }
            }
            return new Tuple<bool, Guid, string>(listCreated, listId, errorMsg);
        }
    }
}
