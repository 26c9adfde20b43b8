/*
 * Wraps one content type read from a list's XML, keeps its raw schema XML, and derives values from
 * that XML on first access: the program id, the default document templates, the shared and
 * associated fields, and a group-prefix flag. Each lazy value parses the stored XML afresh. The
 * asynchronous members use the parent list's HTTP context to fetch the parent content type, to
 * find the allowed content types among the list's cached ones, and to download the default
 * documents into a new local folder. Most parse and download failures are logged and become
 * fallback values instead of exceptions. Results that read the parent list's cached fields and
 * content types reflect what that list holds when the value is first requested.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;

using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    //use to fetch content type from server.
    public partial class SPContentTypeCache
    {
        #region Variables
        /// <summary>
        /// Each lazy field below wraps one private parser or loader. Values are computed on first
        /// access, so reading a property that is never used costs no XML parsing.
        /// </summary>
        private readonly Lazy<string> _progIdLazy;
        private readonly Lazy<List<DefaultDocument>> _defaultDocumentsLazy;
        private readonly Lazy<List<SPFieldCache>> _sharedFieldsLazy;
        private readonly Lazy<List<AssociatedFieldCache>> _associatedFieldsLazy;
        private readonly Lazy<bool> _groupPrefixEnabledLazy;
        private readonly AsyncLazy<List<SPContentTypeCache>> _allowedContentTypesLazy;
        private readonly AsyncLazy<SPContentTypeCache> _parentLazy;
        private readonly AsyncLazy<String> _localDocumentsFolderPathLazy;
        /// <summary>
        /// Raw schema XML of the content type, set once by the constructor. It is the only input
        /// for the lazy parsers and for the KitConfig file written during download.
        /// </summary>
        private string _xml;
        #endregion

        #region Ctor
        public SPListCache ParentList { get; private set; }
        /// <summary>
        /// Registers the three prefixes once per process. Queries in this class that pass
        /// DefaultNamespaces need these prefixes to resolve.
        /// </summary>
        static SPContentTypeCache()
        {
            DefaultNamespaces = new XmlNamespaceManager(new NameTable());
            DefaultNamespaces.AddNamespace(Constants.XtremePrefix, Constants.XtremeNS);
            DefaultNamespaces.AddNamespace(Constants.WelcomePrefix, Constants.WelcomeNS);
            DefaultNamespaces.AddNamespace(Constants.DocKITNamespacePrefix, Constants.DocKITNamespace);
        }

        /// <summary>
        /// Reads the name, id and schema XML from the navigator, then sets up the lazy values
        /// without running them. If any of the three nodes is missing, SelectSingleNode returns
        /// null and the .Value access throws out of the constructor. GetParentInternalAsync catches
        /// that case.
        /// </summary>
        public SPContentTypeCache(SPListCache parentList, XPathNavigator navigator)
        {
            ParentList = parentList;
            Name = navigator.SelectSingleNode(Constants.NameXPath, SPOnlineClaimsContext.DefaultNamespaces).Value;
            ID = navigator.SelectSingleNode(Constants.StringIdXPath, SPOnlineClaimsContext.DefaultNamespaces).Value;
            _xml = navigator.SelectSingleNode(Constants.XmlXPath, SPOnlineClaimsContext.DefaultNamespaces).Value;
            // PublicationOnly lets several threads run a factory at the same time. Only the first
            // finished result is stored, and an exception is not cached, so a failed attempt can
            // run again on the next access.
            _progIdLazy = new Lazy<string>(() => { return GetProgId(); }, LazyThreadSafetyMode.PublicationOnly);
            _defaultDocumentsLazy = new Lazy<List<DefaultDocument>>(() => { return GetDefaultDocuments(); }, LazyThreadSafetyMode.PublicationOnly);
            _sharedFieldsLazy = new Lazy<List<SPFieldCache>>(() => { return GetSharedFields(); }, LazyThreadSafetyMode.PublicationOnly);
            _associatedFieldsLazy = new Lazy<List<AssociatedFieldCache>>(() => { return GetAssociatedFields(); }, LazyThreadSafetyMode.PublicationOnly);
            _groupPrefixEnabledLazy = new Lazy<bool>(() => { return ReadGroupPrefixEnabled(); }, LazyThreadSafetyMode.PublicationOnly);
            // The async factories only create tasks. No server call is made until GetParentAsync,
            // GetAllowedContentTypesAsync or GetDefaultDocumentsLocalFolderPath is first called.
            _parentLazy = new AsyncLazy<SPContentTypeCache>(async () => { return await GetParentInternalAsync(); }, LazyThreadSafetyMode.PublicationOnly);
            _allowedContentTypesLazy = new AsyncLazy<List<SPContentTypeCache>>(async () => { return await GetAllowedContentTypesInternalAsync(); }, LazyThreadSafetyMode.PublicationOnly);
            _localDocumentsFolderPathLazy = new AsyncLazy<string>(async () => { return await DownloadDefaultDocuments(); }, LazyThreadSafetyMode.PublicationOnly);
        }
        #endregion

        #region Properties
        public static XmlNamespaceManager DefaultNamespaces { get; private set; }

        public string Name { get; private set; }

        public string ID { get; private set; }

        public string ProgId
        {
            get { return _progIdLazy.Value; }
        }

        public List<DefaultDocument> DefaultDocuments
        {
            get { return _defaultDocumentsLazy.Value; }
        }

        public List<SPFieldCache> SharedFields
        {
            get { return _sharedFieldsLazy.Value; }
        }

        public List<AssociatedFieldCache> AssociatedFields
        {
            get { return _associatedFieldsLazy.Value; }
        }

        /// <summary>
        /// Comes from the group-prefix attribute on the document templates node. It is false when
        /// that node or attribute is absent or cannot be read.
        /// </summary>
        public bool AddSetName
        {
            get { return _groupPrefixEnabledLazy.Value; }
        }
        #endregion

        /// <summary>
        /// Returns the task stored by _parentLazy, so repeated callers normally await the same
        /// server request rather than starting new ones.
        /// </summary>
        public Task<SPContentTypeCache> GetParentAsync()
        {
            return _parentLazy.Value;
        }

        public Task<List<SPContentTypeCache>> GetAllowedContentTypesAsync()
        {
            return _allowedContentTypesLazy.Value;
        }

        /// <summary>
        /// The first call downloads the default documents; later calls return the task stored by
        /// _localDocumentsFolderPathLazy.
        /// </summary>
        public Task<string> GetDefaultDocumentsLocalFolderPath()
        {
            return _localDocumentsFolderPathLazy.Value;
        }

        /// <summary>
        /// Resolves each FieldRef in the shared-fields section against ParentList.CachedFields by
        /// id, ignoring case. Ids with no cached match get a warning and are left out. If the
        /// section is missing or the XML fails to parse, the result is an empty list.
        /// </summary>
        private List<SPFieldCache> GetSharedFields()
        {
            try
            {
                using (StringReader reader = new StringReader(_xml))
                {
                    XPathDocument document = new XPathDocument(reader);
                    XPathNavigator navigator = document.CreateNavigator().SelectSingleNode(Constants.SharedFieldsXPath, DefaultNamespaces);
                    if (null != navigator)
                    {
                        List<SPFieldCache> sharedFields = new List<SPFieldCache>();
                        foreach (XPathNavigator fieldNavigator in navigator.Select(Constants.FieldRefXPath))
                        {
                            // A failure on one FieldRef is logged and skipped, so the remaining
                            // refs are still resolved.
                            try
                            {
                                String fieldId = fieldNavigator.GetAttribute(Constants.RefAttribute, String.Empty);
                                SPFieldCache field = ParentList.CachedFields.FirstOrDefault(c => c.ID.Equals(fieldId, StringComparison.InvariantCultureIgnoreCase));
                                if (null == field)
                                {
                                    LogService.ActiveLogWriter.WriteWarning(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.SharedFieldsInner, new String[] { String.Format("One or more site fields configured in the content type definition were not found. {0})", fieldId) });
                                }
                                else
                                {
                                    sharedFields.Add(field);
                                    LogService.Trace(delegate { LogService.ActiveLogWriter.WriteLine(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.SharedFieldsInner, new String[] { field.InternalName, field.DisplayName }); });
                                }
                            }
                            catch (Exception ex)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.ProcessingFailureInner, new string[] { Constants.SharedFieldsXPath, ex.Message });
                            }
                        }
                        return sharedFields;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.ProcessingFailure, new string[] { ex.Message });
            }
            return new List<SPFieldCache>();
        }

        /// <summary>
        /// Reads the field refs under the fields and list nodes into AssociatedFieldCache objects
        /// and keeps the attribute text unconverted. An attribute that is absent gives an empty
        /// string, because GetAttribute returns String.Empty when there is no match.
        /// </summary>
        private List<AssociatedFieldCache> GetAssociatedFields()
        {
            try
            {
                using (StringReader reader = new StringReader(_xml))
                {
                    XPathDocument document = new XPathDocument(reader);
                    // If either SelectSingleNode finds nothing, the next call in the chain throws
                    // a NullReferenceException. The catch below turns that into an empty list.
                    XPathNodeIterator iterator = document.CreateNavigator().SelectSingleNode(Constants.FieldsXPath, SPOnlineClaimsContext.DefaultNamespaces).SelectSingleNode(Constants.ListXPath, SPOnlineClaimsContext.DefaultNamespaces).CreateNavigator().Select(Constants.AssociatedFieldRefXPath, SPOnlineClaimsContext.DefaultNamespaces);
                    List<AssociatedFieldCache> associatedFields = new List<AssociatedFieldCache>();
                    foreach (XPathNavigator navigator in iterator)
                    {
                        string hidden = navigator.GetAttribute(Constants.HiddenAttribute, String.Empty);
                        string id = navigator.GetAttribute(Constants.IdAttribute, String.Empty);
                        string required = navigator.GetAttribute(Constants.RequiredAttribute, String.Empty);
                        string internalName = navigator.GetAttribute(Constants.IntNameAttribute, String.Empty);
                        AssociatedFieldCache associatedField = new AssociatedFieldCache();
                        associatedField.ID = id;
                        associatedField.Hidden = hidden;
                        associatedField.Required = required;
                        associatedField.InternalName = internalName;
                        associatedFields.Add(associatedField);
                    }
                    return associatedFields;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.AssociatedFieldsError, new string[] { ex.Message });
            }
            return new List<AssociatedFieldCache>();
        }

        /// <summary>
        /// Returns the local folder path even when some documents fail, because each failure is
        /// only logged. It returns String.Empty when DefaultDocuments is null or when setting up
        /// the folder or config file throws.
        /// </summary>
        private async Task<String> DownloadDefaultDocuments()
        {
            try
            {
                if (DefaultDocuments != null)
                {
                    //Create the timestamp folder if it does not already exist
                    String timestampSubfolder = Guid.NewGuid().ToString("N");
                    String localFolderPath = Path.Combine(Product.TimestampDocumentSetFolder, timestampSubfolder);
                    if (false == Directory.Exists(localFolderPath))
                    {
                        Directory.CreateDirectory(localFolderPath);
                    }

                    // The schema XML is saved next to the timestamp folder, not inside it, as
                    // KitConfig_<guid>.xml.
                    File.WriteAllText(Path.Combine(Product.TimestampDocumentSetFolder, string.Format(@"KitConfig_{0}.xml", timestampSubfolder)), _xml, System.Text.Encoding.UTF8);

                    // Retrieve the default documents from this library
                    String localDocumentsFolderUrl = String.Format("{0}/{1}/Forms/DefaultDocuments", ParentList.ServerRelativeUrl, Name);
                    foreach (DefaultDocument document in DefaultDocuments)
                    {
                        try
                        {
                            // Example: the name "/Forms/Kit/a.docx" has its last "/" at index 10,
                            // so fileNameOnly is "a.docx". A name without "/" gives -1, and the
                            // whole name is used.
                            int indexOfStartOfFileName = document.Name.LastIndexOf(@"/", StringComparison.InvariantCultureIgnoreCase);
                            String fileNameOnly = document.Name.Substring(indexOfStartOfFileName + 1);
                            String documentUri = string.Format("{0}/{1}", localDocumentsFolderUrl, fileNameOnly);
                            HttpResponseMessage response = await ParentList.Context.GetAsync(documentUri);
                            if (response.IsSuccessStatusCode)
                            {
                                // Retrieve the local file path
                                String destinationFileName = (document.Name.StartsWith(@"/", StringComparison.InvariantCultureIgnoreCase)) ? document.Name.Substring(1) : document.Name;
                                FileInfo targetFile = new FileInfo(Path.Combine(localFolderPath, destinationFileName.Replace(@"/", @"\")));
                                // This check stops segments such as "..\" in a template name from
                                // writing a file outside the timestamp folder. That case throws,
                                // and the per-document catch logs and skips it.
                                if (false == IsInsideFolder(localFolderPath, targetFile.FullName))
                                {
                                    throw new InvalidOperationException(String.Format("The default document path is outside the local folder. {0}", targetFile.FullName));
                                }

                                // Ensure the folder hierarchy exists
                                if (false == targetFile.Directory.Exists)
                                {
                                    targetFile.Directory.Create();
                                }

                                // Transfer the document to the local folder
                                using (FileStream destinationFileStream = new FileStream(targetFile.FullName, FileMode.OpenOrCreate, FileAccess.Write))
                                {
                                    await response.Content.CopyToAsync(destinationFileStream).ConfigureAwait(false);
                                    destinationFileStream.Flush();
                                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, EventSources.Common, EventCodes.DefaultDocumentDownloadInfo,
                                        new string[] { "File transfer successful", document.Name, documentUri, targetFile.FullName, response.StatusCode.ToString() }));
                                }
                            }
                            else
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.Common, EventCodes.DefaultDocumentDownloadInfo,
                                    new string[] { "File transfer failed", documentUri, response.StatusCode.ToString() });
                            }
                        }
                        catch (AggregateException ex)
                        {
                            ex.Handle(innerException =>
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.Common, EventCodes.DefaultDocumentDownloadInfo,
                                    new string[] { innerException.GetType().ToString(), innerException.Message });
                                return true;
                            });
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.DefaultDocumentDownloadInfo,
                                new string[] { document.Name, document.ContentTypeId, ex.Message });
                        }
                    }
                    return localFolderPath;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.DefaultDocumentDownloadInfo, new string[] { ex.Message });
            }
            return String.Empty;
        }

        /// <summary>
        /// Adds one trailing separator to the root so that a sibling folder sharing the prefix does
        /// not match. Example: the root "C:\T\abc" becomes "C:\T\abc\", so "C:\T\abcd\f.docx" gives
        /// false and "C:\T\abc\Forms\f.docx" gives true. GetFullPath collapses ".." segments before
        /// the comparison, and the case-insensitive match suits Windows paths.
        /// </summary>
        private static bool IsInsideFolder(string folderPath, string filePath)
        {
            string root = Path.GetFullPath(folderPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            return Path.GetFullPath(filePath).StartsWith(root, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Builds one DefaultDocument per template entry from its target and type attributes.
        /// Unlike the field parsers, it returns null when the templates section is missing or the
        /// XML fails to parse. DownloadDefaultDocuments relies on that null to skip the download.
        /// </summary>
        private List<DefaultDocument> GetDefaultDocuments()
        {
            try
            {
                using (StringReader reader = new StringReader(_xml))
                {
                    XPathDocument document = new XPathDocument(reader);
                    XPathNavigator navigator = document.CreateNavigator().SelectSingleNode(Constants.DocumentTemplatesXPath, DefaultNamespaces);
                    if (null != navigator)
                    {
                        List<DefaultDocument> defaultDocuments = new List<DefaultDocument>();
                        foreach (XPathNavigator templateNavigator in navigator.Select(Constants.TemplateXPath))
                        {
                            // A template that throws is logged and left out, and the rest are
                            // still collected.
                            try
                            {
                                string documentName = templateNavigator.GetAttribute(Constants.TargetAttribute, String.Empty);
                                string contentTypeId = templateNavigator.GetAttribute(Constants.TypeAttribute, String.Empty);
                                LogService.Trace(delegate { LogService.ActiveLogWriter.WriteLine(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.ProcessingFailureInner, new String[] { documentName, contentTypeId }); });
                                defaultDocuments.Add(new DefaultDocument(documentName, contentTypeId));
                            }
                            catch (Exception ex)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.ProcessingFailureInner, new string[] { Constants.DocumentTemplatesXPath, ex.Message });
                            }
                        }
                        return defaultDocuments;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.ProcessingFailure, new string[] { ex.Message });
            }
            return null;
        }

        /// <summary>
        /// Convert.ToBoolean accepts "True" or "false" in any letter case. An absent attribute
        /// gives an empty string, and "1" is not accepted either; both throw FormatException, which
        /// is logged and returns false.
        /// </summary>
        private bool ReadGroupPrefixEnabled()
        {
            try
            {
                using (StringReader reader = new StringReader(_xml))
                {
                    XPathDocument document = new XPathDocument(reader);
                    XPathNavigator navigator = document.CreateNavigator().SelectSingleNode(Constants.DocumentTemplatesXPath, DefaultNamespaces);
                    if (null != navigator)
                    {
                        return Convert.ToBoolean(navigator.GetAttribute(Constants.EnableGroupPrefix, String.Empty));
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.ProcessingFailure, new string[] { ex.Message });
            }
            return false;
        }

        /// <summary>
        /// Reads the program id attribute from the first child of the document root. An absent
        /// attribute gives "", while a root with no child or a parse failure gives
        /// Constants.BlankFileProgId.
        /// </summary>
        private string GetProgId()
        {
            try
            {
                using (StringReader reader = new StringReader(_xml))
                {
                    XPathDocument document = new XPathDocument(reader);
                    XPathNavigator navigator = document.CreateNavigator();
                    if (navigator.MoveToFirstChild())
                    {
                        return navigator.GetAttribute(Constants.ProgIdAttribute, "");
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.ProcessingFailure, new string[] { ex.Message });
            }
            return Constants.BlankFileProgId;
        }

        /// <summary>
        /// Queries ListData.svc for this content type with its Parent expanded and builds a new
        /// cache over the same parent list from the selected node. Example: the web URL "/sites/a/"
        /// is trimmed to "/sites/a", which gives "/sites/a/_vti_bin/ListData.svc/{list
        /// id}/ContentTypes(guid'{id}')?$expand=Parent". Any failure, including a missing node that
        /// makes the constructor throw, is logged and returns null.
        /// </summary>
        private async Task<SPContentTypeCache> GetParentInternalAsync()
        {
            try
            {
                String path = string.Format("{0}/_vti_bin/ListData.svc/{1}/ContentTypes(guid'{2}')?$expand=Parent", ParentList.ParentWeb.ServerRelativeUrl.TrimEnd('/'), ParentList.ID, ID);
                XPathDocument document = await ParentList.Context.GetDocumentAsync(path, true).ConfigureAwait(false);
                XPathNavigator navigator = document.CreateNavigator().SelectSingleNode(Constants.CreateXPath, SPOnlineClaimsContext.DefaultNamespaces);
                return new SPContentTypeCache(ParentList, navigator);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.Checkpoint, new string[] { ex.Message });
            }
            return null;
        }

        /// <summary>
        /// For each allowed content type ref in the schema, every cached content type of the list
        /// whose parent id equals the ref, ignoring case, is added. Duplicate refs add the same
        /// content types again. The result is null when the section is missing or parsing fails,
        /// but an empty list when nothing matches.
        /// </summary>
        private async Task<List<SPContentTypeCache>> GetAllowedContentTypesInternalAsync()
        {
            try
            {
                LogService.Trace(LogProvider);
                using (StringReader reader = new StringReader(_xml))
                {
                    XPathNavigator navigator = new XPathDocument(reader).CreateNavigator().SelectSingleNode(Constants.AllowedContentTypesXPath, Pelvera.DocKIT.Core.SharePoint.SPContentTypeCache.DefaultNamespaces);
                    if (null != navigator)
                    {
                        List<SPContentTypeCache> allowedContentTypes = new List<SPContentTypeCache>();
                        foreach (XPathNavigator contentTypeNavigator in navigator.Select(Constants.AllowedContentTypeXPath))
                        {
                            try
                            {
                                string parentContentTypeId = contentTypeNavigator.GetAttribute(Constants.RefAttribute, String.Empty);
                                LogService.Trace(delegate { LogService.ActiveLogWriter.WriteLine(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.Checkpoint, new String[] { "Fetching allowed content type", parentContentTypeId }); });
                                foreach (SPContentTypeCache contentType in ParentList.CachedContentTypes)
                                {
                                    try
                                    {
                                        // Each candidate's parent is loaded through its own lazy
                                        // task. Earlier calls on the same list therefore reuse
                                        // requests that have already been made, instead of
                                        // querying the server again for every ref.
                                        SPContentTypeCache parent = await contentType.GetParentAsync().ConfigureAwait(false);
                                        if (null != parent && parent.ID.Equals(parentContentTypeId, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            allowedContentTypes.Add(contentType);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.Checkpoint, new string[] { "Failed to retrieve parent content type", ex.Message });
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.Checkpoint, new string[] { Constants.AllowedContentTypeXPath, ex.Message });
                            }
                        }
                        return allowedContentTypes;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.Checkpoint, new string[] { ex.Message });
            }
            return null;
        }

        /// <summary>
        /// Writes the whole schema XML to the log. The method is passed as the trace delegate at
        /// the start of GetAllowedContentTypesInternalAsync.
        /// </summary>
        private void LogProvider()
        {
            LogService.ActiveLogWriter.WriteLine(Guid.Empty, EventSources.SPContentTypeCache, EventCodes.ContentTypeXml, new string[] { _xml });
        }

        /// <summary>
        /// Holds the attribute strings of one associated field ref exactly as read, so Required and
        /// Hidden stay text and are not turned into booleans.
        /// </summary>
        public sealed class AssociatedFieldCache
        {
            public string ID { get; set; }

            public string Required { get; set; }

            public string InternalName { get; set; }

            public string Hidden { get; set; }
        }
    }
}
