/*
 * Builds deployment-manifest objects for a SharePoint site: folders, lists or libraries, files,
 * list items, file versions, role definitions and role assignments, each wrapped in an
 * SPGenericObject "encloser". Each public MountAsync overload creates a one-shot private helper
 * that holds the request message and the shared claims context, then runs its ExecuteAsync. Mount
 * results start at StatusCode -1 and become 0 only once fully built; errors are logged, not
 * thrown. The file, folder and version helpers share a base whose constructor reads approval, time
 * and author metadata and removes those entries from the message before ExecuteAsync copies what
 * remains.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading.Tasks;
using System.Xml.XPath;
using Newtonsoft.Json;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public class SPGenericObjectFactory
    {
        /// <summary>
        /// Claims context used for every CAML and REST request in this class; the nested helpers
        /// copy it in their base constructor, so every helper queries through this same instance.
        /// </summary>
        private readonly SPOnlineClaimsContext _context;

        /// <summary>
        /// The context is stored without a null check, so a null context only fails later, inside a
        /// helper's try block, where the exception is logged.
        /// </summary>
        public SPGenericObjectFactory(SPOnlineClaimsContext context)
        {
            _context = context;
        }

        /// <summary>
        /// The overload is chosen by the message's static type, and each call builds a new helper,
        /// so per-call state such as the item helpers' moderation and time fields never carries
        /// over from one call to the next.
        /// </summary>
        public Task<SPRoleMountResponseMessage> MountAsync(SPRoleMountRequestMessage message)
        {
            return (new SPRoleMountEncloserFactory(this, message)).ExecuteAsync();
        }

        /// <summary>
        /// Builds one role assignment entry from the message; no server request is made for this.
        /// </summary>
        public Task<SPRoleAssignmentMountResponseMessage> MountAsync(SPRoleAssignmentMountRequestMessage message)
        {
            return (new SPRoleAssignmentMountEncloserFactory(this, message)).ExecuteAsync();
        }

        /// <summary>
        /// Issues four site queries and turns their results into a folder encloser and a list or
        /// document library encloser.
        /// </summary>
        public Task<SPListMountResponseMessage> MountAsync(SPListMountRequestMessage message)
        {
            return (new SPListMountEncloserFactory(this, message)).ExecuteAsync();
        }

        /// <summary>
        /// File mount: the helper's base constructor strips metadata from the message here, on the
        /// caller's thread, before the returned task starts.
        /// </summary>
        public Task<SPFileMountResponseMessage> MountAsync(SPFileMountRequestMessage message)
        {
            return (new SPFileMountEncloserFactory(this, message)).ExecuteAsync();
        }

        /// <summary>
        /// Version mount: the returned object is the earlier file response carried in the message,
        /// with one more version prepended to its file and list item, not a new response.
        /// </summary>
        public Task<SPFileMountResponseMessage> MountAsync(SPFileVersionRequestMessage message)
        {
            return (new SPFileVersionMountEncloserFactory(this, message)).ExecuteAsync();
        }

        /// <summary>
        /// Folder mount: goes through the same metadata-stripping base constructor as files.
        /// </summary>
        public Task<SPFolderMountResponseMessage> MountAsync(SPFolderMountRequestMessage message)
        {
            return (new SPFolderMountEncloserFactory(this, message)).ExecuteAsync();
        }

        /// <summary>
        /// Returns an encloser for the folder at relativeUrl, creating the folder through REST
        /// first when the CAML lookup finds nothing. A null result means the lookup, the creation
        /// or the parsing failed; the reason is logged. Both branches below feed the shared block
        /// that builds the SPFolder, and that block runs only when folderDocument is non-null.
        /// </summary>
        public async Task<SPGenericObject> CreateFolderEncloserAsync(string relativeUrl, SPListMountResponseMessage library, SPListCache listCache)
        {
            SPGenericObject result = null;
            // The folder is filled in two phases: the int id is set by whichever branch runs, and
            // the name, id and URLs are set afterwards from folderDocument.
            SPFolder folder = new SPFolder();
            try
            {
                // This stays empty unless the folder has to be created.
                string requestUri = string.Empty;
                // The escaped path is used only in the CAML lookups; the unescaped relativeUrl is
                // what gets split and posted when the folder is created.
                string escapedUrl = Uri.EscapeUriString(relativeUrl);
                string folderCAML = string.Format(SPResources.FolderCAML, library.Folder.ParentWebUrl.TrimEnd('/'), escapedUrl.Quoted());
                // A null document is the cue that the folder doesn't exist yet and must be
                // created.
                XPathDocument folderDocument = await _context.GetDocumentAsync(folderCAML, false).ConfigureAwait(false);
                if (folderDocument == null)
                {
                    // The create endpoint is addressed by the list cache's own web URL and list
                    // ID, not by the library response used in the lookups.
                    requestUri = string.Format(SPResources.CreateFolderURL, listCache.ParentWebUrl, listCache.ID.ToString());

                    // A form digest is fetched right before the POST because the request below
                    // must carry it in the X-REQUESTDIGEST header.
                    string digest = await _context.GetFormDigestAsync().ConfigureAwait(false);

                    // Splits at the last separator. For example, "Docs/Team/Plans" gives parent
                    // "Docs/Team", and the next line gives the folder name "Plans". A path with no
                    // separator makes LastIndexOf return -1, so Substring throws, the outer catch
                    // logs it and null is returned.
                    string webRelativeUrl = relativeUrl.Substring(0, relativeUrl.LastIndexOf(SPResources.UrlPathSeparator));
                    string folderUrl = relativeUrl.Replace(webRelativeUrl, "").Trim('/');

                    // The body wraps a parameters object whose __metadata type and
                    // ParentFolderUrl/FolderValues pairs describe where and under what name the
                    // folder is added; FolderValuesFormat places the leaf name into the values
                    // string.
                    StringContent postContent = new StringContent(
                        JsonConvert.SerializeObject(
                        new
                        {
                            parameters = new
                            {
                                __metadata = new { type = "SP.FolderCreationInformation" },
                                ParentFolderUrl = webRelativeUrl,
                                FolderValues = string.Format(SPResources.FolderValuesFormat, folderUrl)
                            }
                        }), Encoding.UTF8, "application/json");
                    postContent.Headers.Add("X-REQUESTDIGEST", digest);
                    // StringContent sets its own content type, including a charset. It is removed
                    // and rebuilt so the header carries the odata=verbose parameter, which the
                    // verbose __metadata payload format relies on.
                    postContent.Headers.Remove("content-type");
                    postContent.Headers.ContentType = new MediaTypeHeaderValue("application/json");
                    postContent.Headers.ContentType.Parameters.Add(new NameValueHeaderValue("odata", "verbose"));
                    // The using block disposes the response and its stream once the new item has
                    // been read back.
                    using (HttpResponseMessage createResponse = await _context.PostAsync(requestUri, postContent))
                    {
                        if (createResponse.IsSuccessStatusCode)
                        {
                            Stream resultStream = await createResponse.Content.ReadAsStreamAsync();
                            XPathDocument createDocument = new XPathDocument(resultStream);
                            // Only the first entry in the create response is read; if there is
                            // none, folderDocument stays null and the method returns null without
                            // logging an error.
                            XPathNodeIterator nodes = createDocument.CreateNavigator().Select(SPResources.EntryXPath, SPOnlineClaimsContext.DefaultNamespaces);
                            if (nodes.MoveNext())
                            {
                                // EnsureAvailability is given the alias of the expected node, so a
                                // missing id node is reported under that name; ValueAsInt throws
                                // if the text isn't an integer, and the outer catch turns that
                                // into a null result.
                                folder.ListItemIntId = nodes.Current.SelectSingleNode(SPResources.IntEntryIdXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.IntEntryIdAlias).ValueAsInt;
                                // The folder is looked up again by its new list item id so that
                                // folderDocument now holds the same kind of entry as the lookup
                                // path, and the shared block below can read FileLeafRef, UniqueId
                                // and FileRef from it.
                                folderDocument = await _context.GetDocumentAsync(string.Format(SPResources.FolderListItemIDCAML, library.Folder.ParentWebUrl.TrimEnd('/'), library.Library.Id, folder.ListItemIntId), true);
                            }
                            _context.CacheFormDigestIfAvailable(createResponse);
                        }
                        else
                        {
                            // On a failed POST only the reason phrase is logged; folderDocument
                            // stays null, so the method returns null.
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.CreateFolderEncloserSource, SPResources.CreateFolderEventIDText, new string[] { Pelvera.DocKIT.Core.SharePoint.SPResources.ErrorOccuredWhileCreatingRootFolder, createResponse.ReasonPhrase, relativeUrl });
                        }
                    }
                }
                else
                {
                    // Existing folder: the first lookup already gives name, id and URL, but the
                    // int id is read from this second query. A null fetch result throws, and the
                    // outer catch returns null.
                    string folderFetchCAML = string.Format(Core.SharePoint.SPResources.CreatedFolderURL, library.Folder.ParentWebUrl.TrimEnd('/'), escapedUrl.Quoted());
                    XPathDocument fetchDocument = await _context.GetDocumentAsync(folderFetchCAML, true).ConfigureAwait(false);
                    XPathNavigator fetched = fetchDocument.CreateNavigator().SelectSingleNode(SPResources.EntryXPath, SPOnlineClaimsContext.DefaultNamespaces);
                    folder.ListItemIntId = fetched.SelectSingleNode(SPResources.IntEntryIdXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.IntEntryIdAlias).ValueAsInt;
                }

                // True either when the folder already existed or when the create-and-requery
                // succeeded.
                if (folderDocument != null)
                {
                    XPathNavigator folderDetail = folderDocument.CreateNavigator().SelectSingleNode(SPResources.EntryXPath, SPOnlineClaimsContext.DefaultNamespaces);
                    folder.Name = folderDetail.SelectSingleNode(SPResources.FileLeafRefXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.FileLeafRefAlias).GetNodeValueOrEmpty();
                    folder.Id = folderDetail.SelectSingleNode(SPResources.UniqueIdXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.UniqueIdAlias).GetNodeValueOrEmpty();
                    string relUrl = folderDetail.SelectSingleNode(SPResources.FileRefXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.FileRefAlias).GetNodeValueOrEmpty();
                    folder.ParentWebUrl = library.Folder.ParentWebUrl;
                    folder.ParentWebId = library.Folder.ParentWebId;
                    // Cuts the web prefix off the server-relative FileRef. For example, FileRef
                    // "/sites/a/Docs/Plans" with ParentWebUrl "/sites/a" gives "/Docs/Plans",
                    // trimmed to "Docs/Plans". A FileRef shorter than the web URL makes Substring
                    // throw, which the outer catch turns into null.
                    folder.Url = relUrl.Substring(library.Folder.ParentWebUrl.Length).TrimStart('/');
                    folder.SortBehavior = SPResources.DocumentLibrarySortBehavior;
                    folder.ContainingDocumentLibrary = library.Folder.ContainingDocumentLibrary;
                    // The Specified flag must be set, or the int id set above is treated as
                    // absent.
                    folder.ListItemIntIdSpecified = true;

                    // The encloser keeps the full server-relative FileRef as its Url, while the
                    // folder keeps the web-relative form computed above.
                    result = new SPGenericObject
                    {
                        Url = relUrl,
                        ParentWebUrl = folder.ParentWebUrl,
                        ParentWebId = folder.ParentWebId,
                        Id = folder.Id,
                        ObjectType = SPObjectType.SPFolder,
                        ObjectTypeSpecified = true,
                        Item = folder
                    };
                }
            }
            catch (Exception exception)
            {
                // Any failure, including a null node dereference in the parsing above, is logged
                // with its message and collapses to a null result.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.CreateFolderEncloserSource, SPResources.CreateFolderEventIDText, new string[] { exception.Message });
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Builds an encloser for an existing folder known only by its list item id. It runs two
        /// independent queries: one gives the int id, the other the folder's name, unique id and
        /// FileRef. A null result means one of them failed; the exception message is logged.
        /// </summary>
        public async Task<SPGenericObject> CreateFolderEncloserAsync(int folderItemId, SPListMountResponseMessage library)
        {
            SPGenericObject result = null;
            try
            {
                // Queries by item id within the library named by ContainingDocumentLibrary; only
                // IntEntryIdXPath is read from this response.
                XPathDocument itemResponse =
                        await _context.GetDocumentAsync(string.Format(SPResources.UrlByItemIDCAML, library.Folder.ParentWebUrl.TrimEnd('/'), library.Folder.ContainingDocumentLibrary, folderItemId), true).ConfigureAwait(false);

                string urlFetchCAML = string.Format(SPResources.FolderRequestFetchCAMLByItemId, library.Folder.ParentWebUrl.TrimEnd('/'), library.Folder.ContainingDocumentLibrary, folderItemId);

                XPathDocument folderResponse = await _context.GetDocumentAsync(urlFetchCAML, true).ConfigureAwait(false);
                // SelectSingleNode returns null when no entry matches, and the later property
                // reads then throw, which the catch turns into null.
                XPathNavigator folderDetail = folderResponse.CreateNavigator().SelectSingleNode(SPResources.EntryXPath, SPOnlineClaimsContext.DefaultNamespaces);
                XPathNavigator itemDetail = itemResponse.CreateNavigator().SelectSingleNode(SPResources.EntryXPath, SPOnlineClaimsContext.DefaultNamespaces);

                SPFolder folder = new SPFolder();
                folder.Name = folderDetail.SelectSingleNode(SPResources.FileLeafRefXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.FileLeafRefAlias).GetNodeValueOrEmpty();
                folder.ParentWebUrl = library.Folder.ParentWebUrl;
                folder.ParentWebId = library.Folder.ParentWebId;
                string fileRef = folderDetail.SelectSingleNode(SPResources.FileRefXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.FileRefAlias).GetNodeValueOrEmpty();
                // Same prefix cut as in the path-based overload: FileRef minus the web URL length,
                // with leading slashes removed.
                folder.Url = fileRef.Substring(library.Folder.ParentWebUrl.Length).TrimStart('/');
                folder.Id = folderDetail.SelectSingleNode(SPResources.UniqueIdXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.UniqueIdAlias).GetNodeValueOrEmpty();
                folder.SortBehavior = SPResources.DocumentLibrarySortBehavior;
                folder.ContainingDocumentLibrary = library.Folder.ContainingDocumentLibrary;
                folder.ListItemIntId = itemDetail.SelectSingleNode(SPResources.IntEntryIdXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.IntEntryIdAlias).ValueAsInt;
                folder.ListItemIntIdSpecified = true;

                result = new SPGenericObject
                {
                    Url = fileRef,
                    ParentWebUrl = folder.ParentWebUrl,
                    ParentWebId = folder.ParentWebId,
                    Id = folder.Id,
                    ObjectType = SPObjectType.SPFolder,
                    ObjectTypeSpecified = true,
                    Item = folder
                };
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.CreateFolderEncloserSource, SPResources.ExceptionEventIDText, new string[] { exception.Message });
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Base for the one-shot helpers: it pins one request message and the factory's context.
        /// Each ExecuteAsync builds its response from those alone, so a helper must not be reused
        /// for a second message.
        /// </summary>
        private abstract class SPGenericObjectMountEncloserFactory<RequestMessage, ResponseMessage>
            where RequestMessage : MountRequestMessageBase
            where ResponseMessage : MountResponseMessageBase
        {
            /// <summary>
            /// The request being served; the item helpers read and also change its Properties and
            /// Fields lists.
            /// </summary>
            protected readonly RequestMessage Message;
            protected readonly SPGenericObjectFactory Factory;
            protected readonly SPOnlineClaimsContext Context;

            protected SPGenericObjectMountEncloserFactory(SPGenericObjectFactory factory, RequestMessage message)
            {
                Factory = factory;
                // Reading the factory's private _context is allowed because this class is nested
                // inside the factory.
                Context = factory._context;
                Message = message;
            }

            public abstract Task<ResponseMessage> ExecuteAsync();
        }

        /// <summary>
        /// Builds two enclosers for a web: its role definitions, and an empty role assignment
        /// container that is filled elsewhere.
        /// </summary>
        private sealed class SPRoleMountEncloserFactory : SPGenericObjectMountEncloserFactory<SPRoleMountRequestMessage, SPRoleMountResponseMessage>
        {
            public SPRoleMountEncloserFactory(SPGenericObjectFactory factory, SPRoleMountRequestMessage message)
                : base(factory, message)
            {
            }

            public sealed override async Task<SPRoleMountResponseMessage> ExecuteAsync()
            {
                // The status starts at -1 and is set to 0 only after both enclosers are attached,
                // so a mid-way exception leaves a failure response that still carries the request.
                SPRoleMountResponseMessage result = new SPRoleMountResponseMessage { StatusCode = -1, RequestMessage = Message };
                try
                {
                    SPGenericObject roleObjectEncloser = new SPGenericObject();
                    // The encloser id is a fresh GUID on every call, so mounting the same web
                    // twice yields two distinct role enclosers.
                    roleObjectEncloser.Id = Guid.NewGuid().ToString();
                    roleObjectEncloser.ObjectType = SPObjectType.DeploymentRoles;
                    roleObjectEncloser.ObjectTypeSpecified = true;
                    roleObjectEncloser.ParentId = Message.Web.ID.ToString();
                    // The parent id and parent web id are the same web ID, because roles belong to
                    // the web itself.
                    roleObjectEncloser.ParentWebId = roleObjectEncloser.ParentId;
                    roleObjectEncloser.ParentWebUrl = Message.Web.ServerRelativeUrl;
                    Pelvera.DocKIT.Core.Schemas.DeploymentManifest.DeploymentRoles roleCollection = new DeploymentRoles();
                    List<DeploymentRole> deploymentRoles = new List<DeploymentRole>();
                    // RoleDefinitions is awaited as a property, so the definitions may be loaded
                    // on first access; an exception there skips both loops and is logged by the
                    // outer catch.
                    List<SPWebCache.SPRoleCache> roleDefs = await Message.Web.RoleDefinitions;
                    List<string> standardRolesAdded = new List<string>();
                    // First pass: takes every role whose Type is not NoneRoleType, in source
                    // order, keeping only the first role seen for each Name.
                    foreach (var value in roleDefs)
                    {
                        try
                        {
                            if (value.Type == SPResources.NoneRoleType) continue;
                            // Names are compared case-sensitively through List.Contains, so
                            // "Reader" and "reader" would both be kept.
                            if (!standardRolesAdded.Contains(value.Name))
                            {
                                DeploymentRole deploymentRole = new DeploymentRole();
                                deploymentRole.RoleId = value.Id;
                                deploymentRole.Title = value.Title;
                                deploymentRole.Description = value.Description;
                                deploymentRole.PermMask = value.PermissionMask.ToString();
                                deploymentRole.Hidden = value.Hidden;
                                deploymentRole.RoleOrder = value.Order;
                                deploymentRole.Type = value.Type;
                                deploymentRoles.Add(deploymentRole);
                                standardRolesAdded.Add(value.Name);
                            }
                        }
                        catch (Exception exception)
                        {
                            // A failing role is logged and skipped. If the exception came before
                            // the name was recorded, the second pass tries that role again.
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.RoleLocalizationSource, Pelvera.DocKIT.Core.Logging.LogArea.SharePoint, new string[] { SPResources.ErrorInRoleDefinition, exception.Message });
                        }
                    }
                    // Second pass: picks up everything not yet recorded, which means NoneRoleType
                    // roles plus any role that failed above. Those end up after all the other
                    // roles, still deduplicated by Name.
                    foreach (var value in roleDefs)
                    {
                        try
                        {
                            if (!standardRolesAdded.Contains(value.Name))
                            {
                                DeploymentRole deploymentRole = new DeploymentRole();
                                deploymentRole.RoleId = value.Id;
                                deploymentRole.Title = value.Title;
                                deploymentRole.Description = value.Description;
                                deploymentRole.PermMask = value.PermissionMask.ToString();
                                deploymentRole.Hidden = value.Hidden;
                                deploymentRole.RoleOrder = value.Order;
                                deploymentRole.Type = value.Type;
                                deploymentRoles.Add(deploymentRole);
                                standardRolesAdded.Add(value.Name);
                            }
                        }
                        catch (Exception exception)
                        {
                            // An error here only logs; the role is simply missing from the
                            // manifest.
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.RoleLocalizationSource, Pelvera.DocKIT.Core.Logging.LogArea.SharePoint, new string[] { SPResources.ErrorInCustomRoleDefinition, exception.Message });
                        }
                    }
                    roleCollection.Role = deploymentRoles.ToArray();
                    roleObjectEncloser.Item = roleCollection;

                    // The assignment encloser mirrors the role encloser's parent fields but gets
                    // its own GUID, and it starts with an empty assignment list.
                    SPGenericObject roleAssignmentObjectEncloser = new SPGenericObject();
                    roleAssignmentObjectEncloser.Id = Guid.NewGuid().ToString();
                    roleAssignmentObjectEncloser.ObjectType = SPObjectType.DeploymentRoleAssignments;
                    roleAssignmentObjectEncloser.ObjectTypeSpecified = true;
                    roleAssignmentObjectEncloser.ParentId = Message.Web.ID.ToString();
                    roleAssignmentObjectEncloser.ParentWebId = roleAssignmentObjectEncloser.ParentId;
                    roleAssignmentObjectEncloser.ParentWebUrl = Message.Web.ServerRelativeUrl;
                    DeploymentRoleAssignments deploymentRoleAssignmentCollection = new DeploymentRoleAssignments();
                    // The list is created empty here so that later code can add assignments to it
                    // through result.RoleAssignments, which refers to the same collection.
                    deploymentRoleAssignmentCollection.RoleAssignment = new List<DeploymentRoleAssignment>();
                    roleAssignmentObjectEncloser.Item = deploymentRoleAssignmentCollection;

                    result.RoleEncloser = roleObjectEncloser;
                    result.Roles = roleCollection;
                    result.RoleAssignmentEncloser = roleAssignmentObjectEncloser;
                    result.RoleAssignments = deploymentRoleAssignmentCollection;
                    result.StatusCode = 0;
                }
                catch (Exception exception)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.RoleLocalizationSource, Pelvera.DocKIT.Core.Logging.LogArea.SharePoint, new string[] { exception.Message });
                }
                return result;
            }
        }

        /// <summary>
        /// Turns one assignment description from the message into a DeploymentRoleAssignment. No
        /// server call is made; Task.Run only moves the work off the caller's thread.
        /// </summary>
        private sealed class SPRoleAssignmentMountEncloserFactory : SPGenericObjectMountEncloserFactory<SPRoleAssignmentMountRequestMessage, SPRoleAssignmentMountResponseMessage>
        {
            public SPRoleAssignmentMountEncloserFactory(SPGenericObjectFactory factory, SPRoleAssignmentMountRequestMessage message)
                : base(factory, message)
            {
            }

            public sealed override Task<SPRoleAssignmentMountResponseMessage> ExecuteAsync()
            {
                return Task.Run<SPRoleAssignmentMountResponseMessage>(() =>
                {
                    SPRoleAssignmentMountResponseMessage result = new SPRoleAssignmentMountResponseMessage { StatusCode = -1 };
                    try
                    {
                        DeploymentRoleAssignment assignment = new DeploymentRoleAssignment();
                        // Every call gets a new scope id, so each mounted assignment has its own
                        // scope even for the same object.
                        assignment.ScopeId = Guid.NewGuid().ToString();
                        assignment.RoleDefWebId = Message.Web.ID.ToString();
                        // Only the web id identifies where the role definitions live; the URL is
                        // left empty.
                        assignment.RoleDefWebUrl = string.Empty;
                        assignment.ObjectId = Message.DeploymentAssignment.ObjectID.ToString();
                        assignment.ObjectUrl = Message.DeploymentAssignment.ObjectPath;
                        assignment.ObjectType = Message.DeploymentAssignment.ObjectType;
                        assignment.AnonymousPermMask = Message.DeploymentAssignment.AnonymousPermMask;
                        // Copies the message's assignment list into an array, so later changes to
                        // that list don't show up in the result.
                        assignment.Assignment = Message.RoleAssignment.ToArray();
                        result.RoleAssignment = assignment;
                        result.StatusCode = 0;
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.RoleAssignmentMountSource, LogArea.SharePoint, new string[] { exception.Message });
                    }
                    return result;
                });
            }
        }

        /// <summary>
        /// Resolves a list's root folder and the list itself into two enclosers. It runs four
        /// queries in parallel and builds the result only when all four return an entry.
        /// </summary>
        private sealed class SPListMountEncloserFactory : SPGenericObjectMountEncloserFactory<SPListMountRequestMessage, SPListMountResponseMessage>
        {
            public SPListMountEncloserFactory(SPGenericObjectFactory factory, SPListMountRequestMessage message)
                : base(factory, message)
            {
            }

            /// <summary>
            /// Each navigator is the first entry of one query: the current web, the current list,
            /// the list by ID, and the folder item. If any of them is null, the -1 response is
            /// returned with no log entry.
            /// </summary>
            private SPListMountResponseMessage MakeResult(XPathNavigator webs, XPathNavigator list, XPathNavigator listById, XPathNavigator item)
            {
                SPListMountResponseMessage result = new SPListMountResponseMessage { StatusCode = -1, RequestMessage = Message };

                if (webs != null && list != null && listById != null && item != null)
                {
                    try
                    {
                        SPFolder doclibFolder = new SPFolder();
                        doclibFolder.Name = item.SelectSingleNode(SPResources.FileLeafRefXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.FileLeafRefAlias).GetNodeValueOrEmpty();
                        // The name is the fallback URL, and it is replaced below when FileRef lies
                        // under the web URL.
                        doclibFolder.Url = doclibFolder.Name;
                        doclibFolder.ParentWebUrl = listById.SelectSingleNode(SPResources.ServerRelativeUrlAlias, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.ServerRelativeUrlXPath).GetNodeValueOrEmpty();
                        string itemURL = item.SelectSingleNode(SPResources.FileRefXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.FileRefAlias).GetNodeValueOrEmpty();
                        // Example: ParentWebUrl "/sites/a" and item URL "/sites/a/Shared Docs"
                        // give Url "Shared Docs". If the item URL doesn't start with the web URL,
                        // Url stays the bare folder name.
                        if (itemURL.StartsWith(doclibFolder.ParentWebUrl))
                        {
                            doclibFolder.Url = itemURL.Substring(doclibFolder.ParentWebUrl.Length).TrimStart(new char[] { '/' });
                        }
                        // The parent web id comes from the web query, and the containing library
                        // id from the list-by-ID query, both through OWSIDAlias.
                        doclibFolder.ParentWebId = webs.SelectSingleNode(SPResources.OWSIDAlias, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.OWSIDXPath).GetNodeValueOrEmpty();
                        doclibFolder.Id = item.SelectSingleNode(SPResources.UniqueIdXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.FolderUniqueIdAlias).GetNodeValueOrEmpty();
                        doclibFolder.SortBehavior = SPResources.DocumentLibrarySortBehavior;
                        doclibFolder.ContainingDocumentLibrary = listById.SelectSingleNode(SPResources.OWSIDAlias, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.ContainingLibraryIdAlias).GetNodeValueOrEmpty();
                        // The folder's parent id is the UniqueId of the current-list entry, not of
                        // the item itself.
                        doclibFolder.ParentFolderId = list.SelectSingleNode(SPResources.UniqueIdXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.ParentFolderIdAlias).GetNodeValueOrEmpty();
                        // Creation and modification times are the moment of mounting, not server
                        // values. TimeCreated is stored as a DateTime, while TimeLastModified is
                        // stored as a string in VersionHistoryTimeFormat.
                        doclibFolder.TimeCreated = System.DateTime.UtcNow;
                        doclibFolder.TimeCreatedSpecified = true;
                        doclibFolder.TimeLastModified = System.DateTime.UtcNow.ToString(SPResources.VersionHistoryTimeFormat);
                        doclibFolder.TimeLastModifiedSpecified = true;

                        SPGenericObject doclibFolderEncloser = new SPGenericObject();
                        doclibFolderEncloser.Id = doclibFolder.Id;
                        doclibFolderEncloser.ObjectType = SPObjectType.SPFolder;
                        doclibFolderEncloser.ObjectTypeSpecified = true;
                        doclibFolderEncloser.ParentId = doclibFolder.ParentFolderId;
                        doclibFolderEncloser.ParentWebId = doclibFolder.ParentWebId;
                        doclibFolderEncloser.ParentWebUrl = doclibFolder.ParentWebUrl;
                        // The encloser keeps the full server-relative FileRef, while the folder
                        // keeps the web-relative Url computed above.
                        doclibFolderEncloser.Url = item.SelectSingleNode(SPResources.FileRefXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.FileRefAlias).GetNodeValueOrEmpty();
                        doclibFolderEncloser.Item = doclibFolder;

                        // A generic SPList is built when the item URL contains
                        // SPCommon.UrlSplitter or the list's BaseType differs from
                        // DocumentLibrarySortBehavior; otherwise an SPDocumentLibrary is built.
                        // Callers must check result.List or result.Library to match, because only
                        // one of the two is set.
                        if (itemURL.Contains(SPCommon.UrlSplitter) || Message.List.BaseType != SPResources.DocumentLibrarySortBehavior)
                        {
                            SPList library = new SPList();
                            library.RootFolderUrl = doclibFolderEncloser.Url;
                            library.RootFolderId = doclibFolder.Id;
                            library.BaseTemplate = listById.SelectSingleNode(SPResources.BaseTemplateXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.BaseTemplateAlias).GetNodeValueOrEmpty();
                            library.Title = listById.SelectSingleNode(SPResources.TitleXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.TitleAlias).GetNodeValueOrEmpty();
                            // The list id is the containing library id taken from the list-by-ID
                            // query, and the encloser's ParentId is the web, not a folder.
                            library.Id = doclibFolder.ContainingDocumentLibrary;
                            library.ParentWebUrl = doclibFolder.ParentWebUrl;
                            library.ParentWebId = doclibFolder.ParentWebId;
                            // Content types start as an empty collection and are not filled here.
                            library.ContentTypes = new SPContentTypeCollection();

                            SPGenericObject libraryEncloser = new SPGenericObject();
                            libraryEncloser.Id = library.Id;
                            libraryEncloser.Url = library.RootFolderUrl;
                            libraryEncloser.ParentWebUrl = library.ParentWebUrl;
                            libraryEncloser.ParentWebId = library.ParentWebId;
                            libraryEncloser.ParentId = library.ParentWebId;
                            libraryEncloser.ObjectType = SPObjectType.SPList;
                            libraryEncloser.ObjectTypeSpecified = true;
                            libraryEncloser.Item = library;

                            result.Folder = doclibFolder;
                            result.FolderEncloser = doclibFolderEncloser;
                            result.List = library;
                            result.LibraryEncloser = libraryEncloser;
                            result.StatusCode = 0;
                        }
                        else
                        {
                            // Same fields as the SPList branch, but the encloser is typed
                            // SPDocumentLibrary and the object goes into result.Library.
                            SPDocumentLibrary library = new SPDocumentLibrary();
                            library.RootFolderUrl = doclibFolderEncloser.Url;
                            library.RootFolderId = doclibFolder.Id;
                            library.BaseTemplate = listById.SelectSingleNode(SPResources.BaseTemplateXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.BaseTemplateAlias).GetNodeValueOrEmpty();
                            library.Title = listById.SelectSingleNode(SPResources.TitleXPath, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability(SPResources.TitleAlias).GetNodeValueOrEmpty();
                            library.Id = doclibFolder.ContainingDocumentLibrary;
                            library.ParentWebUrl = doclibFolder.ParentWebUrl;
                            library.ParentWebId = doclibFolder.ParentWebId;
                            library.ContentTypes = new SPContentTypeCollection();

                            SPGenericObject libraryEncloser = new SPGenericObject();
                            libraryEncloser.Id = library.Id;
                            libraryEncloser.Url = library.RootFolderUrl;
                            libraryEncloser.ParentWebUrl = library.ParentWebUrl;
                            libraryEncloser.ParentWebId = library.ParentWebId;
                            libraryEncloser.ParentId = library.ParentWebId;
                            libraryEncloser.ObjectType = SPObjectType.SPDocumentLibrary;
                            libraryEncloser.ObjectTypeSpecified = true;
                            libraryEncloser.Item = library;

                            result.Folder = doclibFolder;
                            result.FolderEncloser = doclibFolderEncloser;
                            result.Library = library;
                            result.LibraryEncloser = libraryEncloser;
                            result.StatusCode = 0;
                        }
                    }
                    catch (NullReferenceException exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.SPListMountSource, SPResources.NullReferenceEventIDText, new string[] { exception.Message });
                    }
                }

                return result;
            }

            /// <summary>
            /// Fires the four GETs at once, then builds the result from their first entries. Any
            /// failure falls through to the final line, which returns a fresh -1 response carrying
            /// the request.
            /// </summary>
            public sealed override async Task<SPListMountResponseMessage> ExecuteAsync()
            {
                try
                {
                    // All four requests start before any is awaited, so they run concurrently; the
                    // URLs are built from the web URL without its trailing slash.
                    Task<XPathDocument> webTask = Context.GetDocumentAsync(Message.Web.ServerRelativeUrl.TrimEnd('/') + SPResources.CurrentWebUrl, true);
                    Task<XPathDocument> listTask = Context.GetDocumentAsync(Message.Web.ServerRelativeUrl.TrimEnd('/') + SPResources.CurrentListUrl, true);
                    Task<XPathDocument> listByIDTask = Context.GetDocumentAsync(string.Format(SPResources.CurrentListByIDUrl, Message.Web.ServerRelativeUrl.TrimEnd('/'), Message.List.ID), true);
                    Task<XPathDocument> itemByIDTask = Context.GetDocumentAsync(string.Format(SPResources.FolderByListIDAndItemIDUrl, Message.Web.ServerRelativeUrl.TrimEnd('/'), Message.List.ID), true);
                    try
                    {
                        // If a request fails, the await throws. The AggregateException handler
                        // logs only HttpRequestException entries and marks every entry handled;
                        // other exceptions go to the outer catch, which logs them.
                        await Task.WhenAll(webTask, listTask, listByIDTask, itemByIDTask);
                        // A task whose document is null makes CreateNavigator throw here, which
                        // the outer catch logs before the -1 response is returned.
                        XPathNavigator webs = webTask.Result.CreateNavigator().SelectSingleNode(SPResources.EntryXPath, SPOnlineClaimsContext.DefaultNamespaces);
                        XPathNavigator lists = listTask.Result.CreateNavigator().SelectSingleNode(SPResources.EntryXPath, SPOnlineClaimsContext.DefaultNamespaces);
                        XPathNavigator listByID = listByIDTask.Result.CreateNavigator().SelectSingleNode(SPResources.EntryXPath, SPOnlineClaimsContext.DefaultNamespaces);
                        XPathNavigator itemByID = itemByIDTask.Result.CreateNavigator().SelectSingleNode(SPResources.EntryXPath, SPOnlineClaimsContext.DefaultNamespaces);
                        return MakeResult(webs, lists, listByID, itemByID);
                    }
                    catch (AggregateException aggregateException)
                    {
                        aggregateException.Handle((exception) =>
                        {
                            if (exception is System.Net.Http.HttpRequestException)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.SPListMountSource, SPResources.ExceptionEventIDText, new string[] { exception.Message });
                            }
                            return true;
                        });
                    }
                }
                catch (Exception exception)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.SPListMountSource, SPResources.ExceptionEventIDText, new string[] { exception.Message });
                }
                return new SPListMountResponseMessage { StatusCode = -1, RequestMessage = Message };
            }
        }

        /// <summary>
        /// Shared base for the file, folder and version helpers. Its constructor runs while the
        /// helper is created, before ExecuteAsync. It fills the fields below from the message's
        /// metadata and removes the consumed entries from Message.Properties and Message.Fields, so
        /// the arrays copied later never contain them.
        /// </summary>
        private abstract class SPItemMountEncloserFactory<ItemRequestMessage, ResponseMessage> : SPGenericObjectMountEncloserFactory<ItemRequestMessage, ResponseMessage>
            where ItemRequestMessage : SPItemMountRequestMessage
            where ResponseMessage : MountResponseMessageBase
        {
            /// <summary>
            /// Filled by FetchApproval; if the status is missing or not recognized, it is Approved.
            /// </summary>
            protected SPModerationStatusType moderationStatus;
            protected string moderationComments = string.Empty;
            protected string checkinComments = string.Empty;
            /// <summary>
            /// The UtcNow initializers are overwritten by FetchCreations or FetchUpdatedTimes,
            /// which every constructor path calls.
            /// </summary>
            protected DateTime createdDateTime = DateTime.UtcNow;
            protected DateTime modifiedDateTime = DateTime.UtcNow;
            /// <summary>
            /// ContentTypeId is written on list items only when this is non-blank.
            /// </summary>
            protected string contentTypeId = string.Empty;
            /// <summary>
            /// Author and modifier become either the source value from the file metadata or the
            /// context's user ID.
            /// </summary>
            protected string author = string.Empty;
            protected string modifier = string.Empty;

            /// <summary>
            /// Picks the metadata steps by message shape. Version messages, and messages with
            /// attachments, take creation times that fall back to now. Messages without attachments
            /// take updated times that fall back to the source item's times. On every path
            /// FetchApproval runs first, because the check-in comment logic reads moderationStatus.
            /// </summary>
            protected SPItemMountEncloserFactory(SPGenericObjectFactory factory, ItemRequestMessage message)
                : base(factory, message)
            {
                if (message.Version != null)
                {
                    FetchApproval();
                    FetchCreations();
                    SkipModifierAuditing();
                    FetchContentType();
                    // Every path ends by removing the ParentContainment entry from both
                    // collections, so that entry is never copied into the manifest.
                    NeutralizeSPFile(SPResources.ParentContainment);
                    NeutralizeItemField(SPResources.ParentContainment);
                    return;
                }
                if (message.Attachments == null)
                {
                    FetchApproval();
                    FetchUpdatedTimes();
                    UpdateModificationAuditing();
                    NeutralizeSPFile(SPResources.ParentContainment);
                    NeutralizeItemField(SPResources.ParentContainment);
                    return;
                }
                FetchApproval();
                FetchCreations();
                SkipModifierAuditing();
                FetchContentType();
                NeutralizeSPFile(SPResources.ParentContainment);
                NeutralizeItemField(SPResources.ParentContainment);
            }

            /// <summary>
            /// Finds the target user ID mapped from a source user ID or login name, comparing both
            /// exactly; returns null when nothing matches.
            /// </summary>
            protected string GetUserMappingProperty(string propertyName)
            {
                UserDomainMapping userMappings = this.Message.TargetList.MappedUsers.userMappings.Find(mapping => mapping.SourceUserID == propertyName || mapping.SourceLoginName == propertyName);
                string result;
                if (userMappings == null)
                {
                    result = null;
                }
                else
                {
                    result = userMappings.TargetUserID;
                }
                return result;
            }

            /// <summary>
            /// Returns the value of the first property whose name matches ignoring case, or null
            /// when none does, so callers can use ?? for defaults.
            /// </summary>
            protected string GetFileMetaDataProperty(string propertyName)
            {
                DictionaryEntry dictionaryEntry = Message.Properties.Find(entry => string.Equals(entry.Name, propertyName, StringComparison.InvariantCultureIgnoreCase));
                return dictionaryEntry != null ? dictionaryEntry.Value : null;
            }

            /// <summary>
            /// Removes the first property whose name matches ignoring case; a second entry with the
            /// same name stays. A missing entry and a successful removal are traced only; an error
            /// is logged only when Remove reports false for an entry that was just found.
            /// </summary>
            protected void NeutralizeSPFile(string propertyName)
            {
                DictionaryEntry dictionaryEntry = Message.Properties.Find(entry => string.Equals(entry.Name, propertyName, StringComparison.InvariantCultureIgnoreCase));
                if (dictionaryEntry == null)
                {
                    LogService.Trace(delegate
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SPResources.NeutralizationSource, SPResources.TrivialEventIDText, new string[]
                        {
                            SPResources.NeutralizationFileMetaNotPresent,
                            propertyName,
                            Message.ContainerFolder.Url,
                            Message.Name
                        });
                    });
                    return;
                }
                if (Message.Properties.Remove(dictionaryEntry))
                {
                    LogService.Trace(delegate
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SPResources.NeutralizationSource, SPResources.TrivialEventIDText, new string[]
                        {
                            SPResources.NeutralizationFileMetaSucceeded,
                            propertyName,
                            Message.ContainerFolder.Url,
                            Message.Name
                        });
                    });
                    return;
                }
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.SPFolderMountSource, LogArea.SharePoint, new string[]
                {
                    SPResources.NeutralizationFileMetaFailed,
                    propertyName,
                    Message.ContainerFolder.Url,
                    Message.Name
                });
            }

            /// <summary>
            /// Same lookup as for file properties, but over the item's field list.
            /// </summary>
            protected string GetItemMetaDataProperty(string fieldName)
            {
                SPField spfield = Message.Fields.Find(field => string.Equals(field.Name, fieldName, StringComparison.InvariantCultureIgnoreCase));
                return spfield != null ? spfield.Value : null;
            }

            /// <summary>
            /// Field counterpart of NeutralizeSPFile, removing only the first field that matches
            /// ignoring case, with the same three logging outcomes.
            /// </summary>
            protected void NeutralizeItemField(string fieldName)
            {
                SPField spfield = Message.Fields.Find(field => string.Equals(field.Name, fieldName, StringComparison.InvariantCultureIgnoreCase));
                if (spfield == null)
                {
                    LogService.Trace(delegate
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SPResources.NeutralizationSource, SPResources.ItemNeutralizationEventIDText, new string[]
                        {
                            SPResources.NeutralizationListMetaNotPresent,
                            fieldName,
                            Message.ContainerFolder.Url,
                            Message.Name
                        });
                    });
                    return;
                }
                if (Message.Fields.Remove(spfield))
                {
                    LogService.Trace(delegate
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SPResources.NeutralizationSource, SPResources.ItemNeutralizationEventIDText, new string[]
                        {
                            SPResources.NeutralizationListMetaSucceeded,
                            fieldName,
                            Message.ContainerFolder.Url,
                            Message.Name
                        });
                    });
                    return;
                }
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.NeutralizationSource, SPResources.ItemNeutralizationEventIDText, new string[]
                {
                    SPResources.NeutralizationListMetaFailed,
                    fieldName,
                    Message.ContainerFolder.Url,
                    Message.Name
                });
            }

            /// <summary>
            /// Reads the original moderation status and then removes it from both properties and
            /// fields before matching. The match is exact and case-sensitive, so a text that
            /// differs only in case falls through to Approved, as does a missing value.
            /// </summary>
            private SPModerationStatusType GetModerationStatus()
            {
                string status = GetFileMetaDataProperty(SPResources.OriginalModerationStatus);
                NeutralizeSPFile(SPResources.OriginalModerationStatus);
                NeutralizeItemField(SPResources.OriginalModerationStatus);
                if (status == SPResources.ModerationStatusApprovedText)
                {
                    return SPModerationStatusType.Approved;
                }
                if (status == SPResources.ModerationStatusDraftText)
                {
                    return SPModerationStatusType.Draft;
                }
                if (status == SPResources.ModerationStatusPendingText)
                {
                    return SPModerationStatusType.Pending;
                }
                if (status == SPResources.ModerationStatusRejectedText)
                {
                    // The "rejected" text maps to Denied.
                    return SPModerationStatusType.Denied;
                }
                if (status == SPResources.ModerationStatusScheduledText)
                {
                    return SPModerationStatusType.Scheduled;
                }
                return SPModerationStatusType.Approved;
            }

            /// <summary>
            /// Reads the original moderation comment and traces it when present. The property is
            /// removed whether or not it had a value, and blank becomes an empty string.
            /// </summary>
            private string GetModerationComments()
            {
                string moderationComments = GetFileMetaDataProperty(SPResources.OriginalModerationComment);
                if (!string.IsNullOrWhiteSpace(moderationComments))
                {
                    LogService.Trace(delegate
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SPResources.FetchApprovalDirective, SPResources.FetchModerationDirectiveComment, new string[]
                        {
                            moderationComments
                        });
                    });
                }
                NeutralizeSPFile(SPResources.OriginalModerationComment);
                if (string.IsNullOrWhiteSpace(moderationComments))
                {
                    return string.Empty;
                }
                return moderationComments;
            }

            /// <summary>
            /// Uses the file-level original check-in comment, and falls back to the item's check-in
            /// field when that is blank. The file property is kept when the status is not Approved
            /// and a comment exists, so in that case it is copied into the file's properties later;
            /// the item field is always removed.
            /// </summary>
            private string GetCheckinComments()
            {
                string checkinComments = GetFileMetaDataProperty(SPResources.OriginalCheckInComment);
                if (string.IsNullOrWhiteSpace(checkinComments))
                {
                    checkinComments = GetItemMetaDataProperty(SPResources.CheckInComment);
                }
                if (!string.IsNullOrWhiteSpace(checkinComments))
                {
                    LogService.Trace(delegate
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SPResources.FetchApprovalDirective, SPResources.CheckinDirectiveComment, new string[]
                        {
                            checkinComments
                        });
                    });
                }
                // Reads moderationStatus, so GetModerationStatus must already have run, which
                // FetchApproval ensures by its order.
                if (moderationStatus == SPModerationStatusType.Approved || string.IsNullOrWhiteSpace(checkinComments))
                {
                    NeutralizeSPFile(SPResources.OriginalCheckInComment);
                }
                NeutralizeItemField(SPResources.CheckInComment);
                if (string.IsNullOrWhiteSpace(checkinComments))
                {
                    return string.Empty;
                }
                return checkinComments;
            }

            /// <summary>
            /// The order is required: the check-in step depends on the status assigned first.
            /// </summary>
            private void FetchApproval()
            {
                this.moderationStatus = GetModerationStatus();
                this.moderationComments = GetModerationComments();
                this.checkinComments = GetCheckinComments();
            }

            /// <summary>
            /// Used for messages without attachments: takes created and modified times from the
            /// item fields, and falls back to the source list item's own times when a field is
            /// blank or doesn't parse.
            /// </summary>
            private void FetchUpdatedTimes()
            {
                string createdTimeString = GetItemMetaDataProperty(SPResources.Created);
                DateTime createdTime = Message.SourceListItem.Created;
                if (string.IsNullOrWhiteSpace(createdTimeString))
                {
                    createdDateTime = createdTime;
                }
                else if (DateTime.TryParseExact(createdTimeString, SPCommon.SharePointDateTimeFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out createdTime))
                {
                    createdDateTime = createdTime;
                }
                else
                {
                    createdDateTime = Message.SourceListItem.Created;
                }
                // Created is removed under the same name from properties and fields, whereas the
                // modified time below is removed as OriginalModifiedTime from properties and as
                // Modified from fields.
                NeutralizeSPFile(SPResources.Created);
                NeutralizeItemField(SPResources.Created);


                string modifiedTimeString = GetItemMetaDataProperty(SPResources.Modified);
                DateTime modifiedTime = Message.SourceListItem.Modified;
                if (string.IsNullOrWhiteSpace(modifiedTimeString))
                {
                    modifiedDateTime = modifiedTime;
                }
                else if (DateTime.TryParseExact(modifiedTimeString, SPCommon.SharePointDateTimeFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out modifiedTime))
                {
                    modifiedDateTime = modifiedTime;
                }
                else
                {
                    modifiedDateTime = Message.SourceListItem.Modified;
                }
                NeutralizeSPFile(SPResources.OriginalModifiedTime);
                NeutralizeItemField(SPResources.Modified);
            }

            /// <summary>
            /// Author and editor come from file metadata and default to the context's user ID; both
            /// the file property and the matching item field are then removed.
            /// </summary>
            private void UpdateModificationAuditing()
            {
                author = (GetFileMetaDataProperty(SPResources.SPAuthor) ?? Context.UserID.ToString());
                NeutralizeSPFile(SPResources.SPAuthor);
                NeutralizeItemField(SPResources.Author);
                modifier = (GetFileMetaDataProperty(SPResources.SPEditor) ?? Context.UserID.ToString());
                NeutralizeSPFile(SPResources.SPEditor);
                NeutralizeItemField(SPResources.Editor);
            }

            /// <summary>
            /// Used for version and attachment messages: same parsing as FetchUpdatedTimes, but a
            /// blank or unparsable value becomes the current UTC time instead of a source item
            /// time.
            /// </summary>
            private void FetchCreations()
            {
                string createdTimeString = GetItemMetaDataProperty(SPResources.Created);
                DateTime createdTime = DateTime.UtcNow;
                if (string.IsNullOrWhiteSpace(createdTimeString))
                {
                    createdDateTime = createdTime;
                }
                else if (DateTime.TryParseExact(createdTimeString, SPCommon.SharePointDateTimeFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out createdTime))
                {
                    createdDateTime = createdTime;
                }
                else
                {
                    createdDateTime = DateTime.UtcNow;
                }
                NeutralizeSPFile(SPResources.Created);
                NeutralizeItemField(SPResources.Created);
                string modifiedTimeString = GetItemMetaDataProperty(SPResources.Modified);
                DateTime modifiedTime = DateTime.UtcNow;
                if (string.IsNullOrWhiteSpace(modifiedTimeString))
                {
                    modifiedDateTime = modifiedTime;
                }
                else if (DateTime.TryParseExact(modifiedTimeString, SPCommon.SharePointDateTimeFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out modifiedTime))
                {
                    modifiedDateTime = modifiedTime;
                }
                else
                {
                    modifiedDateTime = DateTime.UtcNow;
                }
                NeutralizeSPFile(SPResources.OriginalModifiedTime);
                NeutralizeItemField(SPResources.Modified);
            }

            /// <summary>
            /// Same steps and defaults as UpdateModificationAuditing; both fill author and modifier
            /// and remove the four related entries.
            /// </summary>
            private void SkipModifierAuditing()
            {
                author = (GetFileMetaDataProperty(SPResources.SPAuthor) ?? Context.UserID.ToString());
                NeutralizeSPFile(SPResources.SPAuthor);
                NeutralizeItemField(SPResources.Author);
                modifier = (GetFileMetaDataProperty(SPResources.SPEditor) ?? Context.UserID.ToString());
                NeutralizeSPFile(SPResources.SPEditor);
                NeutralizeItemField(SPResources.Editor);
            }

            private void FetchContentType()
            {
            }
        }

        /// <summary>
        /// Builds an SPFile and the list item that carries it, each with its own encloser, from the
        /// message and the metadata fields the base constructor set.
        /// </summary>
        private sealed class SPFileMountEncloserFactory : SPItemMountEncloserFactory<SPFileMountRequestMessage, SPFileMountResponseMessage>
        {
            public SPFileMountEncloserFactory(SPGenericObjectFactory factory, SPFileMountRequestMessage message)
                : base(factory, message)
            {
            }

            /// <summary>
            /// Copies the file as a first version: same id, times, authors, blob and int id, with
            /// Version set to Version10 and the message's remaining properties attached. It returns
            /// null if copying throws.
            /// </summary>
            private SPFile MakeSPFileVersion(SPFile file)
            {
                SPFile file2 = null;
                try
                {
                    file2 = new SPFile();
                    file2.Url = file.Url;
                    file2.ParentWebId = file.ParentWebId;
                    file2.Id = file.Id;
                    file2.TimeCreated = file.TimeCreated;
                    file2.TimeCreatedSpecified = true;
                    file2.TimeLastModified = file.TimeLastModified;
                    file2.TimeLastModifiedSpecified = true;
                    file2.Name = file.Name;
                    file2.ModifiedBy = file.ModifiedBy;
                    file2.Author = file.Author;
                    file2.FileValue = file.FileValue;
                    file2.Version = SPResources.Version10;
                    file2.ListItemIntId = file.ListItemIntId;
                    file2.ListItemIntIdSpecified = true;
                    if (Message.Properties != null)
                    {
                        // Copies the property list into an array, so it holds what is left after
                        // the base constructor's removals.
                        file2.Properties = Message.Properties.ToArray();
                    }
                    SPGenericObject fileEncloser = new SPGenericObject();
                    fileEncloser.Url = string.Format(Core.SharePoint.SPResources.FullListItemUrlFormat, Message.ContainerFolderEncloser.Url, file.Name);
                    fileEncloser.ParentWebUrl = Message.ContainerFolder.ParentWebUrl;
                    fileEncloser.ParentWebId = Message.ContainerFolder.ParentWebId;
                    fileEncloser.ParentId = Message.ContainerFolder.Id;
                    fileEncloser.ObjectType = SPObjectType.SPFile;
                    fileEncloser.ObjectTypeSpecified = true;
                    fileEncloser.Id = file2.Id;
                    fileEncloser.Item = file2;
                }
                catch (Exception exception)
                {
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Core.SharePoint.SPResources.SPFileMountSource, SPResources.FileVersionEventIDText, new string[] { exception.Message });
                }
                return file2;
            }

            /// <summary>
            /// Builds the item's first version from the list item and its file. The version shares
            /// the item's id and takes its times, authors and version from the file. Null is
            /// returned and logged if anything throws.
            /// </summary>
            private SPListItem MakeSPListItemVersion(SPListItem item, SPFile file)
            {
                try
                {
                    string fileUrl = file.Url;
                    SPListItem listItem = new SPListItem();
                    listItem.ParentWebId = Message.ContainerFolder.ParentWebId;
                    listItem.Id = item.Id;
                    listItem.TimeCreated = file.TimeCreated;
                    listItem.TimeCreatedSpecified = true;
                    listItem.TimeLastModified = file.TimeLastModified;
                    listItem.TimeLastModifiedSpecified = true;
                    listItem.Name = file.Name;
                    listItem.ModifiedBy = file.ModifiedBy;
                    listItem.Author = file.Author;
                    listItem.Version = file.Version;
                    listItem.ModerationStatus = item.ModerationStatus;
                    listItem.ModerationStatusSpecified = true;
                    // The content type is copied only when the source item has one, so a blank id
                    // is never written.
                    if (!string.IsNullOrWhiteSpace(item.ContentTypeId))
                    {
                        listItem.ContentTypeId = item.ContentTypeId;
                    }
                    listItem.DirName = SPResources.DoclibContainer;
                    listItem.ParentListId = Message.ContainerFolder.ContainingDocumentLibrary;
                    // The int id comes from the file, which the caller has already set to the same
                    // itemId as the item.
                    listItem.IntId = file.ListItemIntId;
                    listItem.IntIdSpecified = true;

                    listItem.Fields = new SPFieldCollection();
                    if (Message.Fields != null)
                    {
                        listItem.Fields.Field = Message.Fields.ToArray();
                    }

                    SPGenericObject encloserWrapper = new SPGenericObject();
                    encloserWrapper.Url = fileUrl;
                    encloserWrapper.ParentWebUrl = Message.ContainerFolder.ParentWebUrl;
                    encloserWrapper.ParentWebId = Message.ContainerFolder.ParentWebId;
                    encloserWrapper.ParentId = Message.ContainerFolder.ContainingDocumentLibrary;
                    encloserWrapper.ObjectType = SPObjectType.SPListItem;
                    encloserWrapper.ObjectTypeSpecified = true;
                    encloserWrapper.Id = listItem.Id;
                    encloserWrapper.Item = listItem;

                    return listItem;
                }
                catch (Exception exception)
                {
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Core.SharePoint.SPResources.SPFileMountSource, SPResources.ListItemVersionEventIDText, new string[] { exception.Message });
                }
                return null;
            }

            /// <summary>
            /// Builds attachment records from Message.Attachments, where each Key is the stored
            /// file value and each Value is the attachment URL. Any failure logs and returns null
            /// for the whole set, not a partial one.
            /// </summary>
            private SPAttachment[] MakeAttachmentCollectionStub(SPListItem item)
            {
                try
                {
                    List<SPAttachment> attachments = new List<SPAttachment>();
                    foreach (KeyValuePair<string, string> attachment in Message.Attachments)
                    {
                        // The attachment name is the last non-empty path segment. For example, a
                        // Value ending in ".../Attachments/5/report.pdf" gives the name
                        // "report.pdf".
                        string[] urlParts = attachment.Value.Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
                        string name = urlParts[urlParts.Length - 1];
                        SPAttachment sproxyAttachment = new SPAttachment();
                        sproxyAttachment.Author = item.Author;
                        sproxyAttachment.ParentWebId = item.ParentWebId;
                        sproxyAttachment.Id = Guid.NewGuid().ToString();
                        // Only the second piece after splitting on SPCommon.UrlSplitter goes into
                        // the URL format; a Value without the splitter has no index 1 and throws,
                        // which drops all attachments.
                        sproxyAttachment.Url = string.Format(Resources.AttachmentNameURLFormat, attachment.Value.Split(new string[] { SPCommon.UrlSplitter }, StringSplitOptions.RemoveEmptyEntries)[1]);
                        // The item times are strings written in VersionHistoryTimeFormat and are
                        // parsed back with the current culture; a mismatch throws FormatException
                        // and is logged.
                        sproxyAttachment.TimeLastModified = Convert.ToDateTime(item.TimeLastModified);
                        sproxyAttachment.TimeCreated = Convert.ToDateTime(item.TimeCreated);
                        sproxyAttachment.Name = name;
                        sproxyAttachment.FileValue = attachment.Key;
                        sproxyAttachment.ModifiedBy = item.ModifiedBy;
                        attachments.Add(sproxyAttachment);
                    }
                    return attachments.ToArray();
                }
                catch (Exception exception)
                {
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Core.SharePoint.SPResources.SPFileMountSource, SPResources.AttachmentEventIDText, new string[] { exception.Message });
                }
                return null;
            }

            /// <summary>
            /// Maps each attachment pair to a link whose target URL is the Key and target id the
            /// Value, so the roles of Key and Value are the reverse of their use in the attachment
            /// records above.
            /// </summary>
            private SPLink[] MakeAttachmentLinksCollectionStub(SPListItem item)
            {
                try
                {
                    List<SPLink> attachment = new List<SPLink>();
                    foreach (KeyValuePair<string, string> links in Message.Attachments)
                    {
                        SPLink sproxyLink = new SPLink();
                        sproxyLink.IsDirty = false;
                        sproxyLink.TargetUrl = links.Key;
                        sproxyLink.TargetId = links.Value;
                        attachment.Add(sproxyLink);
                    }
                    return attachment.ToArray();
                }
                catch (Exception exception)
                {
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Core.SharePoint.SPResources.SPFileMountSource, SPResources.AttachmentLinkEventIDText, new string[] { exception.Message });
                }
                return null;
            }

            /// <summary>
            /// Builds the file, its encloser, the list item and its encloser on a thread-pool
            /// thread. The result status becomes 0 only after all four are attached; any exception
            /// logs and returns the -1 response.
            /// </summary>
            public sealed override Task<SPFileMountResponseMessage> ExecuteAsync()
            {
                return Task.Run<SPFileMountResponseMessage>(delegate ()
                {
                    SPFileMountResponseMessage result = new SPFileMountResponseMessage
                    {
                        StatusCode = -1
                    };
                    try
                    {
                        string itemFileStr = Message.Name;
                        SPFile file = new SPFile();
                        // The file URL joins the container folder's web-relative URL with the
                        // name, while the encloser URL below joins the container encloser's full
                        // URL, so the two differ in prefix.
                        file.Url = string.Format(Core.SharePoint.SPResources.FullListItemUrlFormat, Message.ContainerFolder.Url, itemFileStr);
                        file.Name = itemFileStr;
                        file.ParentWebUrl = Message.ContainerFolder.ParentWebUrl;
                        file.ParentWebId = Message.ContainerFolder.ParentWebId;
                        file.ParentId = Message.ContainerFolder.Id;
                        file.Id = Message.UniqueID.ToString();
                        // Times are stored as strings in VersionHistoryTimeFormat, from values the
                        // base constructor already resolved.
                        file.TimeCreated = createdDateTime.ToString(Core.SharePoint.SPResources.VersionHistoryTimeFormat);
                        file.TimeCreatedSpecified = true;
                        file.TimeLastModified = modifiedDateTime.ToString(Core.SharePoint.SPResources.VersionHistoryTimeFormat);
                        file.TimeLastModifiedSpecified = true;
                        file.Author = author;
                        file.ModifiedBy = modifier;
                        // FileValue points at the stored blob, not at content held in the message.
                        file.FileValue = Message.BlobName;
                        file.ListId = Message.ContainerFolder.ContainingDocumentLibrary;
                        // Without attachments the message's Index is the int id; with attachments
                        // the source item's own id is kept. For example, Index 3 with source id 42
                        // gives 3 in the first case and 42 in the second.
                        int itemId = (Message.Attachments == null) ? Message.Index : Message.SourceListItem.Id;
                        file.ListItemIntId = itemId;
                        file.ListItemIntIdSpecified = true;
                        if (!string.IsNullOrWhiteSpace(checkinComments))
                        {
                            file.CheckinComment = checkinComments;
                        }
                        bool processVersions = Message.TargetList.EnableVersioning;
                        // Versioned targets with attachments put the properties on a first-version
                        // copy. Every other case puts them on the file itself, so the properties
                        // appear in exactly one of the two places.
                        if (processVersions && Message.Attachments != null)
                        {
                            file.Versions = new List<SPFile>
                            {
                                MakeSPFileVersion(file)
                            };
                        }
                        else
                        {
                            if (Message.Properties != null)
                            {
                                file.Properties = Message.Properties.ToArray();
                            }
                        }
                        SPGenericObject fileEncloser = new SPGenericObject();
                        fileEncloser.Url = string.Format(Core.SharePoint.SPResources.FullListItemUrlFormat, Message.ContainerFolderEncloser.Url, itemFileStr);
                        fileEncloser.ParentWebUrl = Message.ContainerFolder.ParentWebUrl;
                        fileEncloser.ParentWebId = Message.ContainerFolder.ParentWebId;
                        fileEncloser.ParentId = Message.ContainerFolder.Id;
                        fileEncloser.ObjectType = SPObjectType.SPFile;
                        fileEncloser.ObjectTypeSpecified = true;
                        fileEncloser.Id = file.Id;
                        fileEncloser.Item = file;
                        SPListItem item = new SPListItem();
                        item.ParentWebId = Message.ContainerFolder.ParentWebId;
                        // The list item gets a fresh GUID, separate from the file id; DocId below
                        // links it back to the file.
                        item.Id = Guid.NewGuid().ToString();
                        item.TimeCreated = file.TimeCreated;
                        item.TimeCreatedSpecified = true;
                        item.TimeLastModified = file.TimeLastModified;
                        item.TimeLastModifiedSpecified = true;
                        item.ParentFolderId = Message.ContainerFolder.Id;
                        item.Name = file.Name;
                        item.Author = file.Author;
                        item.ModifiedBy = file.ModifiedBy;
                        item.Version = file.Version;
                        // The moderation status is always written, defaulting to Approved; the
                        // comment and content type are written only when non-blank.
                        item.ModerationStatus = moderationStatus;
                        item.ModerationStatusSpecified = true;
                        if (!string.IsNullOrWhiteSpace(moderationComments))
                        {
                            item.ModerationComment = moderationComments;
                        }
                        if (!string.IsNullOrWhiteSpace(contentTypeId))
                        {
                            item.ContentTypeId = contentTypeId;
                        }
                        item.DocId = file.Id;
                        item.DirName = SPResources.DoclibContainer;
                        item.ParentListId = Message.ContainerFolder.ContainingDocumentLibrary;
                        // Every file item gets the same fixed order value of 100, unlike folders,
                        // whose order grows with their id.
                        item.Order = 100f;
                        item.OrderSpecified = true;
                        item.DocType = ListItemDocType.File;
                        item.FileUrl = file.Url;
                        item.IntId = itemId;
                        item.IntIdSpecified = true;
                        item.Fields = new SPFieldCollection();
                        if (Message.Fields != null)
                        {
                            item.Fields.Field = Message.Fields.ToArray();
                        }
                        // Mirrors the file-version condition above, so a file and its item either
                        // both get a first version or neither does.
                        if (processVersions && Message.Attachments != null)
                        {
                            item.Versions = new List<SPListItem>
                            {
                                MakeSPListItemVersion(item, file)
                            };
                        }
                        // An empty attachment collection produces no stub array, and neither does
                        // a null one.
                        if (Message.Attachments != null && Message.Attachments.Count > 0)
                        {
                            item.Attachments = MakeAttachmentCollectionStub(item);
                        }
                        SPGenericObject itemEncloser = new SPGenericObject();
                        itemEncloser.Url = fileEncloser.Url;
                        itemEncloser.ParentWebUrl = Message.ContainerFolder.ParentWebUrl;
                        itemEncloser.ParentWebId = Message.ContainerFolder.ParentWebId;
                        // The item encloser's parent is the containing library, not the folder,
                        // while its URL matches the file encloser's URL.
                        itemEncloser.ParentId = Message.ContainerFolder.ContainingDocumentLibrary;
                        itemEncloser.ObjectType = SPObjectType.SPListItem;
                        itemEncloser.ObjectTypeSpecified = true;
                        itemEncloser.Id = item.Id;
                        itemEncloser.Item = item;
                        result.File = file;
                        result.FileEncloser = fileEncloser;
                        result.ListItem = item;
                        result.ListItemEncloser = itemEncloser;
                        result.StatusCode = 0;
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.SPFileMountSource, LogArea.SharePoint, new string[] { exception.Message });
                    }
                    return result;
                });
            }
        }

        /// <summary>
        /// Adds one version to a file that an earlier file mount produced. It reuses the ids, URL
        /// and creation time from Message.Response, and uses this message's resolved metadata for
        /// the rest.
        /// </summary>
        private sealed class SPFileVersionMountEncloserFactory : SPItemMountEncloserFactory<SPFileVersionRequestMessage, SPFileMountResponseMessage>
        {
            public SPFileVersionMountEncloserFactory(SPGenericObjectFactory factory, SPFileVersionRequestMessage message)
                : base(factory, message)
            {
            }

            /// <summary>
            /// On failure the error is logged and the earlier response is returned with its status
            /// unchanged, so callers cannot tell from StatusCode alone whether the version was
            /// added.
            /// </summary>
            public sealed override Task<SPFileMountResponseMessage> ExecuteAsync()
            {
                return Task.Run<SPFileMountResponseMessage>(delegate ()
                {
                    try
                    {
                        // The response must come from a file mount that created the Versions
                        // lists, which happens only for versioned targets with attachments;
                        // otherwise the Insert calls below hit null and throw.
                        SPFileMountResponseMessage response = this.Message.Response;
                        SPFile file = new SPFile();
                        file.Url = response.File.Url;
                        file.ParentWebId = response.File.ParentWebId;
                        file.Id = response.File.Id;
                        // The creation time stays the original file's, while the modified time
                        // comes from this version's metadata.
                        file.TimeCreated = response.File.TimeCreated;
                        file.TimeCreatedSpecified = true;
                        file.TimeLastModified = this.modifiedDateTime.ToString(SPResources.VersionHistoryTimeFormat);
                        file.TimeLastModifiedSpecified = true;
                        file.Name = response.File.Name;
                        file.ModifiedBy = this.modifier;
                        file.Author = this.author;
                        file.FileValue = this.Message.BlobName;
                        // The version label comes from the message's Version object, which is
                        // non-null on this path, since a non-null Version is what selected the
                        // version branch in the base constructor.
                        file.Version = this.Message.Version.Version;
                        file.ListItemIntId = response.File.ListItemIntId;
                        file.ListItemIntIdSpecified = true;
                        if (!string.IsNullOrWhiteSpace(this.checkinComments))
                        {
                            file.CheckinComment = this.checkinComments;
                        }
                        if (this.Message.Properties != null)
                        {
                            file.Properties = this.Message.Properties.ToArray();
                        }
                        SPListItem item = new SPListItem();
                        item.ParentWebId = this.Message.Response.File.ParentWebId;
                        // The version item reuses the original list item's id and int id, so all
                        // its versions share one item identity.
                        item.Id = response.ListItem.Id;
                        item.TimeCreated = file.TimeCreated;
                        item.TimeCreatedSpecified = true;
                        item.TimeLastModified = file.TimeLastModified;
                        item.TimeLastModifiedSpecified = true;
                        item.Name = file.Name;
                        item.ModifiedBy = file.ModifiedBy;
                        item.Author = file.Author;
                        item.Version = file.Version;
                        item.ModerationStatus = this.moderationStatus;
                        item.ModerationStatusSpecified = true;
                        if (!string.IsNullOrWhiteSpace(this.moderationComments))
                        {
                            item.ModerationComment = this.moderationComments;
                        }
                        if (!string.IsNullOrWhiteSpace(this.contentTypeId))
                        {
                            item.ContentTypeId = this.contentTypeId;
                        }
                        item.DirName = SPResources.DoclibContainer;
                        // The parent list id is taken from the original file's ListId, which the
                        // file mount set to the containing library.
                        item.ParentListId = this.Message.Response.File.ListId;
                        item.IntId = response.File.ListItemIntId;
                        item.IntIdSpecified = true;
                        item.Fields = new SPFieldCollection();
                        if (this.Message.Fields != null)
                        {
                            item.Fields.Field = this.Message.Fields.ToArray();
                        }
                        // Inserting at index 0 puts each newly mounted version ahead of the older
                        // ones. The file list is changed first, so if the item insert throws, only
                        // the file side gains the version.
                        this.Message.Response.File.Versions.Insert(0, file);
                        this.Message.Response.ListItem.Versions.Insert(0, item);
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.SPFileMountSource, LogArea.SharePoint, new string[] { exception.Message });
                    }
                    return this.Message.Response;
                });
            }
        }

        /// <summary>
        /// Builds a folder, its encloser, the list item that carries it and its encloser, using the
        /// metadata the base constructor resolved.
        /// </summary>
        private sealed class SPFolderMountEncloserFactory : SPItemMountEncloserFactory<SPFolderMountRequestMessage, SPFolderMountResponseMessage>
        {
            public SPFolderMountEncloserFactory(SPGenericObjectFactory factory, SPFolderMountRequestMessage message)
                : base(factory, message)
            {
            }

            public sealed override Task<SPFolderMountResponseMessage> ExecuteAsync()
            {
                return Task.Run<SPFolderMountResponseMessage>(delegate ()
                {
                    SPFolderMountResponseMessage result = new SPFolderMountResponseMessage
                    {
                        StatusCode = -1
                    };
                    try
                    {
                        string itemFileStr = Message.Name;
                        SPFolder folder = new SPFolder();
                        folder.Url = string.Format(Core.SharePoint.SPResources.FullListItemUrlFormat, Message.ContainerFolder.Url, itemFileStr);
                        folder.ParentWebUrl = Message.ContainerFolder.ParentWebUrl;
                        folder.ParentWebId = Message.ContainerFolder.ParentWebId;
                        folder.Id = Message.UniqueID.ToString();
                        folder.SortBehavior = SPResources.DocumentLibrarySortBehavior;
                        // The folder keeps TimeCreated as a DateTime, while the list item below
                        // gets it as a formatted string.
                        folder.TimeCreated = createdDateTime;
                        folder.TimeCreatedSpecified = true;
                        folder.TimeLastModified = modifiedDateTime.ToString(Core.SharePoint.SPResources.VersionHistoryTimeFormat);
                        folder.TimeLastModifiedSpecified = true;
                        folder.ContainingDocumentLibrary = Message.ContainerFolder.ContainingDocumentLibrary;
                        folder.ParentFolderId = Message.ContainerFolder.Id;
                        folder.Name = itemFileStr;
                        folder.Author = author;
                        folder.ModifiedBy = modifier;
                        // A source item id of 0 means none is set, and the message's Index is used
                        // instead.
                        int itemId = (Message.SourceListItem.Id == 0) ? Message.Index : Message.SourceListItem.Id;
                        folder.ListItemIntId = itemId;
                        folder.ListItemIntIdSpecified = true;
                        // Properties are attached only when the target is not a plain document
                        // library template; for document libraries the folder carries no property
                        // array.
                        if (Message.Properties != null && Message.TargetList.BaseTemplate != SPResources.SPDocumentLibraryTemplate)
                        {
                            folder.Properties = Message.Properties.ToArray();
                        }
                        SPGenericObject folderEncloser = new SPGenericObject();
                        // As with files, the encloser URL joins the container encloser's full URL,
                        // while the folder URL uses the container folder's web-relative URL.
                        folderEncloser.Url = string.Format(Core.SharePoint.SPResources.FullListItemUrlFormat, Message.ContainerFolderEncloser.Url, itemFileStr);
                        folderEncloser.ParentWebUrl = Message.ContainerFolder.ParentWebUrl;
                        folderEncloser.ParentWebId = Message.ContainerFolder.ParentWebId;
                        folderEncloser.ParentId = Message.ContainerFolder.Id;
                        folderEncloser.ObjectType = SPObjectType.SPFolder;
                        folderEncloser.ObjectTypeSpecified = true;
                        folderEncloser.Id = folder.Id;
                        folderEncloser.Item = folder;
                        SPListItem item = new SPListItem();
                        item.ParentWebId = Message.ContainerFolder.ParentWebId;
                        item.Id = Guid.NewGuid().ToString();
                        item.TimeCreated = folder.TimeCreated.ToString(Core.SharePoint.SPResources.VersionHistoryTimeFormat);
                        item.TimeCreatedSpecified = true;
                        item.TimeLastModified = folder.TimeLastModified;
                        item.TimeLastModifiedSpecified = true;
                        item.ParentFolderId = Message.ContainerFolder.Id;
                        item.Name = folder.Name;
                        item.Author = folder.Author;
                        item.ModifiedBy = folder.ModifiedBy;
                        item.ModerationStatus = moderationStatus;
                        item.ModerationStatusSpecified = true;
                        // Unlike the file path, the moderation comment is written even when empty,
                        // and is then an empty string.
                        item.ModerationComment = moderationComments;
                        if (!string.IsNullOrWhiteSpace(contentTypeId))
                        {
                            item.ContentTypeId = contentTypeId;
                        }
                        item.DocId = folder.Id;
                        item.DirName = SPResources.DoclibContainer;
                        item.ParentListId = Message.ContainerFolder.ContainingDocumentLibrary;
                        // The order scales with the int id. For example, id 7 gives order 700, so
                        // folders sort by id, unlike files' fixed 100.
                        item.Order = (float)(itemId * 100);
                        item.OrderSpecified = true;
                        item.DocType = ListItemDocType.Folder;
                        item.FileUrl = folder.Url;
                        item.IntId = itemId;
                        item.IntIdSpecified = true;
                        item.Fields = new SPFieldCollection();
                        if (Message.Fields != null)
                        {
                            item.Fields.Field = Message.Fields.ToArray();
                        }
                        SPGenericObject itemEncloser = new SPGenericObject();
                        itemEncloser.Url = folderEncloser.Url;
                        itemEncloser.ParentWebUrl = Message.ContainerFolder.ParentWebUrl;
                        itemEncloser.ParentWebId = Message.ContainerFolder.ParentWebId;
                        itemEncloser.ParentId = Message.ContainerFolder.ContainingDocumentLibrary;
                        itemEncloser.ObjectType = SPObjectType.SPListItem;
                        itemEncloser.ObjectTypeSpecified = true;
                        itemEncloser.Id = item.Id;
                        itemEncloser.Item = item;
                        result.Folder = folder;
                        result.FolderEncloser = folderEncloser;
                        result.ListItem = item;
                        result.ListItemEncloser = itemEncloser;
                        // Reached only when every field above was set; an earlier exception leaves
                        // the status at -1 and none of the four objects attached.
                        result.StatusCode = 0;
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, SPResources.SPFolderMountSource, LogArea.SharePoint, new string[] { exception.Message });
                    }
                    return result;
                });
            }
        }
    }
}
