/*
 * Exports the metadata of one SharePoint list or library into an XLSX or CSV file through a
 * two-stage TPL Dataflow pipeline. ExportMetadata creates the writer and its header row, loads the
 * site's users, then pages through the list over REST and posts each folder or item into a bounded
 * enumeration buffer. The enumeration action resolves each entry's URLs, versions and field
 * values. It sends a dictionary of rows keyed by version label to a second bounded buffer, whose
 * single-threaded action writes them through the writer carried on the entry. Completion must be
 * awaited after ExportMetadata: it drains the enumeration stage before the writing stage and then
 * closes the writers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using System.Web;
using System.Windows;
using System.Xml;
using System.Xml.XPath;
using System.Globalization;
using Pelvera.SharePoint.Core;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.ListManagement;
using Pelvera.DocKIT.Core.Logging;
using System.Collections.Concurrent;
using System.Windows.Input;
using System.Dynamic;
using ListMetadataCollator.View;

namespace ListMetadataCollator
{
    /// <summary>
    /// One instance serves one export run. The constructor fixes the output format, and the blocks,
    /// the user map and the collected folder names live for the whole run, so an instance is not
    /// meant to be reused for a second list.
    /// </summary>
    internal class ListExport : IDisposable
    {
        /// <summary>
        /// Bounded by the processor count, so SendAsync in RetrieveFileWithVersions waits while
        /// that many entries are queued. This keeps paging from running far ahead of the per-entry
        /// REST work.
        /// </summary>
        private BufferBlock<EnumerateFileInfo> _ListItemEnumerationBufferBlock;
        /// <summary>
        /// Runs ExportFileOrFolder for each entry. Its ExecutionDataflowBlockOptions are left at
        /// their defaults, so entries are handled one at a time in arrival order, and Folders is
        /// never touched by two entries at once.
        /// </summary>
        private ActionBlock<EnumerateFileInfo> _ListItemEnumerationActionBlock;
        /// <summary>
        /// Carries one file's rows, keyed by version label, with an empty label for the
        /// latest-version row, together with the entry whose writer must receive them.
        /// </summary>
        private BufferBlock<Tuple<Dictionary<string, Dictionary<string, string>>, EnumerateFileInfo>> _writeMetadataIntoExcelBufferBlock;
        /// <summary>
        /// Writes each tuple with MaxDegreeOfParallelism 1, so rows from different files never
        /// interleave inside the writer.
        /// </summary>
        private ActionBlock<Tuple<Dictionary<string, Dictionary<string, string>>, EnumerateFileInfo>> _writeMetadataIntoExcelActionBlock;


        /// <summary>
        /// Set by ExportMetadata in XLSX mode and closed by Completion, or by Dispose.
        /// </summary>
        internal XlsxFileWriter _xlsxFileWriter;

        /// <summary>
        /// Supplied by the constructor, but ExportMetadata replaces it with a fresh extractor in
        /// XLSX mode.
        /// </summary>
        internal XlsxMetadataExtractor _xlsxMetadataExtractor;


        internal EnumerateFileInfo info;

        /// <summary>
        /// The list being exported. Its BaseType picks the library path or the list-item path. Its
        /// cached fields, its content types and its parent web's time zone shape the values that
        /// are written.
        /// </summary>
        internal Pelvera.SharePoint.Core.SPListCache _listCache;
        /// <summary>
        /// CSV counterparts of the XLSX writer fields. ExportMetadata sets them whenever the format
        /// is not XLSX, and Completion closes the writer.
        /// </summary>
        internal CsvMetadataExtractor _csvMetadataExtractor;
        internal CsvFileWriter _csvFileWriter;
        /// <summary>
        /// Supplies the output format, the folder traversal mode, the version option, the long-path
        /// switch and the export locations read throughout the class.
        /// </summary>
        internal ListMetadataCollatorSettings _settings;
        /// <summary>
        /// Checked before each entry, version and download. Once cancellation is requested, loops
        /// return early and nothing more is sent to the writer for that entry.
        /// </summary>
        internal CancellationTokenSource _cts;
        /// <summary>
        /// Keyed by list ID. AssociateMetadataForversions takes the field list for version columns
        /// from here, not from _listCache.
        /// </summary>
        internal ConcurrentDictionary<Guid, SPListCache> _allListsCache;
        /// <summary>
        /// Shows each item's progress; the export page sets it, and without a window it stays null.
        /// </summary>
        internal Func<Task> ShowProgress;
        public int ItemCount = 0;
        CancellationToken token;

        /// <summary>
        /// Maps each user's display name to its numeric ID. LoadUsersAndGroupAsync fills it, and
        /// user-valued lookup columns search it by ID, the value side.
        /// </summary>
        public Dictionary<string,int>userinfo=new Dictionary<string, int>();

        /// <summary>
        /// In top-level mode, holds the names of folders found at the top of the list. Files and
        /// items whose URL contains any of these names are not exported.
        /// </summary>
        public List<string> Folders = new List<string>();
        /// <summary>
        /// Name of the folder DownloadFolder is handling at the moment; it is instance state shared
        /// by all calls.
        /// </summary>
        private string _FolderName = "";
        /// <summary>
        /// Replaced by a fresh instance inside each AssociateMetadataForversions call, which
        /// disposes it when the call ends.
        /// </summary>
        private Pelvera.DocKIT.Utilities.ListManagement.Lists listservice = new Pelvera.DocKIT.Utilities.ListManagement.Lists(SPClaimsContext.CurrentContext);
        private string _filepath = string.Empty;
        private string _originalDestinationpath = string.Empty;
        private VersionSettings versionSettings = new VersionSettings();

        

     
        public ListExport(ListMetadataCollatorSettings settings, CancellationTokenSource cts, ConcurrentDictionary<Guid, SPListCache> allListsCache, XlsxMetadataExtractor xlsxMetadataExtractor, SPListCache listCache)
        {
            // Only stores references and builds the blocks; nothing is sent to the pipeline until
            // ExportMetadata runs.
            _settings = settings;
            _cts = cts;
            _allListsCache = allListsCache;
            _xlsxMetadataExtractor = xlsxMetadataExtractor;                     
            _listCache = listCache;
          
            // Any format other than XLSX gets the CSV pipeline.
            if (_settings.MetadataFile.FileType == FileTypeOption.XLSX )
            {
                IntializeBufferAndActionBlocks();
            }
            else
            {
                IntializeBufferAndActionBlocksForCSV();
            }
            
        }


       

      /// <summary>
      /// Builds the XLSX pipeline. It matches the CSV one except that the writing action calls the
      /// XLSX writer on the entry.
      /// </summary>
      private void IntializeBufferAndActionBlocks()
        {
            _ListItemEnumerationBufferBlock = new BufferBlock<EnumerateFileInfo>(new DataflowBlockOptions() { BoundedCapacity = Environment.ProcessorCount });
            _ListItemEnumerationActionBlock = new ActionBlock<EnumerateFileInfo>(async info =>
            {
                // Blocks while the shared context reports throttling, so the next entry's requests
                // are not added to a throttled server.
                SPClaimsContext.WaitIfThrottled();
                await ExportFileOrFolder(info);
            }, new ExecutionDataflowBlockOptions());

            // With PropagateCompletion, Completion only has to complete the buffer. Once the
            // buffer has handed over its last entry, the action block completes after processing
            // it.
            _ListItemEnumerationBufferBlock.LinkTo(_ListItemEnumerationActionBlock, new DataflowLinkOptions() { PropagateCompletion = true });
            // Uses the same bound as the enumeration buffer, so an entry's SendAsync waits while
            // the writer is behind.
            _writeMetadataIntoExcelBufferBlock = new BufferBlock<Tuple<Dictionary<string, Dictionary<string, string>>, EnumerateFileInfo>>(new DataflowBlockOptions() { BoundedCapacity = Environment.ProcessorCount });
            _writeMetadataIntoExcelActionBlock = new ActionBlock<Tuple<Dictionary<string, Dictionary<string, string>>, EnumerateFileInfo>>(info =>
            {
                // Item1 holds the rows and Item2 holds the entry. The entry carries the writer
                // that ExportMetadata created and RetrieveFileWithVersions copied onto every
                // queued child.
                info.Item2.xlsxFileWriter.WriteRowsInSheet(info.Item1);
            }, new ExecutionDataflowBlockOptions() { BoundedCapacity = Environment.ProcessorCount, MaxDegreeOfParallelism = 1 });
            _writeMetadataIntoExcelBufferBlock.LinkTo(_writeMetadataIntoExcelActionBlock, new DataflowLinkOptions() { PropagateCompletion = true });
        }
        /// <summary>
        /// CSV pipeline with the same shape and bounds. The only difference is that the writing
        /// action uses the csvFileWriter on the entry.
        /// </summary>
        private void IntializeBufferAndActionBlocksForCSV()
        {
            _ListItemEnumerationBufferBlock = new BufferBlock<EnumerateFileInfo>(new DataflowBlockOptions() { BoundedCapacity = Environment.ProcessorCount });
            _ListItemEnumerationActionBlock = new ActionBlock<EnumerateFileInfo>(async info =>
            {
                SPClaimsContext.WaitIfThrottled();
                await ExportFileOrFolder(info);
            }, new ExecutionDataflowBlockOptions());

            _ListItemEnumerationBufferBlock.LinkTo(_ListItemEnumerationActionBlock, new DataflowLinkOptions() { PropagateCompletion = true });
            _writeMetadataIntoExcelBufferBlock = new BufferBlock<Tuple<Dictionary<string, Dictionary<string, string>>, EnumerateFileInfo>>(new DataflowBlockOptions() { BoundedCapacity = Environment.ProcessorCount });

            _writeMetadataIntoExcelActionBlock = new ActionBlock<Tuple<Dictionary<string, Dictionary<string, string>>, EnumerateFileInfo>>(info =>
            {
                info.Item2.csvFileWriter.WriteRowsInSheet(info.Item1);

            }, new ExecutionDataflowBlockOptions() { BoundedCapacity = Environment.ProcessorCount, MaxDegreeOfParallelism = 1 });
            _writeMetadataIntoExcelBufferBlock.LinkTo(_writeMetadataIntoExcelActionBlock, new DataflowLinkOptions() { PropagateCompletion = true });
        }

        /// <summary>
        /// Routes one queued entry. Folders are handled unless the mode is FilesOnly, and files or
        /// list items are skipped in FoldersOnly mode. In TopLevelFoldersAndFilesOnly mode the
        /// entry's URL is loaded first, and the entry is exported only when that URL contains none
        /// of the collected folder names. For example, with "A" in Folders, a file at
        /// ".../Docs/A/f.txt" is dropped while ".../Docs/f.txt" is exported.
        /// </summary>
        private async Task ExportFileOrFolder(EnumerateFileInfo fileinfo)
        {
            if (fileinfo.IsFolder == true)
            {
                if (_settings.FolderOptions.TraversalOption != FolderTraversalOption.FilesOnly)
                {
                    await EnumerateFolders(fileinfo);
                }
            }
            else if(_listCache.BaseType == SPBaseType.DocumentLibrary)
            {
                if (_settings.FolderOptions.TraversalOption == FolderTraversalOption.TopLevelFoldersAndFilesOnly)
                {
                    await InitializeFileInfo(fileinfo);
                    // Folders.Any with Contains is a plain substring test of each folder name
                    // against the embed URL returned by the item request.
                    if (!Folders.Any(fileinfo.serverRelativeURL.Contains))
                        await EnumerateFiles(fileinfo);
                }
                else if (_settings.FolderOptions.TraversalOption != FolderTraversalOption.FoldersOnly)
                {
                    await EnumerateFiles(fileinfo);
                }
               
            }
            else
            {
                // Non-library lists go through the same traversal decisions, but the list-item
                // methods build a single latest-version row without the file-version handling.
                if (_settings.FolderOptions.TraversalOption == FolderTraversalOption.TopLevelFoldersAndFilesOnly)
                {
                    await InitializeListItem(fileinfo);
                    if (!Folders.Any(fileinfo.serverRelativeURL.Contains))
                        await EnumerateListItem(fileinfo);
                }
                else if (_settings.FolderOptions.TraversalOption != FolderTraversalOption.FoldersOnly)
                {
                    await EnumerateListItem(fileinfo);
                }

            }         

        }

        private async Task InitializeListItem(EnumerateFileInfo listitemInfo)
        {
            // Trailing slashes are trimmed from the web URL before the API path is appended.
            // GetItemById returns the one item whose ID is Splititemid.
            var url = new Uri(listitemInfo.URL.TrimEnd('/') + "/_api/web/lists(guid'" + listitemInfo.ListID + "')/GetItemById(" + listitemInfo.Splititemid + ")");
            XPathDocument values = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(url.AbsoluteUri, this.token);
            if (values != null)
            {
                foreach (XPathNavigator navigator in values.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                {
                    try
                    {
                        // SelectSingleNode returns null when the property is absent, so the Value
                        // access throws and the catch only logs it, leaving serverRelativeURL
                        // unchanged.
                        var serverRelativeURL = navigator.SelectSingleNode("d:ServerRedirectedEmbedUrl", SPClaimsContext.DefaultNamespaces).Value;
                        listitemInfo.serverRelativeURL = serverRelativeURL;
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "ListMetadataCollatorModel.EnumerateListItem", "Error while intializing ListItem", ex.Message);
                    }
                }
            }

        }
        /// <summary>
        /// Builds the latest-version row for an item of a non-library list. It reads the item's
        /// embed URL and builds SourcePath from the web URL, the folder part of that URL and the
        /// item name. It then works out the local metadata path from the folder below the list and
        /// records SourcePath with no version label. Finally it fetches the item's version feed and
        /// hands it to EnumerateMetadataForLatestVersion.
        /// </summary>
        private async Task EnumerateListItem(EnumerateFileInfo listitemInfo)
        {
            string Path = string.Empty;
            var url = new Uri(listitemInfo.URL.TrimEnd('/') + "/_api/web/lists(guid'" + listitemInfo.ListID + "')/GetItemById(" + listitemInfo.Splititemid + ")");
            XPathDocument values = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(url.AbsoluteUri, this.token);
            if (values != null)
            {
                foreach (XPathNavigator navigator in values.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                {
                    try
                    {
                        var serverRelativeURL = navigator.SelectSingleNode("d:ServerRedirectedEmbedUrl", SPClaimsContext.DefaultNamespaces).Value;
                        listitemInfo.serverRelativeURL = serverRelativeURL;
                        // Drops the last segment of the embed URL: ".../A/7" becomes ".../A". Path
                        // then becomes the web URL, a '/', that folder part, another '/', and the
                        // item name.
                        var str = listitemInfo.serverRelativeURL.Substring(0, listitemInfo.serverRelativeURL.LastIndexOf("/"));

                        Path = listitemInfo.URL.TrimEnd('/') + "/" + str.TrimEnd('/') + "/" + listitemInfo.Name;
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "ListMetadataCollatorModel.EnumerateListItem", "Error while fetching ServerRedirectedEmbedUrl", ex.Message);
                    }
                }
            }
            // Strips the list's server-relative URL to get the path below the list. With list
            // "/s/Lists/T" and URL "/s/Lists/T/A/x", the result is "A/x", so parentFolder is "A".
            // Items directly in the list leave no '/', so the metadata path stays at the export
            // root.
            var serverRelativeUrl = listitemInfo.serverRelativeURL.Replace(listitemInfo.ListServerRelativeUrl, "").Trim('/');
            string parentFolder = "";
            var metaDataFilePath = string.Empty;
            if ((serverRelativeUrl != "") && serverRelativeUrl.Contains("/"))
            {
                parentFolder = serverRelativeUrl.Substring(0, serverRelativeUrl.LastIndexOf("/"));
                // The folder part keeps the URL's forward slashes, so a two-level folder gives a
                // path such as "C:\Out\A/B".
                metaDataFilePath = listitemInfo.path + @"\" + parentFolder;
            }

            else
            {
                metaDataFilePath = listitemInfo.path;
            }

            listitemInfo.metaDataFilePath = metaDataFilePath +@"\"+listitemInfo.Name;
            FileMetadata fileMetadata = new FileMetadata();
            fileMetadata._FieldName = "SourcePath";
            fileMetadata._FieldValue = Path;
            // This SourcePath entry has no version label, so only rows built by label can tell it
            // apart from the labelled ones that DownloadFile adds.
            listitemInfo.MetadataFileVersionCollection.Add(fileMetadata);
            // Keeps metaDataFilePath up to and including its last backslash and appends Name plus
            // ".xml". For example, "C:\Out\A\Item" becomes "C:\Out\A\Item.xml".
            var originalMetadataPath = listitemInfo.metaDataFilePath.Substring(0, listitemInfo.metaDataFilePath.LastIndexOf(@"\")+ 1)+
                                        listitemInfo.Name+".xml";
            listitemInfo.originalMetadataPath = originalMetadataPath;
            // fetchMetadata returns null on any failure, and EnumerateMetadataForLatestVersion
            // then writes no row for this item.
            var latestVersionMetadataDocument = await fetchMetadata(listitemInfo);
            var latestVersionDocument = latestVersionMetadataDocument;
            listitemInfo.SourcePath = Path;
            await EnumerateMetadataForLatestVersion(listitemInfo, latestVersionDocument);
           
        }




        private async Task InitializeFileInfo(EnumerateFileInfo fileInfo)
        {
            // Document-library counterpart of InitializeListItem, used only in top-level mode to
            // give ExportFileOrFolder a URL to test. The outer catch logs request failures and
            // leaves serverRelativeURL as it was.
            try
            {
               
                // Both "d" and "dataserving" map to the data namespace, and both "m" and
                // "dataservices" map to the metadata namespace, so either alias resolves in the
                // queries below.
                XmlNamespaceManager filenamespacemanager = new XmlNamespaceManager(new NameTable());
                filenamespacemanager.AddNamespace("d", "http://schemas.microsoft.com/ado/2007/08/dataservices");
                filenamespacemanager.AddNamespace("dataservices", "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata");
                filenamespacemanager.AddNamespace("m", "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata");
                filenamespacemanager.AddNamespace("dataserving", "http://schemas.microsoft.com/ado/2007/08/dataservices");
                XPathDocument filedocument = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(fileInfo.URL + "/_api/web/lists(guid'" + fileInfo.ListID + "')/GetItemById(" + fileInfo.Splititemid + ")", this.token);
                if (filedocument != null)
                {
                    foreach (XPathNavigator navigator3 in filedocument.CreateNavigator().Select("//m:properties", filenamespacemanager))
                    {
                        try
                        {
                            var serverRelativeURL = navigator3.SelectSingleNode("d:ServerRedirectedEmbedUrl", filenamespacemanager).Value;                            
                            fileInfo.serverRelativeURL = serverRelativeURL;                           
                        }
                        catch (Exception exception)
                        {
                            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, "InitializeFileInfo", exception.Message, new string[0]);
                        }
                    }
                }
            }
            catch (Exception exception2)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, "InitializeFileInfo", exception2.Message, new string[0]);
            }


        }



        public async Task EnumerateFolders(EnumerateFileInfo itemInfo)
        {
            // Wraps DownloadFolder so that a failure for one folder is logged and the action block
            // moves on to the next entry instead of faulting.
            try
            {
                SPClaimsContext.WaitIfThrottled();
                await DownloadFolder(itemInfo);
               
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.EnumerateFolders", "", new string[] { exception.Message, exception.StackTrace });
            }

        }

        public async Task DownloadFolder(EnumerateFileInfo itemInfo)
        {

            // Uses SiteURL because RetrieveFileWithVersions fills it only on folder entries.
            // items(id) addresses the same single item as GetItemById.
            var folderUrl = $"{itemInfo.SiteURL}/_api/web/lists(guid'{itemInfo.ListID}')/items({itemInfo.Splititemid})";
            

            XPathDocument resultmetadata = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(folderUrl);
            if (resultmetadata != null)
            {
                XPathNavigator foldernavigator = resultmetadata.CreateNavigator();
                // Writes the row for one folder. It reads the folder item and stores the first
                // version label found, which stays empty if there is none or the versions call
                // fails. It then takes the folder's name and embed URL, and in top-level mode
                // records the name in Folders. A folder whose parent path contains any recorded
                // name is removed again and gets no row.
                string folderVersion = "";

                try
                {
                    // CancellationToken.None means a cancelled run does not interrupt this
                    // request.
                    XPathDocument resultversion = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry($"{folderUrl}/versions", CancellationToken.None);

                    if (resultversion != null)
                    {
                        XPathNavigator navigatorversion = resultversion.CreateNavigator();

                        // "//d:VersionLabel" yields the first label in document order in the
                        // versions feed.
                        if (navigatorversion.SelectSingleNode("//d:VersionLabel", SPClaimsContext.DefaultNamespaces) != null)
                        {
                            folderVersion = navigatorversion.SelectSingleNode("//d:VersionLabel", SPClaimsContext.DefaultNamespaces).Value;
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.Folder.fetchMetadata", "Folder Metadata fetching", "catch", exception.Message, exception.StackTrace);
                }
                // Assigned even when empty, which replaces any label the entry carried before.
                itemInfo.VersionLabel = folderVersion;

                XPathNodeIterator folderIterator = foldernavigator.Select("//m:properties", SPClaimsContext.DefaultNamespaces);
                string folderNames = "";
                string serverRelativeUrl = "";
                string _foldername = "";
                foreach (XPathNavigator navigator in folderIterator)
                {
                    try
                    {
                        // The leading "//" makes each lookup search the whole response from its
                        // root rather than just the current properties node. Here the response
                        // describes a single item.
                        _FolderName = navigator.SelectSingleNode("//d:FileLeafRef", SPClaimsContext.DefaultNamespaces).Value;
                        folderNames = navigator.SelectSingleNode("//d:FileLeafRef", SPClaimsContext.DefaultNamespaces).Value;
                        itemInfo.Name = folderNames;
                        serverRelativeUrl = navigator.SelectSingleNode("//d:ServerRedirectedEmbedUrl", SPClaimsContext.DefaultNamespaces).Value;
                        if (_settings.FolderOptions.TraversalOption == FolderTraversalOption.TopLevelFoldersAndFilesOnly)
                        {
                            _foldername = navigator.SelectSingleNode("//d:ServerRedirectedEmbedUrl", SPClaimsContext.DefaultNamespaces).Value;
                            // Keeps everything before the last '/', so _foldername becomes the
                            // folder's parent path.
                            _foldername = _foldername.Substring(0, _foldername.LastIndexOf("/"));
                            // The name is added before the test, so Folders.Any also checks the
                            // folder's own name against its parent path. With "A" recorded,
                            // ".../Docs/A/B" has parent ".../Docs/A" and is dropped, while
                            // ".../Docs/A" has parent ".../Docs" and stays.
                            Folders.Add(_FolderName);
                            if (Folders.Any(_foldername.Contains))
                            {
                                Folders.Remove(_FolderName);
                                serverRelativeUrl = null;
                            }
                        }
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.Folder.fetchMetadata", "Folder Metadata fetching", exception.Message, exception.StackTrace);
                    }
                    // serverRelativeUrl becomes null only when the top-level check above drops a
                    // nested folder.
                    if (serverRelativeUrl!=null)
                    {
                        await CreateFolderItemWithStatusUpdate(serverRelativeUrl, itemInfo);
                    }
                }
            }

        }



        private async Task EnumerateFiles(EnumerateFileInfo fileinfo)
        {
            // Handles one document-library file. It checks unique permissions, reads the version
            // feed to decide whether versions exist, and reads the item's name, URL, version,
            // dates and size. DownloadLatestDocument then produces the latest-version row. When
            // the version option is Allversions, each version entry is recorded by ID and label
            // and passed to DownloadSingleVersion, and the collected per-version values go to the
            // writer as one batch. Failures outside the inner loops are logged and end work on
            // this file.
            VersionType fileType = VersionType.LatestVersion;
            try
            {
                // Several prefixes point at the same two namespaces, so queries work whichever
                // alias they use.
                XmlNamespaceManager namespacemanager = new XmlNamespaceManager(new NameTable());
                namespacemanager.AddNamespace("d", "http://schemas.microsoft.com/ado/2007/08/dataservices");
                namespacemanager.AddNamespace("dataservices", "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata");
                namespacemanager.AddNamespace("m", "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata");
                namespacemanager.AddNamespace("dataserving", "http://schemas.microsoft.com/ado/2007/08/dataservices");
                EnumerateFileInfo info = fileinfo;
                bool flag = await CheckUniquePermission(fileinfo.URL, fileinfo.ListID, fileinfo.Splititemid);
                // IsUnique is stored on the same instance as fileinfo, because info is only a
                // second reference to it.
                info.IsUnique = flag;
                SPClaimsContext.WaitIfThrottled();
                // The item's versions feed. Its properties entries decide fileType and also drive
                // the all-versions loop further down.
                XPathDocument values = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(fileinfo.URL + "/_api/web/lists(guid'" + fileinfo.ListID + "')/GetItemById(" + fileinfo.Splititemid + ")/versions", this.token);
                double fileversionConditionCount = 0;

                XPathNodeIterator itemversioncountiterator = null;
                XPathNodeIterator itemversioniterator = null;
                int versionCount = 0;
                if (values != null)
                {

                    XPathNavigator navigator = values.CreateNavigator();
                    itemversioncountiterator = navigator.Select("//m:properties", namespacemanager);

                    if (fileversionConditionCount > 0)
                    {
                        versionCount = itemversioncountiterator.Count;
                        var filterCount = fileinfo.versionCount - fileversionConditionCount;
                        var skipCount = "skip(" + filterCount + ")";
                        SPClaimsContext.WaitIfThrottled();
                        var url = fileinfo.URL + "/_api/web/lists(guid'" + fileinfo.ListID + "')/GetItemById(" + fileinfo.Splititemid + ")/versions/" + skipCount;
                        XPathDocument versions = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(url, this.token);
                        XPathNavigator itemversionNavigator = versions.CreateNavigator();
                        itemversioniterator = itemversionNavigator.Select("//m:properties", namespacemanager);
                    }
                    else
                    {
                        itemversioniterator = itemversioncountiterator;
                    }

                    // A single version entry is enough to switch fileType to Allversions.
                    // DownloadSingleVersion only builds a _VersionControl target path for that
                    // type.
                    if (itemversioncountiterator.Count > 0)
                        fileType = VersionType.Allversions;

                    else
                        fileType = VersionType.LatestVersion;
                }




                //Metadata part
                XmlNamespaceManager filenamespacemanager = new XmlNamespaceManager(new NameTable());
                filenamespacemanager.AddNamespace("d", "http://schemas.microsoft.com/ado/2007/08/dataservices");
                filenamespacemanager.AddNamespace("dataservices", "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata");
                filenamespacemanager.AddNamespace("m", "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata");
                filenamespacemanager.AddNamespace("dataserving", "http://schemas.microsoft.com/ado/2007/08/dataservices");


                SPClaimsContext.WaitIfThrottled();
                XPathDocument values1 = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(fileinfo.URL + "/_api/web/lists(guid'" + fileinfo.ListID + "')/GetItemById(" + fileinfo.Splititemid + ")", this.token);
                if (values1 != null)
                {
                    var versionItems = values1.CreateNavigator().Select("//m:properties", filenamespacemanager);

                    long itemsize = 0;


                  
                    // The response describes one item, so this loop normally runs once, and the
                    // "//" lookups return that item's values.
                    foreach (XPathNavigator latestitemNavigator in versionItems)
                    {
                        try
                        {
                            if (_cts.Token.IsCancellationRequested)
                                return;

                            
                                var name = latestitemNavigator.SelectSingleNode("//d:FileLeafRef", filenamespacemanager).Value;
                                fileinfo.Name = name;

                                //Server Relative URL
                                var serverRelativeUrl = latestitemNavigator.SelectSingleNode("//d:ServerRedirectedEmbedUrl", filenamespacemanager).Value;                              
                                // The embed URL becomes the file's serverRelativeURL.
                                // DownloadLatestDocument and DownloadSingleVersion compute the
                                // folder below the list from it.
                                fileinfo.serverRelativeURL = serverRelativeUrl;

                                //Version
                                var version = latestitemNavigator.SelectSingleNode("//d:OData__UIVersionString", filenamespacemanager).Value;
                                fileinfo.Version = version;

                                //Time Modified
                                if (latestitemNavigator.SelectSingleNode("//d:Modified", filenamespacemanager) != null)
                                {
                                    string itemTimeLastModified = latestitemNavigator.SelectSingleNode("//d:Modified", filenamespacemanager).Value;
                                    fileinfo.TimeLastModified = itemTimeLastModified;
                                }


                                //Time Created
                                if (latestitemNavigator.SelectSingleNode("//d:Created", filenamespacemanager) != null)
                                {
                                    string itemTimeCreated = latestitemNavigator.SelectSingleNode("//d:Created", filenamespacemanager).Value;
                                    fileinfo.TimeCreated = itemTimeCreated;
                                }




                                // Copied onto each version entry later, so every version row knows
                                // which version is current.
                                fileinfo.LatestFileVersionLabel = version;

                                //Size
                                string itemSize = latestitemNavigator.SelectSingleNode("//d:File_x0020_Size", filenamespacemanager).Value;

                                // Int64.Parse throws on a missing or non-numeric size, and so does
                                // Int32.Parse on the UI version below. The catch then logs the
                                // error, and no latest-version row is written for this file.
                                long fileSize = Int64.Parse(itemSize);
                                itemsize = Int64.Parse(itemSize);

                                //UI Version
                                string itemuiVersion = latestitemNavigator.SelectSingleNode("//d:OData__UIVersion", filenamespacemanager).Value;
                                fileinfo.UIVersion = itemuiVersion;
                                int itemuiversion = Int32.Parse(itemuiVersion);
                                String ItemModified = latestitemNavigator.SelectSingleNode("//d:Modified", filenamespacemanager).Value;
                                

                                if (fileversionConditionCount <= 0)
                                {
                                    // Set before the download starts; DownloadLatestDocument sets
                                    // it again once DownloadLatestVersion has returned.
                                    fileinfo.isLatestVersionDownloaded = true;
                                    await DownloadLatestDocument(fileinfo, itemsize, versionCount);
                                }
                                        
                           

                        }

                        catch (Exception exception)
                        {
                            LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.EnumerateFiles", "Latest version:", "catch", exception.Message, exception.StackTrace, fileinfo.Name);
                        }
                    }
                }
                values1 = null;


                //All versions part

                if (_settings.VersionOption.VersionOption == VersionType.Allversions)
                {
                    foreach (XPathNavigator itemversionNavigator in itemversioniterator)
                    {
                        try
                        {

                            if (_cts.Token.IsCancellationRequested)
                                return;

                            // Stays 0 when the version carries no size property.
                            int filesizeforallversions = 0;
                            // An item version carries the file's server-relative FileRef; the URL is kept relative to the web.
                            string Urlproperty = itemversionNavigator.SelectSingleNode("d:FileRef", namespacemanager).Value.Substring(SPClaimsContext.CurrentContext.Web.ServerRelativeUrl.TrimEnd('/').Length + 1);
                            fileinfo.urlProperty = Urlproperty;
                          
                            // The version's Created time is stored as TimeLastModified, and
                            // DownloadFile later applies it as the last-write time of the version
                            // file.
                            string itemTimeLastModified = itemversionNavigator.SelectSingleNode("d:Created", namespacemanager).Value;
                            fileinfo.TimeLastModified = itemTimeLastModified;

                            if (itemversionNavigator.SelectSingleNode("d:File_x0020_Size", SPClaimsContext.DefaultNamespaces) != null)
                            {
                                string versionSize = itemversionNavigator.SelectSingleNode("d:File_x0020_Size", filenamespacemanager).Value;
                                // Int32.Parse throws for sizes above Int32.MaxValue, and the
                                // per-version catch then skips that version.
                                filesizeforallversions = Int32.Parse(versionSize);
                            }

                            // VersionId addresses the version in the versions(...) URL and is the
                            // key under which the version is recorded below.
                            var _versionHistory = itemversionNavigator.SelectSingleNode("d:VersionId", namespacemanager).Value;
                            fileinfo.VersionHistory = _versionHistory;
                            // The label property arrives under its XML-encoded name, which differs
                            // from the name used in the item request.
                            var _versionLabel = itemversionNavigator.SelectSingleNode("d:OData__x005f_UIVersionString", SPClaimsContext.DefaultNamespaces).Value;
                            fileinfo.VersionLabel = _versionLabel;

                            XPathDocument itemVersionDocument= await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(fileinfo.URL + "/_api/web/lists(guid'" + fileinfo.ListID + "')/GetItemById(" + fileinfo.Splititemid + ")/versions(" +_versionHistory+ ")/fields", this.token);
                            //user Id
                            XPathNavigator itemversionfieldsNavigator = itemVersionDocument.CreateNavigator();
                            string userId = string.Empty;
                            if (itemversionfieldsNavigator != null)
                            {
                                if (itemversionfieldsNavigator.SelectSingleNode("//d:Editor", filenamespacemanager) != null)
                                {
                                    userId = itemversionfieldsNavigator.SelectSingleNode("//d:Editor", filenamespacemanager).Value;
                                }
                            }



                            // versionDownloadedCount maps VersionId to label. A repeated VersionId
                            // throws here, and the catch skips that version. Its labels later
                            // choose which version nodes AssociateMetadataForversions writes and
                            // which rows EnumerateMetadataForAllVersions builds.
                            fileinfo.versionDownloadedCount.Add(_versionHistory, _versionLabel);

                            //DownloadVersions and append data to metadata row
                            await DownloadSingleVersion(fileinfo, fileType, filesizeforallversions);
                        }
                        catch (Exception exception)
                        {

                            LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.EnumerateFiles", "Version downloading", exception.Message, exception.StackTrace);
                        }

                    }

                    // The version batch is built only when the run was not cancelled and the
                    // file's URL is known.
                    if (!_cts.Token.IsCancellationRequested)
                    {
                        if (fileinfo.serverRelativeURL != null)
                        {
                            FileMetadataCollection metadataCollection = await AssociateMetadataForversions(fileinfo);
                            await EnumerateMetadataForAllVersions(fileinfo, metadataCollection);
                        }
                    }
                }


                values = null;
                itemversioncountiterator = null;
                itemversioniterator = null;
            }
            catch (Exception exception)
            {
                exception.Message.Replace("\r\n", "").ToString();
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.EnumerateFiles", "Latest version:", exception.Message, exception.StackTrace);
            }
        }

        /// <summary>
        /// Metadata recunstructions for all versions
        /// </summary>
        /// <param name="metadatafileversionInfo"></param>
        /// <returns></returns>
        private async Task<FileMetadataCollection> AssociateMetadataForversions(EnumerateFileInfo metadatafileversionInfo)
        {
            // Builds per-version field values from the Lists web service. One GetVersionCollection
            // call on _UIVersionString lists the versions and their Modified times. Each cached
            // field except Modified then gets its own call, and that call's nodes are paired with
            // the versions by a running index. Modified entries follow, and content type IDs are
            // turned into names. The method returns whatever was collected, which is empty when
            // the list is missing from the cache.
            var metadataCollection = FileMetadataCollection.CreateInstance(true, "");
            try
            {
                if (!_cts.Token.IsCancellationRequested)
                {
                    using (listservice = new Pelvera.DocKIT.Utilities.ListManagement.Lists(SPClaimsContext.CurrentContext))
                    {                        
                        // Points the Lists web service at the web that holds the file.
                        listservice.Url = metadatafileversionInfo.URL + "/_vti_bin/Lists.asmx";
                        // The ConcurrentDictionary indexer throws for an unknown list ID, and the
                        // outer catch then returns the still-empty collection.
                        var list = _allListsCache[new Guid(metadatafileversionInfo.ListID)];
                        if(list!=null)
                        {                            
                             // Each child node of this result stands for one version and carries
                             // Modified and _UIVersionString attributes. This sequence anchors the
                             // index pairing below.
                             var resultMetadata = listservice.GetVersionCollection(metadatafileversionInfo.ListID, metadatafileversionInfo.Splititemid, "_UIVersionString");                            
                            foreach (var field in list.CachedFields)
                            {
                                // Modified is skipped here because WriteModifiedDateInMetadata
                                // writes it for every labelled version after this loop.
                                if (field.InternalName != "@ows_Modified")
                                {
                                    try
                                    {
                                        // One web-service request per field. An exception is
                                        // logged with the field's display name, and the next field
                                        // is tried.
                                        var result = listservice.GetVersionCollection(metadatafileversionInfo.ListID, metadatafileversionInfo.Splititemid, field.InternalName);
                                        if (result != null)
                                        {
                                            // index walks this field's result nodes alongside the
                                            // version nodes. WriteMetadataForSingleVersion may
                                            // step it back by one, and the increment below moves
                                            // it forward after every version node, whether written
                                            // or not.
                                            int index = 0;
                                            foreach (XmlElement metadataNode in resultMetadata.ChildNodes)
                                            {
                                                try
                                                {
                                                    var uiversion = string.Empty;
                                                    if (metadataNode.Attributes["_UIVersionString"] != null)
                                                    {
                                                        uiversion = metadataNode.Attributes["_UIVersionString"].Value;
                                                        // Only versions recorded in the all-versions loop of
                                                        // EnumerateFiles get field values; others still
                                                        // advance the index.
                                                        if (metadatafileversionInfo.versionDownloadedCount.Values.Contains(uiversion))
                                                        {
                                                            index = await WriteMetadataForSingleVersion(metadataNode, result, field, index, metadataCollection);
                                                        }
                                                    }
                                                }
                                                catch (Exception exception)
                                                {
                                                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, "FileObject.DownloadFile", "Version metadata generation", "for list :", metadatafileversionInfo.ListName, field.DisplayName, exception.Message);
                                                }
                                                index++;
                                            }
                                            continue;
                                        }
                                    }
                                    catch(Exception exception)
                                    {
                                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ModifiedDate: XMl Node", "Version metadata generation for Modified date: ", "for field:", field.DisplayName, exception.Message);
                                    }
                                }
                            }

                            // Every version node with a label gets a Modified entry, whether or
                            // not that label was recorded. Rows are later built only for recorded
                            // labels.
                            foreach (XmlElement metadataNode in resultMetadata.ChildNodes)
                            {
                                var uiversion = string.Empty;
                                if (metadataNode.Attributes["_UIVersionString"] != null)
                                {
                                    uiversion = metadataNode.Attributes["_UIVersionString"].Value;
                                    if (metadatafileversionInfo.versionDownloadedCount.Values.Contains(uiversion))
                                    {
                                       await WriteModifiedDateInMetadata(metadataNode, metadataCollection);
                                    }
                                    else
                                    {                                       
                                        await WriteModifiedDateInMetadata(metadataNode, metadataCollection);
                                    }
                                }
                            }

                            try
                            {
                                // Pairs each ContentType entry with the @odata.type entry of the
                                // same version label and Modified value. The @odata.type value is
                                // replaced by the content type's name, found case-insensitively in
                                // the list cache. Without a matching entry nothing changes, and an
                                // unknown ID yields null.
                                var contenttypedata = metadataCollection.MetadataCollection.Where(m => m._FieldName == "ContentType");
                                foreach (var item in contenttypedata)
                                {
                                    FileMetadata filemetadata = item;
                                    var Contenttype = metadataCollection.MetadataCollection.Where(m => m._FieldName == "@odata.type" && m._UIVersionLabel == filemetadata._UIVersionLabel && m._ModifiedValue == filemetadata._ModifiedValue).FirstOrDefault();
                                    if (Contenttype != null)
                                    {
                                        Contenttype._FieldValue = _listCache.CachedContentTypes.Where(m => m.ID.Equals(filemetadata._FieldValue, StringComparison.InvariantCultureIgnoreCase)).Select(m => m.Name).FirstOrDefault();
                                    }
                                }
                            }
                            catch (Exception exception)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, "ListMetadataCollatorModel.EnumerateMetadataForVersions", "ContentType modified values", exception.Message);
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ModifiedDate: XMl Node", "Version metadata generation for Modified date: ", exception.Message, exception.StackTrace);
            }
            return metadataCollection;
        }

        private async Task EnumerateMetadataForAllVersions(EnumerateFileInfo fileInfo, FileMetadataCollection metadataCollection)
        {
            // Turns the collected values into one row per recorded version. For each label, the
            // row first takes that label's entries from MetadataFileVersionCollection, such as the
            // SourcePath added by DownloadFile. It then adds the web-service values for the same
            // label, running values that parse as booleans through ToYesNoString. All rows leave
            // in a single SendAsync keyed by label.
            try
            {
                Boolean converted = false;
                string modifiedvalue = "";
                Dictionary<string, Dictionary<string, string>> dictData = new Dictionary<string, Dictionary<string, string>>();
               
                if (metadataCollection != null && fileInfo.versionDownloadedCount != null)
                {                    
                    // Snapshots the VersionId-to-label pairs, so the order of rows follows the
                    // order in which versions were recorded.
                    var metadataNavigator = fileInfo.versionDownloadedCount.ToList();
                    foreach (KeyValuePair<string, string> navigator in metadataNavigator)
                    {
                        try
                        {
                            Dictionary<string, string> data = new Dictionary<string, string>();
                            var data1 = metadataCollection.MetadataCollection.Where(m => m._UIVersionLabel == navigator.Value);
                            var data2 = fileInfo.MetadataFileVersionCollection.Where(m => m._UIVersionLabel == navigator.Value);

                            foreach (FileMetadata item in data2)
                            {
                                // A field name that is already in the row makes Add throw. Here
                                // there is no inner catch, so the per-version catch drops the
                                // whole row for that label.
                                data.Add(item._FieldName, item._FieldValue);
                            }


                            foreach (FileMetadata metadata in data1)
                            {
                                try
                                {

                                    // Boolean.TryParse accepts "True" or "false" in any case, but
                                    // not "1" or "yes", which are written as they are.
                                    bool isBoolean = Boolean.TryParse(metadata._FieldValue, out converted);
                                    if (isBoolean)
                                    {
                                        modifiedvalue = converted.ToYesNoString();
                                    }
                                    else
                                    {
                                        modifiedvalue = metadata._FieldValue;
                                    }

                                    // A duplicate name here is caught by the inner catch, which
                                    // keeps the first value and drops only the duplicate.
                                    data.Add(metadata._FieldName, modifiedvalue);
                                }
                                catch (Exception exception)
                                {
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "ListMetadataCollatorModel.EnumerateMetadataForAllVersions", "", exception.Message, exception.StackTrace);
                                }
                            }
                            // A repeated label throws here, and that version's row is dropped by
                            // the catch.
                            dictData.Add(navigator.Value, data);

                        }
                        catch (Exception exception)
                        {

                            LogService.ActiveLogWriter.WriteError(Guid.Empty, "ListMetadataCollatorModel.EnumerateMetadataForAllVersions", "dictData add", exception.Message, exception.StackTrace);
                        }
                    }
                                     
                    // Sent even when dictData is empty, as long as the inputs were not null. The
                    // bounded buffer makes this wait while the writer is behind.
                    await _writeMetadataIntoExcelBufferBlock.SendAsync(new Tuple<Dictionary<string, Dictionary<string, string>>, EnumerateFileInfo>(dictData, fileInfo)).ConfigureAwait(continueOnCapturedContext: false);                 

                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ListMetadataCollatorModel.EnumerateMetadataForAllVersions", "", exception.Message);
            }
        }


        /// <summary>
        /// write modifiedDate in metadata node
        /// </summary>
        /// <param name="metadataNode"></param>
        /// <param name="metadataCollection"></param>
        /// <returns></returns>
        private async Task WriteModifiedDateInMetadata(XmlElement metadataNode, FileMetadataCollection metadataCollection)
        {
            try
            {
                // Adds an @ows_Modified entry for one version node. The Modified attribute is
                // parsed as UTC and, when the parent web reports a time zone, converted into that
                // zone. Both _ModifiedValue and _FieldValue receive the same formatted text. A
                // node without a Modified attribute throws, and the catch only logs it.
                DateTime modifiedValue = DateTime.MinValue;
                    if (!TryParse(metadataNode.Attributes["Modified"].Value, out modifiedValue))
                    {
                        modifiedValue = DateTime.Parse(metadataNode.Attributes["Modified"].Value);
                    }

                // A null time zone leaves the parsed value unconverted in the branch below.
                TimeZoneInfo timeZoneInfo = await _listCache.ParentWeb.TimeZone;
                if (timeZoneInfo == null)
                {
                    var webTimeZoneDescription = await _listCache.ParentWeb.WebTimeZoneDescription;
                    TimeZoneInfo.GetSystemTimeZones();                    
                }
                FileMetadata fileMetadata = new FileMetadata();
                fileMetadata._FieldName = "@ows_Modified";
                if (timeZoneInfo == null)
                {
                    fileMetadata._ModifiedValue = modifiedValue.ToString();
                    fileMetadata._FieldValue = modifiedValue.ToString();
                }
                else
                {
                    // ConvertTimeFromUtc rejects values of Local kind. TryParse returns Utc-kind
                    // values, which it accepts.
                    DateTime localTime = TimeZoneInfo.ConvertTimeFromUtc(modifiedValue, timeZoneInfo);
                    fileMetadata._ModifiedValue = localTime.ToString();
                    fileMetadata._FieldValue = localTime.ToString();
                }
              
                // Read last, so a node without a label throws after the time has been computed,
                // and no entry is added.
                fileMetadata._UIVersionLabel = metadataNode.Attributes["_UIVersionString"].Value;
                metadataCollection.MetadataCollection.Add(fileMetadata);
                }
                catch (Exception exception)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "ListMetadataCollatorModel.EnumerateMetadataForAllVersions", "", exception.Message, exception.StackTrace);
                }


            
        }

        protected string[] SplitRawValue(string rawValue)
        {
            // Splits a raw multi-value string from the web service. Values wrapped in "^]" go
            // through SplitComplexStringLiteral. Anything else is split on ';' with empty pieces
            // dropped, so "5;#Name" gives "5" and "#Name".
            if (IsComplexStringLiteral(rawValue))
            {
                return SplitComplexStringLiteral(rawValue);
            }

            return rawValue.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
        }
        protected bool IsComplexStringLiteral(string value)
        {
            // The marker must appear at both ends, so a value that only starts with it takes the
            // ';' split instead.
            return value.StartsWith("^]") && value.EndsWith("^]");
        }
        protected string[] SplitComplexStringLiteral(string value)
        {
            // Splits on "^]" and joins each piece ending in "^+" to the piece after it. For
            // example, "^]a^+^]b^]c^]" splits into "", "a^+", "b", "c", "". "a^+" is held, "b"
            // completes "a^+b", and "c" stands alone. Empty pieces are dropped, giving "a^+b" and
            // "c".
            string buffer = string.Empty;
            List<string> splitValues = new List<string>();

            StringBuilder sb = new StringBuilder();
            // StringSplitOptions.None keeps empty pieces; the whitespace check below filters them
            // out.
            string[] strippedDelimiters = value.Split(new string[] { @"^]" }, StringSplitOptions.None);
            foreach (string stripped in strippedDelimiters)
            {
                try
                {
                    if (stripped.EndsWith("^+"))
                    {
                        sb.AppendFormat("{0}", stripped);
                    }
                    else
                    {
                        sb.Append(stripped);
                        buffer = sb.ToString();
                        if (!string.IsNullOrWhiteSpace(buffer))
                        {
                            splitValues.Add(buffer);
                        }
                        sb.Clear();
                    }
                }
                catch (Exception ex)
                {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "FileVersionRebuilder.Downloader.SplitComplexStringLiteral", value, ex.Message);
                    
                }
            }

            // A final piece that ended in "^+" is still in the builder after the loop and is
            // flushed here.
            buffer = sb.ToString();
            if (!string.IsNullOrWhiteSpace(buffer))
            {
               splitValues.Add(buffer);
            }

            return splitValues.ToArray();
        }

        /// <summary>
        /// Dispose
        /// </summary>
        public void Dispose()
        {
            // Closes the XLSX writer if one was created. The CSV writer is closed by Completion.
            if (_xlsxFileWriter !=null)
                _xlsxFileWriter.CloseWriter();
         }



        private async Task DownloadLatestVersion(EnumerateFileInfo info)
        {
            try
            {
                // Writes the latest-version row for a library file. The item gets a fresh GUID,
                // and a separate entry holding the identifying fields is used to fetch the version
                // feed. The absolute file URL is requested with headers-only completion, and
                // originalMetadataPath is derived. The feed goes to
                // EnumerateMetadataForLatestVersion with SourcePath set. Failures are logged and
                // produce no row.
                if (!_cts.Token.IsCancellationRequested)
                {

                    Guid guid = Guid.NewGuid();
                    info.guid = guid.ToString();

                    var Metadatainfo = new EnumerateFileInfo();
                    Metadatainfo.URL = info.URL;
                    Metadatainfo.ListName = info.ListName;
                    Metadatainfo.ListID = info.ListID;
                    Metadatainfo.WebId = info.WebId;

                    Metadatainfo.Splititemid = info.Splititemid;
                    Metadatainfo.guid = guid.ToString();
                    Metadatainfo.path = info.path;
                    Metadatainfo.Name = info.Name;
                    Metadatainfo.serverRelativeURL = info.serverRelativeURL;
                    Metadatainfo.ListServerRelativeUrl = info.ListServerRelativeUrl;
                    Metadatainfo.metaDataFilePath = info.metaDataFilePath;
                    // A server-relative URL that starts with '/' replaces the whole path of the
                    // web URL, so only the scheme and host of info.URL survive.
                    var Path = new Uri(new System.Uri(info.URL), info.serverRelativeURL).AbsoluteUri;

                    SPClaimsContext.WaitIfThrottled();
                    using (HttpResponseMessage streamContent = await SPClaimsContext.CurrentContext.GetAsyncWithRetry(Path, HttpCompletionOption.ResponseHeadersRead, this.token))
                    {
                        // Directory of metaDataFilePath, including the trailing backslash,
                        // followed by the name plus ".xml". A null metaDataFilePath throws here,
                        // and the row is lost.
                        var originalMetadataPath = info.metaDataFilePath.Substring(0, info.metaDataFilePath.LastIndexOf(@"\") + 1) +
                                                   info.Name + ".xml";
                        Metadatainfo.originalMetadataPath = originalMetadataPath;
                        var latestVersionMetadataDocument = await fetchMetadata(Metadatainfo);
                        var latestVersionDocument = latestVersionMetadataDocument;
                        // The absolute URL is stored so that EnumerateMetadataForLatestVersion can
                        // decode it and, unless absolute export is set, cut it to its folder.
                        info.SourcePath = Path;
                        await EnumerateMetadataForLatestVersion(info, latestVersionDocument);
                        return;
                    }
                }
            }
            catch (Exception exception)
            {

                exception.Message.Replace("\r\n", "").ToString();
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "ListMetadataCollatorModel.DownloadFileWithoutVersion","2.0.2.7", exception.Message);
            }
        }

        private async Task<XPathDocument> fetchMetadata(EnumerateFileInfo itemInfo)
        {
            // Loads the item's version feed, items(id)/versions/, as an XPathDocument. A
            // non-success status or any exception yields null. Callers pass that on, and
            // EnumerateMetadataForLatestVersion treats it as nothing to write.
            XPathDocument resultdocument = null;
            try
            {
                XmlNamespaceManager namespacemanager = new XmlNamespaceManager(new NameTable());
                namespacemanager.AddNamespace("d", "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata");
                namespacemanager.AddNamespace("m", "http://schemas.microsoft.com/ado/2007/08/dataservices");
                namespacemanager.AddNamespace("dataservices", "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata");
                var fileUrl = itemInfo.URL + "/_api/web/lists(guid'" + itemInfo.ListID + "')/items(" + itemInfo.Splititemid + ")/versions/";

                SPClaimsContext.WaitIfThrottled();
                // ResponseHeadersRead returns as soon as the headers arrive. The body is streamed
                // straight into the XPathDocument, and both the stream and the response are
                // disposed afterwards.
                using (HttpResponseMessage streamContent = await SPClaimsContext.CurrentContext.GetAsyncWithRetry(fileUrl, HttpCompletionOption.ResponseHeadersRead, this.token))
                {
                    if (streamContent.IsSuccessStatusCode)
                    {
                        using (Stream contentStream = await streamContent.Content.ReadAsStreamAsync())
                        {
                            resultdocument = new XPathDocument(contentStream);
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.fetchMetadata", "fetchMetadata catch", exception.Message);
                return null;
            }

            return resultdocument;
        }
        private async Task EnumerateMetadataForLatestVersion(EnumerateFileInfo fileInfo, XPathDocument latestVersionDocument)
        {
            // Builds the latest-version row for a file, item or folder. SourcePath is URL-decoded
            // and, unless absolute export is set, cut to its folder. Each child of the feed's
            // first properties element becomes a column when its decoded name appears in
            // fileInfo.fields. Dates are reformatted, and the content type ID is resolved to a
            // name stored under @odata.type. The row is keyed by an empty label, progress is
            // shown, and the row is sent to the writing buffer.
            try
            {
                Dictionary<string, Dictionary<string, string>> dictData = new Dictionary<string, Dictionary<string, string>>();
                if (latestVersionDocument != null)
                {
                    var latestVersionMetadataDocument = latestVersionDocument;
                    if (latestVersionMetadataDocument != null)
                    {
                        XPathDocument firstItemVersionDocument = latestVersionMetadataDocument;
                        XPathNavigator modifiedVersionNavigator = firstItemVersionDocument.CreateNavigator();
                        Dictionary<string, string> data = new Dictionary<string, string>();
                        try
                        {
                            // For example, ".../Docs/A/my%20file.docx" decodes to ".../Docs/A/my
                            // file.docx" and, without absolute export, becomes ".../Docs/A".
                            string urlvalue = HttpUtility.UrlDecode(fileInfo.SourcePath);
                            if (!_settings.ExportFile.ExportAbsolute)
                            {
                                urlvalue = urlvalue.Substring(0, urlvalue.LastIndexOf("/"));
                            }
                            // The "URL" key is used only when the decoded value ends up empty; the
                            // undecoded SourcePath is stored under it.
                            if (!string.IsNullOrEmpty(urlvalue))
                            {
                                data.Add("SourcePath", urlvalue);
                            }
                            else
                            {
                                data.Add("URL", fileInfo.SourcePath);
                            }

                        }
                        catch (Exception exception)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ListMetadataCollatorModel.EnumerateMetadataForLatestVersion", "URL", exception.Message);
                        }
                        // If the feed has no properties element this is null. The next call then
                        // throws, and the outer catch drops the whole row.
                        XPathNavigator modifiedVersionNavigator2 = modifiedVersionNavigator.SelectSingleNode("//m:properties", SPClaimsContext.DefaultNamespaces);
                        modifiedVersionNavigator2.MoveToFirstChild();
                        string latestVersionContentTypeId = string.Empty;
                        do
                        {
                            try
                            {                                                          
                                string value2 = modifiedVersionNavigator2.Value;
                                // DecodeName turns escapes such as "_x0020_" back into characters,
                                // so "File_x0020_Size" is matched as "File Size".
                                string name = XmlConvert.DecodeName(modifiedVersionNavigator2.LocalName);
                                string keyName = name.Replace("d:", "");

                              
                              
                                // Only fields chosen for export pass this filter. All others leave
                                // internalfieldName null and are skipped at the Add below.
                                string internalfieldName = fileInfo.fields.Where(m => m.Equals(keyName)).FirstOrDefault();                            
                                // FieldTypeKind falls back to 0 when the field is not in the list
                                // cache, so such a field is never treated as a kind-4 date.
                                int fieldTypeKind = (from m in _listCache.CachedFields where m.InternalName.Equals(keyName) select m.FieldTypeKind).FirstOrDefault();

                                
                                // Date fields are special, where the time zone should not be changed.
                                if (string.Equals(internalfieldName, "created", StringComparison.InvariantCultureIgnoreCase) ||
                                   string.Equals(internalfieldName, "modified", StringComparison.InvariantCultureIgnoreCase) || fieldTypeKind == 4)
                                {
                                    var dt = DateTime.MinValue;
                                    // A result of DateTime.MinValue leaves the original text in
                                    // place. Any other value is rewritten in the current culture's
                                    // default date format, keeping the UTC value.
                                    if (!TryParse(value2, out dt))
                                    {
                                        dt = DateTime.Parse(value2);
                                    }
                                    if (dt != DateTime.MinValue)
                                    {
                                        value2 = dt.ToString();
                                    }
                                }

                               
                                else if (string.Equals(internalfieldName, "ContentType", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // The content type ID is only remembered when the field is not
                                    // a date column; the ID itself is still written as the column
                                    // value.
                                    latestVersionContentTypeId = value2;
                                }

                                if (internalfieldName != null)
                                {
                                    // Add throws when a column is already present, and the catch
                                    // drops only that column.
                                    data.Add(internalfieldName, value2);
                                }
                            }
                            catch (Exception exception)
                            {
                                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "ListMetadataCollatorModel.EnumerateMetadataForLatestVersion", "foreach () metadata fields", "catch", exception.Message);
                            }
                        }
                        while (modifiedVersionNavigator2.MoveToNext());
                         if (!string.IsNullOrEmpty(latestVersionContentTypeId))
                        {
                            // Matched case-insensitively against the cached content types. An
                            // unknown ID sets ContentType to null.
                            fileInfo.ContentType = (from m in _listCache.CachedContentTypes where m.ID.Equals(latestVersionContentTypeId, StringComparison.InvariantCultureIgnoreCase) select m.Name).FirstOrDefault();
                        }
                        // Written whether or not a ContentType column was found. Without one, it
                        // keeps whatever fileInfo.ContentType already held.
                        data.Add("@odata.type", fileInfo.ContentType);
                        // The empty-string key marks the latest-version row, while version rows
                        // use their labels as keys.
                        dictData.Add("", data);//latest version contents

                        // Runs once per latest-version row and before the send, so progress can
                        // count a row before it is written.
                        if (ShowProgress != null)
                            await ShowProgress();
                        // Waits while the writing buffer is full. ConfigureAwait(false) keeps the
                        // continuation off any captured UI context.
                        await _writeMetadataIntoExcelBufferBlock.SendAsync(new Tuple<Dictionary<string, Dictionary<string, string>>, EnumerateFileInfo>(dictData, fileInfo)).ConfigureAwait(continueOnCapturedContext: false);
                    }
                }
            }
            catch (Exception exception3)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "EnumerateFilesActivateOption - EnumerateMetadataForLatestVersion", "", "catch 3", exception3.Message);
            }
        }
    
        private async Task<int> WriteMetadataForSingleVersion(XmlElement metadataNode, XmlNode result, SPFieldCache field, int index, FileMetadataCollection metadataCollection)
        {
            // Adds one field's value for one version node and returns the index the caller should
            // continue from. The field node at index counts only when its Modified time equals the
            // version's, with TrimMilliseconds applied to both sides. Otherwise index is stepped
            // back, so the caller's increment retries that node with the next version. For
            // example, with versions 3.0, 2.0 and 1.0 but field nodes only for 3.0 and 1.0,
            // version 2.0 at index 1 meets the 1.0 node and gets no value. Index returns as 0, and
            // 1.0 then matches at 1.
            try
            {
                FileMetadata fileMetadata = new FileMetadata();
                fileMetadata._FieldName = field.InternalName;
                // Both attributes are optional. An entry without a label can never be picked for a
                // row, because rows select entries by label.
                if (metadataNode.Attributes["Modified"] != null)
                {
                    fileMetadata._ModifiedValue = metadataNode.Attributes["Modified"].Value;
                }
                if (metadataNode.Attributes["_UIVersionString"] != null)
                {
                    fileMetadata._UIVersionLabel = metadataNode.Attributes["_UIVersionString"].Value;
                }
                if (result.ChildNodes.Count > 0)
                {
                    // The XmlNodeList indexer returns null past the end. The entry is then added
                    // below without a value.
                    XmlNode metadataChildNode = result.ChildNodes[index];

                    if (metadataChildNode != null)
                        {
                            if (metadataChildNode.Attributes["Modified"] != null && DateTime.Equals(Convert.ToDateTime(metadataChildNode.Attributes["Modified"].Value).TrimMilliseconds(), Convert.ToDateTime(fileMetadata._ModifiedValue).TrimMilliseconds()))
                            {

                                    if ((metadataChildNode.Attributes[field.InternalName]) != null)
                                        {
                                            // Date columns are created, modified, or DateTime
                                            // fields of kind 4. They are parsed as UTC and
                                            // converted into the web's time zone when one is
                                            // known.
                                            if (string.Equals(field.InternalName, "created", StringComparison.InvariantCultureIgnoreCase) ||
                                               string.Equals(field.InternalName, "modified", StringComparison.InvariantCultureIgnoreCase) || (field.FieldType == "DateTime" && field.FieldTypeKind == 4))
                                            {
                                                DateTime modifiedValue = DateTime.MinValue;
                                                if (!TryParse(metadataChildNode.Attributes[field.InternalName].Value, out modifiedValue))
                                                {
                                                    modifiedValue = DateTime.Parse(metadataChildNode.Attributes[field.InternalName].Value);
                                                }
                                                // This unconverted value is overwritten below by
                                                // either the plain value or the local time.
                                                fileMetadata._FieldValue = modifiedValue.ToString();
                                                TimeZoneInfo timeZoneInfo = await _listCache.ParentWeb.TimeZone;
                                                if (timeZoneInfo == null)
                                                {
                                                    var webTimeZoneDescription = await _listCache.ParentWeb.WebTimeZoneDescription;
                                                    TimeZoneInfo.GetSystemTimeZones();
                                                }
                                                if (timeZoneInfo == null)
                                                {
                                                    fileMetadata._FieldValue = modifiedValue.ToString();
                                                }
                                                else
                                                {
                                                    DateTime localTime = TimeZoneInfo.ConvertTimeFromUtc(modifiedValue, timeZoneInfo);
                                                    fileMetadata._FieldValue = localTime.ToString();
                                                }
                                            }
                                            else
                                            {
                                                // Kind 20 columns typed Lookup hold raw values such
                                                // as "5;#Name". The ID in the first token is
                                                // replaced by the matching display name from
                                                // userinfo. An ID of 0 or an unparsable ID adds the
                                                // entry without a value and returns at once. An ID
                                                // missing from userinfo yields a null name, and an
                                                // empty userinfo keeps the raw text.
                                                if (field.FieldType == "Lookup" && field.FieldTypeKind == 20)
                                                {
                                                    try
                                                    {
                                                        String[] getuserId = SplitRawValue(metadataChildNode.Attributes[field.InternalName].Value);
                                                        if (getuserId != null && getuserId.Count() > 0 && userinfo != null && userinfo.Count>0)
                                                        {
                                                            var UserId = 0;
                                                            // Trimming '#' lets a token such as "#5" parse as 5.
                                                            // A failed parse leaves UserId at 0.
                                                            Int32.TryParse(getuserId[0].Trim('#'), out UserId);

                                                            if (UserId == 0)
                                                            {
                                                                metadataCollection.MetadataCollection.Add(fileMetadata);
                                                                return index;
                                                               
                                                            }
                                                            // A linear search by value, since userinfo is keyed
                                                            // by name. A missing ID gives the default pair,
                                                            // whose Key is null.
                                                            var name = (from m in userinfo where m.Value == UserId select m).FirstOrDefault();
                                                            fileMetadata._FieldValue = name.Key;
                                                        }
                                                        else
                                                        {
                                                            fileMetadata._FieldValue = metadataChildNode.Attributes[field.InternalName].Value;
                                                        }
                                                    }
                                                    catch (Exception exception)
                                                    {
                                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "WriteLookUpValue", "Unable to capture custom columns", "Lookup", exception.Message);
                                                        fileMetadata._FieldValue = metadataChildNode.Attributes[field.InternalName].Value;
                                                    }
                                                
                                                
                                                }


                                                else if (field.FieldType == "LookupMulti" && field.FieldTypeKind == 20)
                                                {
                                                    try
                                                    {

                                                        string fieldValue = string.Empty;

                                                        // Keeps every other token. "1;#A;#2;#B" splits into
                                                        // "1", "#A", "#2", "#B", of which "1" and "#2" are
                                                        // kept; after trimming '#' they give IDs 1 and 2.
                                                        // Their names are joined with ';', and the trailing
                                                        // ';' is removed.
                                                        var getuserId = GetUserIdFromCollection(SplitRawValue(metadataChildNode.Attributes[field.InternalName].Value));
                                                        if (getuserId != null && userinfo != null && userinfo.Count > 0)
                                                        {
                                                            foreach (var item in getuserId)
                                                            {
                                                                var UserId = 0;
                                                                try
                                                                {
                                                                    
                                                                    Int32.TryParse(item.Trim('#'), out UserId);
                                                                    // Tokens that do not parse to a non-zero ID are
                                                                    // skipped without leaving an empty slot between
                                                                    // names.
                                                                    if (UserId != 0)
                                                                    {
                                                             
                                                                        var name = (from m in userinfo where m.Value == UserId select m).FirstOrDefault();
                                                                        fieldValue = fieldValue + name.Key + ";";
                                                                    }
                                                                    
                                                                 }
                                                                catch (Exception exception)
                                                                {
                                                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "WriteLookUpValue", "Unable to capture custom columns", "LookupMulti", exception.Message);
                                                                }
                                                            }
                                                            fieldValue = fieldValue.TrimEnd(';');
                                                            fileMetadata._FieldValue = fieldValue;
                                                        }
                                                        else
                                                        {
                                                            fileMetadata._FieldValue = metadataChildNode.Attributes[field.InternalName].Value;
                                                        }
                                                    }
                                                    catch (Exception exception)
                                                    {
                                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "WriteLookUpValue", "Unable to capture custom columns", "LookupMulti", exception.Message);
                                                        fileMetadata._FieldValue = metadataChildNode.Attributes[field.InternalName].Value;
                                                    }


                                                }

                                                else if (field.FieldTypeKind == 28 || field.FieldTypeKind == 23)
                                            {
                                               
                                                // For kinds 28 and 23 the raw value is read as an
                                                // integer and used with field.Choices. Zero or
                                                // unparsable text keeps the raw value. A non-zero ID
                                                // with empty Choices leaves the value unset. An ID
                                                // that Choices rejects lands in the catch, which
                                                // keeps the raw text.
                                                int lookupId = 0;
                                                Int32.TryParse(metadataChildNode.Attributes[field.InternalName].Value, out lookupId);
                                                if (lookupId != 0)
                                                {
                                                    try
                                                    {
                                                        if (field.Choices.Count > 0)
                                                        {
                                                            if (field.Choices[lookupId]!=null)
                                                            {
                                                                var lookupValue = field.Choices[lookupId];                                                               
                                                                fileMetadata._FieldValue = lookupValue;
                                                            }
                                                        }
                                                    }
                                                    catch (Exception exception)
                                                    {
                                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "WriteLookUpValue", "Unable to capture custom columns", "Lookup:", "field.Choices", exception.Message);
                                                        fileMetadata._FieldValue = metadataChildNode.Attributes[field.InternalName].Value;
                                                    }
                                                }
                                                else
                                                {
                                                    fileMetadata._FieldValue = metadataChildNode.Attributes[field.InternalName].Value;
                                                }
                                            }
                                            else if (field.FieldType == "URL" && field.FieldTypeKind == 0)
                                            {
                                                // Hyperlink values are cut at the first '|', so
                                                // "a|b" gives "a". Text without '|', or with nothing
                                                // before it, is kept whole.
                                                string hyperlinkValue = string.Empty;
                                                string filterValue = metadataChildNode.Attributes[field.InternalName].Value;
                                                string[] urlways;

                                                if (filterValue.Contains("|"))
                                                {
                                                    urlways = filterValue.Split('|');
                                                    if (urlways.Count() > 0)
                                                    {
                                                        hyperlinkValue = urlways[0];
                                                    }

                                                }

                                                if (string.IsNullOrEmpty(hyperlinkValue))
                                                {
                                                    hyperlinkValue = filterValue;
                                                }
                                                fileMetadata._FieldValue = hyperlinkValue;
                                            }
                                            else if(field.FieldType == "Currency" && field.FieldTypeKind == 10)
                                            {
                                                string currencyValue = string.Empty;
                                                string culturecurrencySymbol = string.Empty;
                                                string valueFromMetaData = metadataChildNode.Attributes[field.InternalName].Value;
                                                if (field.CurrencyLocaleId != 0)
                                                {
                                                    // new CultureInfo throws for an unknown locale ID.
                                                    // The method's outer catch then logs it, and the
                                                    // entry is not added.
                                                    culturecurrencySymbol = new CultureInfo(field.CurrencyLocaleId).NumberFormat.CurrencySymbol;
                                                }
                                                if (!string.IsNullOrEmpty(culturecurrencySymbol))
                                                {
                                                    // Prefixes the symbol without any number formatting,
                                                    // so a locale whose symbol is "€" turns "12.5" into
                                                    // "€12.5".
                                                    currencyValue = culturecurrencySymbol + valueFromMetaData;
                                                }
                                                else
                                                {
                                                    currencyValue = valueFromMetaData;
                                                }
                                                fileMetadata._FieldValue = currencyValue;

                                            }
                                            else
                                            {
                                                fileMetadata._FieldValue = metadataChildNode.Attributes[field.InternalName].Value;
                                            }
                                        }


                                    }                                    

                                } else
                                {
                                    // Reached when the field node's Modified time differs from the
                                    // version's. The returned index makes the caller's increment
                                    // land on the same field node again.
                                    index--;
                                }
                        }
                }
                // Reached on every path except the early return for ID 0 and exceptions caught by
                // the outer catch.
                metadataCollection.MetadataCollection.Add(fileMetadata);
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "ListMetadataCollatorModel.EnumerateMetadataForVersions", "Unable to capture custom columns", exception.Message);
            }
            return index;

        }

       

        private async Task DownloadLatestDocument(EnumerateFileInfo fileinfo, long listItemSize, int itemversionCount)
        {
            // Copies the file's details into a new entry and computes where the latest version
            // would sit under a _VersionControl folder. It sets the metadata path at the file's
            // original place below the export root and hands over to DownloadLatestVersion.
            // Directories are created only when long-path support is on. For example, root
            // "C:\Out", version "3.0" and file "A/B/f.txt" give
            // "C:\Out\A/B\_VersionControl\3.0\f.txt" and the metadata path "C:\Out\A/B\f.txt".
            EnumerateFileInfo info = new EnumerateFileInfo();
            info.URL = fileinfo.URL;
            info.ListName = fileinfo.ListName;
            info.ListID = fileinfo.ListID;
            info.WebId = fileinfo.WebId;
            info.serverRelativeURL = fileinfo.serverRelativeURL;
            info.Name = fileinfo.Name;
            info.Version = fileinfo.Version;
            // VersionLabel takes the UI version string, the same value as Version.
            info.VersionLabel = fileinfo.Version;
            info.ListServerRelativeUrl = fileinfo.ListServerRelativeUrl;
            info.size = listItemSize;
            info.fields = fileinfo.fields;
            info.originalMetadataPath = fileinfo.originalMetadataPath;         
            info.Splititemid = fileinfo.Splititemid;
            info.xlsxFileWriter = fileinfo.xlsxFileWriter;
            info.csvFileWriter= fileinfo.csvFileWriter;
            info.TimeCreated = fileinfo.TimeCreated;
            info.TimeLastModified = fileinfo.TimeLastModified;

            // For list URL "/s/Docs" and file "/s/Docs/A/B/f.txt" this gives "A/B/f.txt", and parentFolder
            // becomes "A/B".
            var serverRelativeUrl = fileinfo.serverRelativeURL.Replace(fileinfo.ListServerRelativeUrl, "").Trim('/');
            
            string parentFolder = "";

            // parentFolder is set only when the path below the list has a '/'. A file directly in
            // the list leaves it empty and takes the root branch.
            if ((serverRelativeUrl != "") && serverRelativeUrl.Contains("/"))
                parentFolder = serverRelativeUrl.Substring(0, serverRelativeUrl.LastIndexOf("/"));


            info.versionCount = itemversionCount;
            string destinationFile = "";
            try
            {
                string destinationpath;

                string newFilePath;

                if (parentFolder != "")
                {
                    destinationpath = fileinfo.path + @"\" + parentFolder + @"\_VersionControl\" + info.Version;
                    newFilePath = fileinfo.path + @"\" + parentFolder;

                    if (_settings.SupportLongPath)
                    {
                       // Without long-path support no directory is created here.
                       Native.Directory.CreateDirectory(destinationpath);
                    }
                    destinationFile = destinationpath + "\\" + fileinfo.Name;                 
                    info.metaDataFilePath = newFilePath + "\\" + fileinfo.Name;
                }
                else
                {
                    var destinationpath1 = fileinfo.path + @"\_VersionControl" + @"\" + info.Version;
                    var newFilePath1 = fileinfo.path;

                    if (_settings.SupportLongPath)
                    {
                        Native.Directory.CreateDirectory(destinationpath1);
                    }

                    destinationFile = destinationpath1 + "\\" + fileinfo.Name;                
                    info.metaDataFilePath = newFilePath1 + "\\" + fileinfo.Name;

                }



            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListExport.DownloadLatestDocument", "Latest version:", "document path", e.Message, e.StackTrace);
            }

           // If building the paths threw, destinationFile is still empty and metaDataFilePath may
           // be unset. DownloadLatestVersion then fails on the Substring and logs the error.
           info.path = destinationFile;
            
            if (!_cts.Token.IsCancellationRequested)
            {                              
                await DownloadLatestVersion(info);
                // Set whenever the run was not cancelled, even if DownloadLatestVersion logged a
                // failure.
                fileinfo.isLatestVersionDownloaded = true;
            }

        }
        /// <summary>
        /// foldersitems
        /// </summary>
        /// <param name="serverRelativeUrl"></param>
        /// <param name="itemInfo"></param>
        /// <returns></returns>
        public async Task CreateFolderItemWithStatusUpdate(string serverRelativeUrl, EnumerateFileInfo itemInfo)
        {

            try
            {
                // Writes the latest-version row for a folder. It creates the export root when
                // long-path support is on and builds the folder's absolute URL from SiteURL and
                // its server-relative URL. It then fetches the folder item's version feed and
                // passes both to EnumerateMetadataForLatestVersion. Errors are logged.
                var serverrelativeURl = serverRelativeUrl.Replace(itemInfo.ListServerRelativeUrl, "").Trim('/').Replace("/", @"\");


                if (_settings.SupportLongPath)
                {
                    Native.Directory.CreateDirectory(itemInfo.path);
                }
                    
                var newPath = itemInfo.path + @"\" + serverrelativeURl;
                newPath = newPath.Trim();
                // As in DownloadLatestVersion, the server-relative URL replaces the path of
                // SiteURL.
                var Path = new Uri(new System.Uri(itemInfo.SiteURL), serverRelativeUrl).AbsoluteUri;

                var latestVersionMetadataDocument = await fetchMetadata(itemInfo);
                var latestVersionDocument = latestVersionMetadataDocument;
                itemInfo.SourcePath = Path;
                await EnumerateMetadataForLatestVersion(itemInfo, latestVersionDocument);
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.DownloadFile", "2.0.2.7", exception.Message);
            }
        }

        /// <summary>
        /// Download previous version.
        /// </summary>
        private async Task DownloadSingleVersion(EnumerateFileInfo fileinfo, VersionType fileType,
                       int filesizeforallversions)
        {

            // Prepares one historical version. The file name is the last segment of urlProperty,
            // and for Allversions the target is _VersionControl\<label>\<name> under the file's
            // folder. DownloadFile then adds the version's labelled SourcePath, which is copied
            // back into the parent entry's MetadataFileVersionCollection for
            // EnumerateMetadataForAllVersions.
            string trimmedFilename = fileinfo.urlProperty.Substring(fileinfo.urlProperty.LastIndexOf('/') + 1);


            EnumerateFileInfo versioninfo = new EnumerateFileInfo();
            versioninfo.Name = trimmedFilename;
            versioninfo.URL = fileinfo.URL;
            versioninfo.ListName = fileinfo.ListName;
            versioninfo.Splititemid = fileinfo.Splititemid;
            versioninfo.urlProperty = fileinfo.urlProperty;
            versioninfo.VersionHistory = fileinfo.VersionHistory;
            versioninfo.VersionLabel = fileinfo.VersionLabel;
            versioninfo.ListID = fileinfo.ListID;
            versioninfo.WebId = fileinfo.WebId;
            versioninfo.ListServerRelativeUrl = fileinfo.ListServerRelativeUrl;
            versioninfo.size = filesizeforallversions;
            versioninfo.serverRelativeURL = fileinfo.serverRelativeURL;
            versioninfo.LatestFileVersionLabel = fileinfo.LatestFileVersionLabel;
            versioninfo.xlsxFileWriter = fileinfo.xlsxFileWriter;
            versioninfo.csvFileWriter = fileinfo.csvFileWriter;
            versioninfo.TimeCreated = fileinfo.TimeCreated;
            versioninfo.TimeLastModified = fileinfo.TimeLastModified;
           if (fileType == VersionType.Allversions)
            {
                // Same folder computation as DownloadLatestDocument. The version label set in the
                // EnumerateFiles loop picks the subfolder.
                var serverRelativeUrl = fileinfo.serverRelativeURL.Replace(fileinfo.ListServerRelativeUrl, "").Trim('/');

                string parentFolder = "";

                if ((serverRelativeUrl != "") && serverRelativeUrl.Contains("/"))
                    parentFolder = serverRelativeUrl.Substring(0, serverRelativeUrl.LastIndexOf("/"));

                string destinationFile = "";
                string destinationpath = "";
                if (parentFolder != "")
                {
                    destinationpath = fileinfo.path + @"\" + parentFolder + @"\_VersionControl\" + fileinfo.VersionLabel;                  
                }
                else
                {
                    destinationpath = fileinfo.path + @"\_VersionControl" + @"\" + fileinfo.VersionLabel;
                }

                if (_settings.SupportLongPath)
                {
                    // As with the latest version, directories exist only under long-path support.
                    Native.Directory.CreateDirectory(destinationpath);
                }
                destinationFile = destinationpath + "\\" + versioninfo.Name;
                versioninfo.path = destinationFile;
            }

            bool isVersionContentNeedToBeDownloaded = false;
            // When fileType is not Allversions the path stays null. File.Exists returns false for
            // null, so the content is requested.
            if (!File.Exists(versioninfo.path))
            {
                isVersionContentNeedToBeDownloaded = true;
            }
            else
            {
                isVersionContentNeedToBeDownloaded = false;
            }

            await DownloadFile(versioninfo, isVersionContentNeedToBeDownloaded);
            // This is how labelled SourcePath entries reach the parent, whose all-versions rows
            // are built from them.
            fileinfo.MetadataFileVersionCollection.AddRange(versioninfo.MetadataFileVersionCollection);
        }

        private static IEnumerable<T> GetUserIdFromCollection<T>(IEnumerable<T> collection)
        {
            // Yields the elements at positions 0, 2, 4 and so on. After each yield the enumerator
            // is advanced once more, skipping the next element. An odd-length input still yields
            // its last element.
            using (var enumerator = collection.GetEnumerator())
            {
                while (enumerator.MoveNext())
                {
                    yield return enumerator.Current;
                    enumerator.MoveNext();
                }
            }
        }

        private FileStream CreateFile(string filePath)
        {
            FileStream fileStream = null;
            if (!_settings.SupportLongPath)         
                fileStream = System.IO.File.Create(filePath);
           
            return fileStream;
        }

        private string _foldername { get; set; }

        private string _serverRelatveurl { get; set; }

        private string _latestVersion { get; set; }
        public string _fileSize{ get; set; }

        private string _Urlproperty { get; set; }

        private string _versionLabel { get; set; }

        private string _guidforLatestVersion { get; set; }

        private string _guid { get; set; }

        private async Task DownloadFile(EnumerateFileInfo info, bool IsVersionContentNeedToBeDownloaded)
        {
              // Records the SourcePath of one version. A fresh GUID goes into both _guid and the
              // entry. When content is needed, the version URL built from the web URL and
              // urlProperty is requested. That URL, cut to its folder unless absolute export is
              // set, is added as a SourcePath entry labelled with the version. If a file already
              // exists at the target path, its timestamps are set from the version's times.
              string pathurl = string.Empty;            

            try
            {

                if (!_cts.Token.IsCancellationRequested)
                {
                    Guid guid = Guid.NewGuid();
                    // _guid is instance state overwritten on every call, so it always holds the
                    // most recent version's GUID.
                    this._guid = guid.ToString();
                    info.guid = this._guid;


                    var VersionsMetadatainfo = new EnumerateFileInfo();
                    VersionsMetadatainfo.URL = info.URL;
                    VersionsMetadatainfo.ListName = info.ListName;
                    VersionsMetadatainfo.Splititemid = info.Splititemid;              
                    VersionsMetadatainfo.guid = this._guid;
                    VersionsMetadatainfo.ListID = info.ListID;
                    VersionsMetadatainfo.path = info.path;

                    // urlProperty is relative to the web, so appending it to the web URL gives the
                    // version's absolute URL.
                    pathurl = info.URL + "/" + info.urlProperty;
                    if (IsVersionContentNeedToBeDownloaded)
                    {
                        

                        var client = new Uri(new Uri(info.URL), info.serverRelativeURL).AbsoluteUri;

                        SPClaimsContext.WaitIfThrottled();
                        using (HttpResponseMessage streamContent = await SPClaimsContext.CurrentContext.GetAsyncWithRetry(pathurl, HttpCompletionOption.ResponseHeadersRead, this.token))
                        {
                            if (!streamContent.IsSuccessStatusCode)
                            {
                                string reasonPhrase = streamContent.ReasonPhrase;
                            }
                        }
                    }
                    // For example, ".../Docs/A/f.txt" becomes ".../Docs/A".
                    if (!_settings.ExportFile.ExportAbsolute)
                    {
                        pathurl = pathurl.Substring(0, pathurl.LastIndexOf("/"));
                    }

                    FileMetadata fileMetadata = new FileMetadata();
                    fileMetadata._UIVersionLabel = info.VersionLabel;
                    fileMetadata._FieldName = "SourcePath";
                    fileMetadata._FieldValue = pathurl;
                    info.MetadataFileVersionCollection.Add(fileMetadata);
                    VersionsMetadatainfo.SiteURL = pathurl;
                    // Timestamps are applied only to a file that is already on disk.
                    if (File.Exists(info.path))
                    {
                        DateTime modifiedDate = DateTime.MinValue;
                        DateTime createdDate = DateTime.MinValue;
                        // TryParse yields UTC values, which match SetLastWriteTimeUtc and
                        // SetCreationTimeUtc.
                        if (TryParse(info.TimeLastModified, out modifiedDate))
                        {
                            File.SetLastWriteTimeUtc(info.path,modifiedDate);
                        }
                        if (TryParse(info.TimeCreated, out createdDate))
                        {
                            File.SetCreationTimeUtc(info.path, createdDate);
                        }
                    }



                }



            }

            catch (Exception ex)
            {


                ex.Message.Replace("\r\n", "").ToString();
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.DownloadFile", "2.0.2.9", ex.Message);
            }
        }


        


        private bool TryParse(string value, out DateTime result)
        {
            // Parses with the web's locale first and the current culture second, reading text
            // without a zone as UTC and returning a Utc-kind value. It returns false only when an
            // exception occurs, such as an unsupported locale ID, with result set to MinValue. If
            // both parses simply fail, it still returns true, with result at DateTime.MinValue.
            try
            {
                // Passing false for useUserOverride ignores the machine user's overrides of the
                // locale's formats.
                CultureInfo cultureinfo = new CultureInfo(SPClaimsContext.CurrentContext.Web.LocaleId, false);
                if (!DateTime.TryParse(value, cultureinfo, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out result))
                {
                    DateTime.TryParse(value, CultureInfo.CurrentCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out result);
                }
                return true;
            }
            catch (Exception exception)
            {
                result = DateTime.MinValue;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "ListMetadataCollatorModel.TryParse", "", exception.Message, exception.StackTrace);
                return false;
            }
        }

        
        public string _itemid { get; set; }

        private async Task<bool> CheckUniquePermission(string url,string listId,string listItemId)
        {
            // The result is stored on the entry as IsUnique. Any failure, including a response
            // without PrincipalId, is logged and returns false.
            try
            {
                SPClaimsContext.WaitIfThrottled();
                XPathDocument values = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(string.Format("{0}/_api/web/lists(guid'{1}')/GetItemById({2})/roleassignments", url, listId, listItemId));
                if (values != null)
                {
                    string itemId = values.CreateNavigator().SelectSingleNode("//d:PrincipalId", SPClaimsContext.DefaultNamespaces).Value;
                    if (itemId == listItemId)
                    {
                        return true;
                    }
                    return false;
                }
                return false;
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.CheckUniquePermission", "", exception.Message);
                return false;
            }
        }

        /// <summary>
        /// Retrieves the list items page by page and queues each folder or item for export.
        /// </summary>
        internal async Task RetrieveFileWithVersions(EnumerateFileInfo listInfo)
        {
            // Reads one page of list items from listInfo.URL and posts each entry to the
            // enumeration buffer as a folder or an item. It then follows the feed's next link by
            // recursing with the same listInfo, one level per page. Title, Modified and Created
            // are held across entries, so an entry missing one of them inherits the previous
            // entry's value. Cancellation stops the loop before the next entry or page.
            try
            {
                // Only when both the URL and the list name carry the %20-encoded form are they
                // rewritten with a literal space.
                if (listInfo.URL.Contains("Shared%20Documents") && listInfo.ListName.Contains("Shared%20Documents"))
                {
                    listInfo.URL = listInfo.URL.Replace("Shared%20Documents", "Shared Documents");
                    listInfo.ListName = listInfo.ListName.Replace("Shared%20Documents", "Shared Documents");
                    

                }
                XPathDocument document = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(listInfo.URL, this.token);
                if (document != null)
                {
                    XPathNavigator navigator = document.CreateNavigator();
                    XPathNavigator link = navigator.SelectSingleNode("//atom:link[@rel='next']", SPClaimsContext.DefaultNamespaces);
                    // Each atom entry's properties element describes one list item or folder.
                    XPathNodeIterator iterator = navigator.Select("//atom:entry/atom:content/m:properties", SPClaimsContext.DefaultNamespaces);
                    string folderName = "";

                    string _fsobjectType = "";

                    foreach (XPathNavigator item in iterator)//item properties
                    {
                      
                        try
                        {
                            if (_cts.Token.IsCancellationRequested)
                                return;

                            _fsobjectType = item.SelectSingleNode("d:FSObjType", SPClaimsContext.DefaultNamespaces).Value;
                            // _itemid is instance state, and each queued entry copies its current
                            // value as Splititemid.
                            _itemid = item.SelectSingleNode("d:Id", SPClaimsContext.DefaultNamespaces).Value;
                          
                            if (item.SelectSingleNode("d:Title", SPClaimsContext.DefaultNamespaces) != null)
                            {
                                folderName = item.SelectSingleNode("d:Title", SPClaimsContext.DefaultNamespaces).Value;
                            }
                           
                            if (item.SelectSingleNode("d:Modified", SPClaimsContext.DefaultNamespaces) != null)
                            {
                                string itemTimeLastModified = item.SelectSingleNode("d:Modified", SPClaimsContext.DefaultNamespaces).Value;
                                listInfo.TimeLastModified = itemTimeLastModified;
                            }

                            if (item.SelectSingleNode("d:Created", SPClaimsContext.DefaultNamespaces) != null)
                            {
                                string itemTimeCreated = item.SelectSingleNode("d:Created", SPClaimsContext.DefaultNamespaces).Value;
                                listInfo.TimeCreated = itemTimeCreated;
                            }
                        }
                        catch (Exception exception)
                        {
                            LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.RetrieveFileWithVersions", "Item properties", exception.Message, exception.StackTrace);
                        }
                      

                        // FSObjType "1" marks a folder. Any other value is treated as a file or
                        // list item.
                        if (_fsobjectType == "1")
                        {                            
                            var info = new EnumerateFileInfo();
                            info.SiteURL = listInfo.SiteURL;
                            // Folder entries get SiteURL in both URL and SiteURL, which
                            // DownloadFolder and CreateFolderItemWithStatusUpdate rely on. Item
                            // entries only get URL.
                            info.URL = listInfo.SiteURL;
                            info.ListName = listInfo.ListName;
                            info.Name = folderName;
                            info.Splititemid = _itemid;
                            info.ListID = listInfo.ListID;
                            info.WebId = listInfo.WebId;
                            info.path = listInfo.path;
                            info.ListServerRelativeUrl = listInfo.ListServerRelativeUrl;                         
                            info.originalMetadataPath = listInfo.originalMetadataPath;
                            info.fields = listInfo.fields;
                            info.TimeCreated = listInfo.TimeCreated;
                            info.TimeLastModified = listInfo.TimeLastModified;
                            info.xlsxFileWriter = listInfo.xlsxFileWriter;
                            info.csvFileWriter = listInfo.csvFileWriter;
                            info.IsFolder = true;
                            var e = info;
                            // Folders check unique permissions here; files do so later in
                            // EnumerateFiles.
                            bool flag = await CheckUniquePermission(info.SiteURL,info.ListID, info.Splititemid);
                            e.IsUnique = flag;
                          
                            // SendAsync waits while the bounded buffer is full, so paging pauses
                            // until ExportFileOrFolder catches up.
                            await _ListItemEnumerationBufferBlock.SendAsync(info).ConfigureAwait(continueOnCapturedContext: false);
                        }
                        else
                        {
                            var info = new EnumerateFileInfo();
                            info.URL = listInfo.SiteURL;
                            info.ListName = listInfo.ListName;
                            info.Name = folderName;
                            info.Splititemid = _itemid;
                            info.ListID = listInfo.ListID;
                            info.WebId = listInfo.WebId;
                            info.path = listInfo.path;
                            info.ListServerRelativeUrl = listInfo.ListServerRelativeUrl;                          
                            info.originalMetadataPath = listInfo.originalMetadataPath;
                            info.fields = listInfo.fields;
                            info.TimeCreated = listInfo.TimeCreated;
                            info.TimeLastModified = listInfo.TimeLastModified;
                            info.xlsxFileWriter = listInfo.xlsxFileWriter;
                            info.csvFileWriter = listInfo.csvFileWriter;
                            info.IsFolder = false;                                             
                            await _ListItemEnumerationBufferBlock.SendAsync(info).ConfigureAwait(continueOnCapturedContext: false);
                        }
                    }
                    // The href of the next link, or empty on the last page, which ends the
                    // recursion.
                    listInfo.URL = link != null ? link.GetAttribute("href", SPClaimsContext.DefaultNamespaces.DefaultNamespace) : "";
                    if (listInfo.URL != "")
                    {
                        if (_cts.Token.IsCancellationRequested)
                            return;
                        await RetrieveFileWithVersions(listInfo);
                    }
                   
                        // Set at every page level once that page and all later pages have been
                        // queued.
                        listInfo.CanListDeleteorReadOnly = true;
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.RetrieveFileWithVersions", "ListMetadataCollatorModel.xml properties", exception.Message, exception.StackTrace);
            }
        }

        /// <summary>
        /// Load users and groups.
        /// </summary>
        internal async Task LoadUsersAndGroupAsync()
        {
            try
            {                
                // Rebuilds userinfo from the site's user information list through ListData.svc,
                // page by page, following next links until none is left. A failed page, including
                // a null response, ends loading but keeps the users already read.
                userinfo = new Dictionary<string,int>();
                // The trailing '/' is trimmed from the web's server-relative URL so the path does
                // not get a double slash.
                string str = SPClaimsContext.CurrentContext.Web.ServerRelativeUrl.TrimEnd(new char[] { '/' }) + "/_vti_bin/ListData.svc/UserInformationList";
                do
                {                   
                    XPathDocument pathDocument = await SPClaimsContext.CurrentContext.GetDocumentAsyncWithRetry(str);
                    XPathNavigator navigator = pathDocument.CreateNavigator();
                    LoadPrincipals(pathDocument);
                    XPathNavigator nextLink = navigator.SelectSingleNode("//atom:link[@rel='next']", SPClaimsContext.DefaultNamespaces);
                    // A missing next link sets str to null, which ends the loop.
                    str = nextLink != null ? nextLink.GetAttribute("href", SPClaimsContext.DefaultNamespaces.DefaultNamespace) : null;
                }
                while (!string.IsNullOrWhiteSpace(str));
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.LoadUsersAndGroupAsync", "", ex.Message);
            }
        }

        private void LoadPrincipals(XPathDocument document)
        {
            try
            {
                foreach (XPathNavigator navigator in document.CreateNavigator().Select("//atom:entry/atom:content/m:properties", SPClaimsContext.DefaultNamespaces))
                {
                    AddPrincipal(navigator);
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "ListMetadataCollatorModel.LoadPrincipals", "", exception.Message);
            }
        }



        private void AddPrincipal(XPathNavigator properties)
        {
            try
            {
                // ListData.svc publishes the user's title (display name) as Name; its Title is the job title.
                string _siteUserInfoTitle = properties.SelectSingleNode("d:Name", SPClaimsContext.DefaultNamespaces).Value;               
                // int.Parse throws on a missing or non-numeric ID, and the catch skips that user.
                int _id = int.Parse(properties.SelectSingleNode("d:Id", SPClaimsContext.DefaultNamespaces).Value);
                // Only the first ID seen for a display name is kept. A second user with the same
                // name cannot be found by ID later, so that user resolves to a null name.
                if ((from p in userinfo where p.Key == _siteUserInfoTitle select p).Count() == 0)
                {
                  
                    userinfo.Add(_siteUserInfoTitle,_id);
                }

            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "ListMetadataCollatorModel.AddPrincipal", "", exception.Message);
            }
        }

        internal async Task ExportMetadata(EnumerateFileInfo info)
        {
            // Entry point of a run. It creates the output file at
            // MetadatafilePath\FileName.<FileType> and writes the header from the list's internal
            // and display field names. The writer is attached to info, so each queued child and
            // the writing block can reach it. After it returns, Completion must still be awaited
            // to drain the pipeline and close the file.
            if (_settings.MetadataFile.FileType == FileTypeOption.XLSX)
            {
                _xlsxMetadataExtractor = new XlsxMetadataExtractor();

                var path = Path.Combine(_settings.ExportFile.MetadatafilePath, _settings.MetadataFile.FileName);
                // The extension is the enum name, so FileName "report" becomes "report.XLSX".
                this._xlsxMetadataExtractor._fileName = path + "." + _settings.MetadataFile.FileType;
                this._xlsxMetadataExtractor.CreateDocument();

                // The writer receives the list name, the extractor and both sets of field names,
                // and then creates the sheet and its header row in that order.
                this._xlsxFileWriter = new XlsxFileWriter(info.ListName, this._xlsxMetadataExtractor, info.fields, info.DisplayFields);
                this._xlsxFileWriter.CreateNewWorkSheetPartForLibrary();
                this._xlsxFileWriter.WriteColumnsInSheet();
                info.xlsxFileWriter = this._xlsxFileWriter;
            }
            else
            {

                _csvMetadataExtractor = new CsvMetadataExtractor();
                var csvpath = Path.Combine(_settings.ExportFile.MetadatafilePath, _settings.MetadataFile.FileName);
                this._csvMetadataExtractor._fileName = csvpath + "." + _settings.MetadataFile.FileType;
                this._csvFileWriter = new CsvFileWriter(info.ListName, this._csvMetadataExtractor, info.fields, info.DisplayFields, _csvMetadataExtractor._fileName);
                // The CSV writer creates its file after construction, while on the XLSX side the
                // extractor creates the document before the writer exists.
                this._csvFileWriter.CreateDocument(_csvMetadataExtractor._fileName, info.fields, info.DisplayFields);
                this._csvFileWriter.WriteColumnsInSheet();
                info.csvFileWriter = this._csvFileWriter;
            }
            
            // Users are loaded before any entry is queued, so the user-valued lookup columns of
            // version rows find names in userinfo.
            await this.LoadUsersAndGroupAsync();
            await this.RetrieveFileWithVersions(info);

        }


        internal async Task Completion()
        {

            // Completes the stages in pipeline order. The enumeration buffer goes first, and the
            // wait covers its action block, because those actions still send rows. Completing the
            // writing buffer earlier would make their later SendAsync calls be declined.
            if (this._ListItemEnumerationBufferBlock != null)
            {
                this._ListItemEnumerationBufferBlock.Complete();
                await Task.WhenAll(this._ListItemEnumerationBufferBlock.Completion, this._ListItemEnumerationActionBlock.Completion).ConfigureAwait(continueOnCapturedContext: false);
            }
            if (this._writeMetadataIntoExcelBufferBlock != null)
            {
                this._writeMetadataIntoExcelBufferBlock.Complete();
                // The writing action has flushed every row once this wait returns, so the writers
                // can be closed safely afterwards.
                await Task.WhenAll(this._writeMetadataIntoExcelBufferBlock.Completion, this._writeMetadataIntoExcelActionBlock.Completion).ConfigureAwait(continueOnCapturedContext: false);
            }

            // Only the writer created for the chosen format is non-null, so at most one of these
            // closes runs.
            if (_xlsxFileWriter != null)
                _xlsxFileWriter.CloseWriter();
            if (_csvFileWriter!=null)
            {
                _csvFileWriter.Closewriter();
            }
           

        }
    }
}
