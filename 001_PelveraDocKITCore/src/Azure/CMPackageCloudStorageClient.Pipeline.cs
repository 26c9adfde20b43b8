using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Threading;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using Microsoft.WindowsAzure.Storage.Blob;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;
using CamlQuery = Microsoft.SharePoint.Client.CamlQuery;
using ListItem = Microsoft.SharePoint.Client.ListItem;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>
    /// The package pipeline of a client: a source handler walks a source and sends one manifest
    /// record an entry to the package generator, which schedules the files' content on the file
    /// uploader and keeps the package's manifest objects; the blob container then uploads the
    /// package files. The client itself keeps the records (state, audit, hotspots).
    /// </summary>
    public partial class CMPackageCloudStorageClient
    {
        internal CMPackageGenerator generator;
        internal CMPackageFileUploader _fileUploader;
        /// <summary>The project's column mapping: which target column takes which metadata file column or default value.</summary>
        internal List<ColumnSettings> _mappingColumns = new List<ColumnSettings>();
        private MetadataFile _metadataFile;

        /// <summary>The client keeps the package's records.</summary>
        internal CMPackageCloudStorageClient _recordKeeper => this;

        /// <summary>The job's correlation id under which the console logs its messages.</summary>
        internal Guid ConsoleCancellationTokenSource => _correlationId;

        /// <summary>True when the item breaks a rule of the validator's type, so a hotspot is recorded for it.</summary>
        internal Task<bool> ValidationService(CMPackageGenerator packageGenerator, FileSystemInfoCache info)
        {
            var entity = _entities.FirstOrDefault(e => info.FullName.StartsWith(e.SourcePath.TrimEnd('\\', '/'), StringComparison.OrdinalIgnoreCase));
            return Task.FromResult(entity != null && !Passes(entity, info.FullName, info.Name));
        }

        internal Task NotifyAudit(CMPackageGenerator packageGenerator, bool passed)
        {
            if (!passed && packageGenerator.IsDirectory)
                Interlocked.Increment(ref _statistics._totalFoldersManifestFailed);
            else if (!passed)
                Interlocked.Increment(ref _statistics._totalFilesManifestFailed);
            StatisticsReporter?.Report(_statistics);
            return Task.CompletedTask;
        }

        internal Task CreateHotspotAsync(string origin, string path) => _replicatorAudit.WriteAsync("Hotspots.csv", origin, ValidatorType, path);

        internal Task<CMPackageGenerator> AddOrUpdateHotSpotAsync() => Task.FromResult(generator);

        /// <summary>The metadata file's row whose File Path names the item; none without a metadata file.</summary>
        internal DataRow GetMetadataRow(FileSystemInfoCache info, string sourcePath) => _metadataFile?.GetMetadataRow(info.FullName);

        /// <summary>
        /// Reads the project's column mapping and its metadata file (a CSV file, or the named sheet
        /// of a workbook), whose rows the package's items take their column values from.
        /// </summary>
        private async Task LoadMetadataAsync()
        {
            if (File.Exists(_project.ColumnMappingFile))
                _mappingColumns = (await ColumnMappingSettings.LoadAsync(_project.ColumnMappingFile).ConfigureAwait(false))?.FolderMetadataColumns ?? _mappingColumns;
            string path = _project.MetadataFile.FilePath;
            if (string.IsNullOrWhiteSpace(path) || !File.Exists(path))
                return;
            var file = new MetadataFile(path, _project.MetadataFile.SheetName);
            if (await file.MountAsync().ConfigureAwait(false))
                _metadataFile = file;
        }

        /// <summary>
        /// The target list that holds a target path, its columns mapped as the project says; read
        /// once a list. None without a target site.
        /// </summary>
        internal async Task<SPListCache> GetTargetListCacheAsync(string targetPath)
        {
            if (_context == null)
                return null;
            Guid id;
            string webUrl;
            using (var ctx = _context.CreateClientContext(_context.BaseAddress.ToString()))
            {
                var list = ctx.Web.GetList(Uri.UnescapeDataString(new Uri(targetPath.Trim()).AbsolutePath));
                var web = list.ParentWeb;
                ctx.Load(list);
                ctx.Load(web);
                await ctx.ExecuteQueryAsync().ConfigureAwait(false);
                id = list.Id;
                webUrl = web.Url;
            }

            if (_allListsCache.TryGetValue(id, out var cache))
                return cache;
            var parentWeb = new SPWebCache(_context, new Uri(webUrl));
            await parentWeb.MountAsync().ConfigureAwait(false);
            cache = new SPListCache(_context, parentWeb, id);
            await cache.MountAsync().ConfigureAwait(false);
            cache.MapColumns(_mappingColumns, _project);
            return _allListsCache.GetOrAdd(id, cache);
        }

        /// <summary>
        /// The column values of an item: each mapped column takes its metadata file column from the
        /// item's row, or else the mapping's default value; the metadata interpreter reads each value
        /// for its column, and a value it finds invalid is logged and left out.
        /// </summary>
        private SPField[] GetFieldValues(CMPackageCloudUploadManifestRecord record)
        {
            var row = record.MetadataRow as DataRow;
            var mapped = record.DestinationListCache?.MappedColumns;
            if (mapped == null)
                return new SPField[0];
            var fields = new List<SPField>();
            var interpreter = new SPMetadataInterpreter(_context, record.DestinationListCache, record.SourceItem, _project, null, null, this);
            foreach (var column in mapped)
            {
                string value = column.Value.SourceType == MetadataSourceType.MetadataFile && row != null && row.Table.Columns.Contains(column.Value.SourceName)
                    ? Convert.ToString(row[column.Value.SourceName]) : null;
                if (string.IsNullOrEmpty(value))
                    value = column.Value.DefaultValue;
                if (string.IsNullOrEmpty(value))
                    continue;
                var result = interpreter.GetResultAsync(column.Key, value).GetAwaiter().GetResult();
                if (result.Status == SPMetadataStatus.Valid || result.Status == SPMetadataStatus.Warning)
                    fields.AddRange(result.Fields.Where(f => !string.IsNullOrEmpty(f.Value)));
                else
                    LogService.ActiveLogWriter.WriteWarning(_correlationId, nameof(CMPackageGenerator), nameof(GetFieldValues), record.SourceItem.FullName, result.Message);
            }
            return fields.ToArray();
        }

        /// <summary>A target URL below the target web as the package's manifest names it.</summary>
        internal string RelativeToWeb(string url)
        {
            var web = _context?.BaseAddress?.ToString().TrimEnd('/');
            return web != null && url.StartsWith(web + "/", StringComparison.OrdinalIgnoreCase) ? Uri.UnescapeDataString(url.Substring(web.Length + 1)) : url;
        }

        public enum CMPackageGeneratorState
        {
            Processing,
            Completed,
            Faulted
        }

        public enum CMPackageInitiatorType
        {
            PackageGenerator,
            Uploader
        }

        /// <summary>One source entry on its way into the package.</summary>
        public sealed class CMPackageCloudUploadManifestRecord
        {
            public string ManifestedItemId { get; set; }
            public int SourceIndex { get; set; }
            public string SourcePath { get; set; }
            public NameLiteral SourceNameLiteral { get; set; }
            public bool IsDirectory { get; set; }
            public string DestinationFolderPath { get; set; }
            public SPListCache DestinationListCache { get; set; }
            public object MetadataRow { get; set; }
            public List<ColumnSettings> MetadataMappedColumns { get; set; }
            public SourceItemInfo SourceItem { get; set; }
            public long Size { get; set; }
            public CMPackageInitiatorType InitiatorType { get; set; }
        }

        /// <summary>One file for the uploader.</summary>
        public sealed class CMPackageFileUploadItem
        {
            public int SourceIndex { get; set; }
            public string SourceFilePath { get; set; }
            public long Size { get; set; }
            public CMPackageCloudUploadProgressReport ProgressReport { get; set; }
        }

        /// <summary>Where a handler sends the entries of one batch entity.</summary>
        public abstract class MigrationSourceHandler
        {
            protected readonly CMPackageCloudStorageClient _client;
            protected readonly CMPackageCloudImportEntity entity;
            protected SPListCache targetListCache;

            protected MigrationSourceHandler(CMPackageCloudStorageClient client, CMPackageCloudImportEntity entity)
            {
                _client = client;
                this.entity = entity;
            }

            public abstract Task HandleAsync();

            /// <summary>
            /// A file goes only while the run's data allowance (opened by the job runner) lasts;
            /// past it the run ends at the limit.
            /// </summary>
            protected bool IsAllowanceUsedUp(bool isDirectory, string path)
            {
                var allowance = EvalRestrictor.Statistics;
                if (isDirectory || allowance == null || allowance.CanProceed)
                    return false;
                _client._evalLimitReached = _client._statistics._isEvalLimitReached = true;
                LogService.ActiveLogWriter.WriteWarning(_client._correlationId, GetType().Name, nameof(HandleAsync), path);
                return true;
            }
        }

        public sealed partial class FileSystemSourceHandler
        {
            public FileSystemSourceHandler(CMPackageCloudStorageClient client, CMPackageCloudImportEntity entity) : base(client, entity)
            {
            }

            /// <summary>
            /// Walks the entity's file or folder as the project's folder options say: the folder's
            /// own name leads the paths when the top level folder is created; system entries stay
            /// behind.
            /// </summary>
            public override async Task HandleAsync()
            {
                var root = new FileSystemInfoCache(entity.SourcePath.TrimEnd('\\', '/'), FileAttributes.Normal);
                targetListCache = await _client.GetTargetListCacheAsync(entity.TargetPath);
                var options = _client._project.FolderOptions;
                if (!root.IsDirectory)
                {
                    await SendAsync(root, string.Empty);
                    return;
                }

                string relative = string.Empty;
                if (options.CreateTopLevelFolder)
                {
                    await SendAsync(root, string.Empty);
                    relative = root.Name;
                }

                await TraverseAsync(root.FullName, relative, options.TraversalOption);
            }

            private async Task TraverseAsync(string path, string relative, FolderTraversalOption option)
            {
                if (option == FolderTraversalOption.None)
                    return;
                if (option != FolderTraversalOption.FoldersOnly)
                {
                    foreach (var file in NativeDirectoryHelper.EnumerateFiles(path, Strings.AllFilesSearchPattern))
                        if (_client.CanProceed && !FileSystemHelper.IsSystemFile(file))
                            await SendAsync(file, relative);
                }

                if (option == FolderTraversalOption.TopLevelFilesOnly)
                    return;
                foreach (var folder in NativeDirectoryHelper.EnumerateDirectories(path, Strings.AllFilesSearchPattern))
                {
                    if (!_client.CanProceed || FileSystemHelper.IsSystemFile(folder))
                        continue;
                    Interlocked.Increment(ref _client._statistics._totalFolders);
                    if (option != FolderTraversalOption.FilesOnly)
                        await SendAsync(folder, relative);
                    await TraverseAsync(folder.FullName, relative.Length == 0 ? folder.Name : relative + Strings.PathSeparator + folder.Name, option);
                }
            }

            private async Task SendAsync(FileSystemInfoCache info, string relative)
            {
                if (IsAllowanceUsedUp(info.IsDirectory, info.FullName))
                    return;

                try
                {
                    await ProcessDirectory(info, relative);
                }
                catch (Exception ex)
                {
                    Interlocked.Increment(ref _client._statistics._totalErrors);
                    LogService.ActiveLogWriter.WriteError(_client._correlationId, nameof(FileSystemSourceHandler), nameof(ProcessDirectory), info.FullName, ex.Message);
                }
            }
        }

        /// <summary>
        /// Walks a source SharePoint library, the entity's source being the address of the library or
        /// of one of its folders: its folders and files go below the entity's target with the paths
        /// they have below the source, each file's content first downloaded into the job's document
        /// set folder; the items keep their source ids and times.
        /// </summary>
        public sealed class SharePointSourceHandler : MigrationSourceHandler
        {
            public SharePointSourceHandler(CMPackageCloudStorageClient client, CMPackageCloudImportEntity entity) : base(client, entity)
            {
            }

            /// <summary>The source item type of a web entity in the batch file.</summary>
            internal const string WebSourceItemType = "1";

            /// <summary>The web a list's address lies in: the address without the list's folder and a Lists folder above it.</summary>
            internal static string ParentWebUrl(string listUrl)
            {
                string web = listUrl.TrimEnd('/');
                web = web.Substring(0, web.LastIndexOf('/'));
                return web.EndsWith("/Lists", StringComparison.OrdinalIgnoreCase) ? web.Substring(0, web.Length - "/Lists".Length) : web;
            }

            /// <summary>The source item type of a list entity in the batch file.</summary>
            internal const string ListSourceItemType = "2";

            /// <summary>The source library as the source's list reads give it; null when they cannot read it.</summary>
            private Pelvera.DocKIT.Utilities.ISPListInfo sourceList;

            /// <summary>
            /// The library's items are read through the source's client object model: the lists web
            /// service that the source context's own list reads use has its address in the hidden
            /// strings (hx).
            /// </summary>
            public override async Task HandleAsync()
            {
                var source = _client._sourceContext;
                // A web entity (source item type 1, as the job's history pages write it) brings
                // the source web's structure below the target through the site replicator.
                if (entity.SourceItemType == WebSourceItemType)
                {
                    var web = await source.GetWebAsync(entity.SourcePath).ConfigureAwait(false);
                    await new SPOnlineSiteReplicator(_client).ReplicateWebToWebApps(web, entity.TargetPath, entity).ConfigureAwait(false);
                    return;
                }

                string path = ServerRelative(entity.SourcePath);
                var items = new List<ListItem>();
                using (var ctx = source.CreateClientContextAsync(source.Web.Url))
                {
                    var list = ctx.Web.GetList(path);
                    var found = list.GetItems(new CamlQuery { ViewXml = "<View Scope=\"RecursiveAll\"></View>" });
                    ctx.Load(list, l => l.Id);
                    ctx.Load(found);
                    await ctx.ExecuteQueryAsync().ConfigureAwait(false);
                    items.AddRange(found);
                    sourceList = await source.Web.GetListAsync(list.Id.ToString()).ConfigureAwait(false);
                }
                // A list entity's target list is found or created, with its columns and views,
                // by the list replicator before its items are sent into it.
                if (entity.SourceItemType == ListSourceItemType && sourceList != null)
                {
                    var targetWeb = new SPWebCache(_client._context, new Uri(ParentWebUrl(entity.TargetPath)));
                    await targetWeb.MountAsync().ConfigureAwait(false);
                    await new SPOnlineListReplicator(_client, targetWeb, entity.SourcePath, sourceList, null, null, null) { _entityResult = entity }.MirrorSchema(sourceList, entity.TargetPath).ConfigureAwait(false);
                }
                targetListCache = await _client.GetTargetListCacheAsync(entity.TargetPath);

                string local = Path.Combine(_client._project.TimestampDocumentSetFolder, entity.SourceIndex.ToString());
                foreach (var item in items.Where(i => IsBelow((string)i["FileRef"], path)).OrderBy(i => (string)i["FileRef"], StringComparer.Ordinal))
                {
                    if (!_client.CanProceed)
                        return;
                    string url = (string)item["FileRef"];
                    if (IsAllowanceUsedUp(Convert.ToInt32(item["FSObjType"]) == 1, url))
                        continue;
                    string relative = url.Substring(path.Length + 1);
                    try
                    {
                        await SendAsync(source, item, url, relative, Path.Combine(local, relative.Replace('/', Path.DirectorySeparatorChar)));
                    }
                    catch (Exception ex)
                    {
                        Interlocked.Increment(ref _client._statistics._totalErrors);
                        LogService.ActiveLogWriter.WriteError(_client._correlationId, nameof(SharePointSourceHandler), nameof(HandleAsync), url, ex.Message);
                    }
                }
            }

            private async Task SendAsync(Pelvera.DocKIT.Utilities.SPClaimsContext source, ListItem item, string url, string relative, string localPath)
            {
                bool folder = Convert.ToInt32(item["FSObjType"]) == 1;
                if (folder)
                {
                    Directory.CreateDirectory(localPath);
                    Interlocked.Increment(ref _client._statistics._totalFolders);
                }
                else
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(localPath));
                    using (var stream = new MemoryStream())
                    {
                        if (!source.DownloadDocument(source.Web.Url, url, false, string.Empty, true, stream))
                            throw new IOException(url);
                        File.WriteAllBytes(localPath, stream.ToArray());
                    }
                }

                var info = new FileSystemInfoCache(localPath, folder ? FileAttributes.Directory : FileAttributes.Normal);
                int slash = relative.LastIndexOf('/');
                string destination = entity.TargetPath.Trim() + (slash > 0 ? string.Format(Resources.DestinationPathRelativeFormat, relative.Substring(0, slash)) : string.Empty);
                var record = new CMPackageCloudUploadManifestRecord
                {
                    ManifestedItemId = Guid.NewGuid().ToString(),
                    SourceIndex = entity.SourceIndex,
                    SourcePath = entity.SourcePath,
                    SourceNameLiteral = info.NameLiteral,
                    IsDirectory = folder,
                    DestinationFolderPath = destination,
                    DestinationListCache = targetListCache,
                    MetadataRow = _client.GetMetadataRow(info, entity.SourcePath),
                    MetadataMappedColumns = _client._mappingColumns,
                    SourceItem = new SourceItemInfo(info) { Id = item.Id, Created = (DateTime)item["Created"], Modified = (DateTime)item["Modified"], ContainingList = sourceList },
                    Size = info.Length,
                    InitiatorType = CMPackageInitiatorType.PackageGenerator
                };
                if (await _client.generator.SendAsync(record).ConfigureAwait(false))
                    Interlocked.Increment(ref _client.itemsCount);
                else
                    LogService.ActiveLogWriter.WriteWarning(_client._correlationId, nameof(SharePointSourceHandler), nameof(HandleAsync), url, Resources.StatusObjectExists);
            }

            /// <summary>An address's server-relative path, unescaped and without a trailing slash.</summary>
            private static string ServerRelative(string url)
            {
                string path = Uri.TryCreate(url, UriKind.Absolute, out var uri) ? uri.AbsolutePath : url;
                return "/" + Uri.UnescapeDataString(path).Trim('/');
            }

            private static bool IsBelow(string path, string root) => string.Equals(path, root, StringComparison.OrdinalIgnoreCase) || path.StartsWith(root.TrimEnd('/') + "/", StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Makes the package: a folder becomes a folder object, a file a file object whose content
        /// is scheduled on the uploader under a blob of the entity's index.
        /// </summary>
        internal sealed class CMPackageGenerator
        {
            private readonly CMPackageCloudStorageClient _client;
            private readonly List<SPGenericObject> _objects = new List<SPGenericObject>();

            public CMPackageGenerator(CMPackageCloudStorageClient client)
            {
                _client = client;
            }

            public CMPackageGeneratorState State { get; set; }

            /// <summary>Whether the record last sent was a folder.</summary>
            public bool IsDirectory { get; private set; }

            public IList<SPGenericObject> Objects => _objects;

            public async Task<bool> SendAsync(CMPackageCloudUploadManifestRecord record)
            {
                if (State != CMPackageGeneratorState.Processing)
                    return false;
                IsDirectory = record.IsDirectory;
                string target = record.DestinationFolderPath.TrimEnd('/') + "/" + record.SourceNameLiteral.NewName;
                string url = _client.RelativeToWeb(target);
                await _client.RegisterAsync(record, target).ConfigureAwait(false);
                var item = record.SourceItem;
                if (record.IsDirectory)
                {
                    _objects.Add(new SPGenericObject
                    {
                        Id = record.ManifestedItemId, ObjectType = SPObjectType.SPFolder, ObjectTypeSpecified = true, Url = url,
                        Item = new SPFolder { Id = record.ManifestedItemId, Url = url, Name = record.SourceNameLiteral.NewName, TimeCreated = item.Created.ToUniversalTime(), TimeCreatedSpecified = true, TimeLastModified = item.Modified.ToUniversalTime().ToString("s"), TimeLastModifiedSpecified = true }
                    });
                    AddListItem(record, url, ListItemDocType.Folder);
                    Interlocked.Increment(ref _client._statistics._totalFoldersProcessed);
                    return true;
                }

                var entityTarget = _client._entities.FirstOrDefault(e => e.SourceIndex == record.SourceIndex)?.TargetPath.Trim() ?? string.Empty;
                var blobName = record.SourceIndex + "/" + target.Substring(Math.Min(entityTarget.Length, target.Length)).TrimStart('/');
                var report = new CMPackageCloudUploadProgressReport
                {
                    SourceIndex = record.SourceIndex + 1,
                    ContainerIndex = _client.StorageInformation.JobIndex,
                    UniqueID = Guid.Parse(record.ManifestedItemId),
                    ProjectName = _client._project.Name,
                    Path = item.FullName,
                    Size = record.Size,
                    ObjectType = FileSystemObjectType.File,
                    BlobName = blobName,
                    TargetPath = target,
                    UploadState = CMPackageCloudUploadState.Scheduled,
                    UploadFileType = CMPackageUploadFileType.Content,
                };
                Interlocked.Increment(ref _client._statistics._totalFiles);
                Interlocked.Add(ref _client._statistics._totalSize, record.Size);
                if (!await _client._fileUploader.SendAsync(new CMPackageFileUploadItem { SourceIndex = record.SourceIndex, SourceFilePath = item.FullName, Size = record.Size, ProgressReport = report }))
                    return false;

                _objects.Add(new SPGenericObject
                {
                    Id = record.ManifestedItemId, ObjectType = SPObjectType.SPFile, ObjectTypeSpecified = true, Url = url,
                    Item = new SPFile { Name = record.SourceNameLiteral.NewName, Url = url, FileValue = blobName, TimeCreated = item.Created.ToUniversalTime().ToString("s"), TimeCreatedSpecified = true, TimeLastModified = item.Modified.ToUniversalTime().ToString("s"), TimeLastModifiedSpecified = true }
                });
                AddListItem(record, url, ListItemDocType.File);
                return true;
            }

            /// <summary>The list item of a file or folder, with the column values its mapping gives it; none when it gets no values.</summary>
            private void AddListItem(CMPackageCloudUploadManifestRecord record, string url, ListItemDocType type)
            {
                var fields = _client.GetFieldValues(record);
                if (fields.Length == 0)
                    return;
                string id = Guid.NewGuid().ToString();
                _objects.Add(new SPGenericObject
                {
                    Id = id, ObjectType = SPObjectType.SPListItem, ObjectTypeSpecified = true, Url = url,
                    Item = new SPListItem { Id = id, Name = record.SourceNameLiteral.NewName, FileUrl = url, DocType = type, ParentListId = record.DestinationListCache.ID.ToString(), Fields = new SPFieldCollection { Field = fields } }
                });
            }
        }

        /// <summary>
        /// Uploads scheduled files, a few at once, into the content container (package files into
        /// the manifest container); with the package's key each blob goes AES-256-CBC encrypted,
        /// its IV in the blob's metadata. A blob already scheduled is declined.
        /// </summary>
        internal sealed class CMPackageFileUploader
        {
            private readonly CMPackageCloudStorageClient _client;
            private readonly CloudBlobContainer _content;
            private readonly CloudBlobContainer _manifest;
            private readonly HashSet<string> _scheduled = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            private readonly ActionBlock<CMPackageFileUploadItem> _block;

            public CMPackageFileUploader(CMPackageCloudStorageClient client, CloudBlobContainer content, CloudBlobContainer manifest)
            {
                _client = client;
                _content = content;
                _manifest = manifest;
                _block = new ActionBlock<CMPackageFileUploadItem>(UploadAsync, new ExecutionDataflowBlockOptions { MaxDegreeOfParallelism = 4, CancellationToken = client.Token });
            }

            public Task<bool> SendAsync(CMPackageFileUploadItem item)
            {
                lock (_scheduled)
                {
                    if (!_scheduled.Add(item.ProgressReport.UploadFileType + "/" + item.ProgressReport.BlobName))
                        return Task.FromResult(false);
                }

                return _block.SendAsync(item);
            }

            public Task CompleteAsync()
            {
                _block.Complete();
                return _block.Completion;
            }

            private async Task UploadAsync(CMPackageFileUploadItem item)
            {
                var report = item.ProgressReport;
                var statistics = _client._statistics;
                bool content = report.UploadFileType == CMPackageUploadFileType.Content;
                report.UploadState = CMPackageCloudUploadState.InProgress;
                try
                {
                    var blob = (content ? _content : _manifest).GetBlockBlobReference(report.BlobName);
                    var bytes = File.ReadAllBytes(item.SourceFilePath);
                    var key = _client.StorageInformation.EncryptionKey;
                    if (key != null)
                    {
                        using (var aes = Aes.Create())
                        {
                            aes.Key = key;
                            aes.GenerateIV();
                            blob.Metadata["IV"] = Convert.ToBase64String(aes.IV);
                            using (var encryptor = aes.CreateEncryptor())
                                bytes = encryptor.TransformFinalBlock(bytes, 0, bytes.Length);
                        }
                    }

                    await blob.UploadFromByteArrayAsync(bytes, 0, bytes.Length, null, null, null, _client.Token).ConfigureAwait(false);
                    report.BlobUrl = blob.Uri.ToString();
                    report.UploadState = CMPackageCloudUploadState.Completed;
                    report.PercentageCompleted = 100;
                    report.ActionResult = 1;
                    if (content)
                    {
                        Interlocked.Increment(ref statistics._totalFilesUploaded);
                        Interlocked.Add(ref statistics._totalBytesUploaded, item.Size);
                        Interlocked.Add(ref _client.totalBytesUploaded, item.Size);
                        EvalRestrictor.Statistics?.UpdateBytesConsumed(item.Size);
                        EvalRestrictor.Statistics?.UpdateFileProcessed();
                    }
                }
                catch (Exception ex) when (!(ex is OperationCanceledException))
                {
                    report.UploadState = CMPackageCloudUploadState.Faulted;
                    report.Remarks = ex.Message;
                    Interlocked.Increment(ref statistics._totalErrors);
                    if (content)
                        Interlocked.Increment(ref statistics._totalFilesUploadFailed);
                    LogService.ActiveLogWriter.WriteError(_client._correlationId, nameof(CMPackageFileUploader), nameof(UploadAsync), item.SourceFilePath, ex.Message);
                }

                if (!content)
                    return;
                await _client._replicatorAudit.WriteActivityAsync(report).ConfigureAwait(false);
                Interlocked.Increment(ref statistics._totalFilesProcessed);
                Interlocked.Increment(ref _client.itemsCount);
                _client.ProgressReporter?.Report(report);
                _client.StatisticsReporter?.Report(statistics);
            }
        }

        public sealed partial class CMPackageCloudBlobContainer
        {
            private readonly CMPackageCloudStorageClient _client;
            private CloudBlobDirectory targetLocation;

            public CMPackageCloudBlobContainer(CMPackageCloudStorageClient client, CloudBlobContainer container)
            {
                _client = client;
                targetLocation = container.GetDirectoryReference(string.Empty);
            }

            /// <summary>Schedules the package's files (its manifest) for the manifest container.</summary>
            public async Task UploadPackageAsync(string packageFolder)
            {
                foreach (var file in NativeDirectoryHelper.EnumerateFiles(packageFolder, Strings.AllFilesSearchPattern))
                    await UploadDirectoriesAsync(file, string.Empty);
            }
        }
    }
}
