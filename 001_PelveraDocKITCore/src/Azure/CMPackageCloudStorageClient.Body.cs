using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Serialization;
using Microsoft.WindowsAzure.Storage;
using Microsoft.WindowsAzure.Storage.Auth;
using Microsoft.WindowsAzure.Storage.Blob;
using Pelvera.DocKIT.Core.Azure.Validation;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>
    /// Moves the entities of one project's batch file to one target site: it reads the batch file,
    /// uploads each source's files as package blobs to the project's Azure storage and reports
    /// progress and statistics until the job completes, is cancelled or faults.
    /// </summary>
    public partial class CMPackageCloudStorageClient : ICancellable, IDisposable, IValidator
    {
        private readonly SPOnlineClaimsContext _context;
        private readonly SPClaimsContext _sourceContext;
        private readonly ProjectSettings _project;
        private readonly CMPackageCloudStorageClientPool _pool;
        private readonly Guid _correlationId = Guid.NewGuid();
        private readonly CancellationTokenSource _tokenSource = new CancellationTokenSource();
        private readonly List<CMPackageCloudImportEntity> _entities = new List<CMPackageCloudImportEntity>();
        private readonly CMPackageCloudUploadStatisticsReport _statistics;
        private Timer _broadcaster;
        private long _broadcasterActive;
        private ExecutionResult _executionResult = ExecutionResult.NotStarted;
        private bool _evalLimitReached;
        internal long totalBytesUploaded;
        internal long itemsCount;
        internal readonly ReplicatorAudit _replicatorAudit;
        public ValidatorActivityTracker _Validationtracker;

        public CMPackageCloudStorageClient(SPOnlineClaimsContext context, ProjectSettings project)
        {
            _context = context;
            _project = project;
            _statistics = new CMPackageCloudUploadStatisticsReport { ProjectName = project.Name, PersonalSiteUserID = project.PersonalSiteUserID, CurrentStage = CMPackageCloudUploadStages.PreparationStage };
            _replicatorAudit = new ReplicatorAudit(this);
        }

        public CMPackageCloudStorageClient(SPOnlineClaimsContext target, SPClaimsContext source, ProjectSettings project) : this(target, project)
        {
            _sourceContext = source;
        }

        public CMPackageCloudStorageClient(SPOnlineClaimsContext context, ProjectSettings project, CMPackageCloudStorageClientPool pool) : this(context, project)
        {
            _pool = pool;
        }

        public Guid CorrelationID => _correlationId;

        public ProjectSettings Project => _project;

        public CancellationToken Token => _tokenSource.Token;

        public IList<CMPackageCloudImportEntity> Entities => _entities;

        public IProgress<CMPackageCloudUploadProgressReport> ProgressReporter { get; set; }

        public IProgress<CMPackageCloudUploadStatisticsReport> StatisticsReporter { get; set; }

        public bool CanProceed => !_tokenSource.IsCancellationRequested && (_pool == null || _pool.CanProceed);

        public IValidator ValidationID { get; set; }

        public IProgress<double> ValidationReport { get; set; }

        public bool IsFixRun { get; set; }

        public ValidatorType ValidatorType => ValidationID?.ValidatorType ?? ValidatorType.ValidNames;

        public ValidatorActivityTracker Activitytracker => _Validationtracker;

        /// <summary>
        /// Reads the batch file; a client of a pool keeps only the entities whose target lies under
        /// its own site.
        /// </summary>
        public async Task LoadEntitiesAsync()
        {
            _entities.Clear();
            using (var batchFile = new BatchFile(_project.BatchFile))
            {
                if (!await batchFile.PrepareAsync().ConfigureAwait(false) || !batchFile.BeginReading())
                {
                    LogService.ActiveLogWriter.WriteError(_correlationId, nameof(CMPackageCloudStorageClient), nameof(LoadEntitiesAsync), batchFile.ValidationMessage ?? _project.BatchFile);
                    return;
                }

                while (CanProceed && batchFile.FetchNextEntity())
                {
                    var entity = batchFile.CurrentEntity;
                    if (_pool == null || entity.TargetPath.StartsWith(_context.Web.Url, StringComparison.InvariantCultureIgnoreCase))
                        _entities.Add(entity);
                }

                batchFile.EndReading();
            }

            _statistics._entities = _entities.Count;
        }

        /// <summary>
        /// Uploads every source file of every entity into the job's content container, then the
        /// package's manifest (one SPObject a file, naming its blob and its target URL) into the
        /// manifest container.
        /// </summary>
        public async Task ExecuteAsync()
        {
            _executionResult = ExecutionResult.Incomplete;
            _statistics.StartTime = DateTime.UtcNow;
            _statistics._currentStage = CMPackageCloudUploadStages.UploadFilesStage;
            try
            {
                var blobClient = CreateBlobClient();
                StorageInformation.SourceContainerName = _correlationId.ToString("N") + "-content";
                StorageInformation.ManifestContainerName = _correlationId.ToString("N") + "-manifest";
                var content = blobClient.GetContainerReference(StorageInformation.SourceContainerName);
                var manifest = blobClient.GetContainerReference(StorageInformation.ManifestContainerName);
                await content.CreateIfNotExistsAsync(BlobContainerPublicAccessType.Off, null, null, Token).ConfigureAwait(false);
                await manifest.CreateIfNotExistsAsync(BlobContainerPublicAccessType.Off, null, null, Token).ConfigureAwait(false);

                var objects = new List<SPGenericObject>();
                for (int index = 0; index < _entities.Count && CanProceed && !_evalLimitReached; index++)
                    await UploadEntityAsync(content, index, _entities[index], objects).ConfigureAwait(false);

                if (CanProceed)
                {
                    Interlocked.Increment(ref _statistics._migrationPackagesCreated);
                    var serializer = new XmlSerializer(typeof(SPGenericObject[]), new XmlRootAttribute("SPObjects") { Namespace = "urn:deployment-manifest-schema" });
                    using (var stream = new MemoryStream())
                    {
                        serializer.Serialize(stream, objects.ToArray());
                        stream.Position = 0;
                        await manifest.GetBlockBlobReference("Manifest.xml").UploadFromStreamAsync(stream, null, null, null, Token).ConfigureAwait(false);
                    }

                    Interlocked.Increment(ref _statistics._migrationPackagesUploaded);
                }

                _statistics._currentStage = CanProceed ? CMPackageCloudUploadStages.CompletedStage : CMPackageCloudUploadStages.CancellationStage;
            }
            catch (Exception ex) when (!(ex is OperationCanceledException))
            {
                Interlocked.Increment(ref _statistics._totalErrors);
                LogService.ActiveLogWriter.WriteError(_correlationId, nameof(CMPackageCloudStorageClient), nameof(ExecuteAsync), ex.Message);
                _executionResult = ExecutionResult.Faulted;
            }
            catch (OperationCanceledException)
            {
                _statistics._currentStage = CMPackageCloudUploadStages.CancellationStage;
            }

            StatisticsReporter?.Report(_statistics);
        }

        /// <summary>The containers of the job's package.</summary>
        public CMPackageCloudStorageInformation StorageInformation { get; } = new CMPackageCloudStorageInformation(1);

        /// <summary>
        /// The files of an entity with their paths below the target: the project's folder options
        /// decide which files of a folder go and whether the folder's own name leads their paths;
        /// system files stay behind.
        /// </summary>
        private IEnumerable<KeyValuePair<string, string>> EnumerateEntityFiles(CMPackageCloudImportEntity entity)
        {
            var root = entity.SourcePath.TrimEnd(Path.DirectorySeparatorChar, '\\', '/');
            var options = _project.FolderOptions;
            if (File.Exists(root))
                return new[] { new KeyValuePair<string, string>(root, Path.GetFileName(root)) };

            var files = options.TraversalOption == FolderTraversalOption.None || options.TraversalOption == FolderTraversalOption.FoldersOnly ? new string[0]
                : Directory.EnumerateFiles(root, Strings.AllFilesSearchPattern, options.TraversalOption == FolderTraversalOption.TopLevelFilesOnly ? SearchOption.TopDirectoryOnly : SearchOption.AllDirectories);
            string prefix = options.CreateTopLevelFolder ? Path.GetFileName(root) + Strings.PathSeparator : string.Empty;
            return files.Where(f => !FileSystemHelper.IsSystemFile(new FileSystemInfoCache(f, FileAttributes.Normal)))
                .Select(f => new KeyValuePair<string, string>(f, (prefix + f.Substring(root.Length).TrimStart(Path.DirectorySeparatorChar, '\\', '/')).Replace('\\', '/')));
        }

        private async Task UploadEntityAsync(CloudBlobContainer container, int index, CMPackageCloudImportEntity entity, List<SPGenericObject> objects)
        {
            if (Directory.Exists(entity.SourcePath))
                _statistics._totalFolders += Directory.EnumerateDirectories(entity.SourcePath, Strings.AllFilesSearchPattern, SearchOption.AllDirectories).Count();

            foreach (var entry in EnumerateEntityFiles(entity))
            {
                var path = entry.Key;
                var relative = entry.Value;
                if (!CanProceed)
                    return;

                // The run's data allowance (opened by the job runner) is checked before each file.
                var allowance = EvalRestrictor.Statistics;
                if (allowance != null && !allowance.CanProceed)
                {
                    _evalLimitReached = _statistics._isEvalLimitReached = true;
                    LogService.ActiveLogWriter.WriteWarning(_correlationId, nameof(CMPackageCloudStorageClient), nameof(ExecuteAsync), path);
                    return;
                }

                var size = new FileInfo(path).Length;
                var report = new CMPackageCloudUploadProgressReport
                {
                    SourceIndex = index + 1,
                    ContainerIndex = StorageInformation.JobIndex,
                    UniqueID = Guid.NewGuid(),
                    ProjectName = _project.Name,
                    Path = path,
                    Size = size,
                    ObjectType = FileSystemObjectType.File,
                    BlobName = relative,
                    TargetPath = entity.TargetPath.TrimEnd('/') + "/" + relative,
                    UploadState = CMPackageCloudUploadState.InProgress,
                    UploadFileType = CMPackageUploadFileType.Content,
                };
                Interlocked.Increment(ref _statistics._totalFiles);
                Interlocked.Add(ref _statistics._totalSize, size);
                try
                {
                    var blob = container.GetBlockBlobReference(index + "/" + report.BlobName);
                    blob.Metadata["TargetPath"] = Uri.EscapeDataString(report.TargetPath);
                    await blob.UploadFromFileAsync(path, null, null, null, Token).ConfigureAwait(false);
                    report.BlobUrl = blob.Uri.ToString();
                    var file = new FileInfo(path);
                    objects.Add(new SPGenericObject
                    {
                        Id = report.UniqueID.ToString(),
                        ObjectType = SPObjectType.SPFile,
                        ObjectTypeSpecified = true,
                        Url = report.TargetPath,
                        Item = new SPFile
                        {
                            Name = file.Name,
                            Url = report.TargetPath,
                            FileValue = blob.Name,
                            TimeCreated = file.CreationTimeUtc.ToString("s"),
                            TimeCreatedSpecified = true,
                            TimeLastModified = file.LastWriteTimeUtc.ToString("s"),
                            TimeLastModifiedSpecified = true,
                        }
                    });
                    report.UploadState = CMPackageCloudUploadState.Completed;
                    report.PercentageCompleted = 100;
                    report.ActionResult = 1;
                    Interlocked.Increment(ref _statistics._totalFilesUploaded);
                    Interlocked.Add(ref _statistics._totalBytesUploaded, size);
                    Interlocked.Add(ref totalBytesUploaded, size);
                    allowance?.UpdateBytesConsumed(size);
                    allowance?.UpdateFileProcessed();
                }
                catch (Exception ex) when (!(ex is OperationCanceledException))
                {
                    report.UploadState = CMPackageCloudUploadState.Faulted;
                    report.Remarks = ex.Message;
                    Interlocked.Increment(ref _statistics._totalFilesUploadFailed);
                    Interlocked.Increment(ref _statistics._totalErrors);
                }

                await _replicatorAudit.WriteActivityAsync(report).ConfigureAwait(false);
                Interlocked.Increment(ref _statistics._totalFilesProcessed);
                Interlocked.Increment(ref itemsCount);
                ProgressReporter?.Report(report);
                StatisticsReporter?.Report(_statistics);
            }
        }

        /// <summary>
        /// The project's own storage account; a storage name that holds a whole connection string
        /// (such as a local emulator's) is used as it stands.
        /// </summary>
        private CloudBlobClient CreateBlobClient()
        {
            var storage = _project.AzureStorage;
            var account = storage.StorageName != null && storage.StorageName.Contains("=")
                ? CloudStorageAccount.Parse(storage.StorageName)
                : new CloudStorageAccount(new StorageCredentials(storage.StorageName, storage.AccountKey), true);
            return account.CreateCloudBlobClient();
        }

        /// <summary>Settles the job's result, saves the statistics beside its logs and stops the broadcast.</summary>
        public async Task<ExecutionResult> CompleteExecutionAsync()
        {
            if (_executionResult != ExecutionResult.Faulted)
            {
                if (!CanProceed)
                    _executionResult = ExecutionResult.Cancelled;
                else if (_evalLimitReached)
                    _executionResult = ExecutionResult.EvalLimitReached;
                else if (_statistics._totalFilesUploadFailed > 0)
                    _executionResult = ExecutionResult.Incomplete;
                else
                    _executionResult = ExecutionResult.Completed;
            }

            _statistics._isJobCancelled = _executionResult == ExecutionResult.Cancelled;
            _statistics.EndTime = DateTime.UtcNow;
            Interlocked.Exchange(ref _broadcasterActive, 0);
            _broadcaster?.Change(Timeout.Infinite, Timeout.Infinite);
            StatisticsReporter?.Report(_statistics);
            try
            {
                if (!string.IsNullOrEmpty(_project.TimestampLogsFolder))
                    await _statistics.SaveAsync(_project.TimestampLogsFolder).ConfigureAwait(false);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(_correlationId, nameof(CMPackageCloudStorageClient), nameof(CompleteExecutionAsync), ex.Message);
            }

            return _executionResult;
        }

        /// <summary>Starts sending the statistics to the executive every two seconds; only the first call starts it.</summary>
        public bool TryActivateStatisticsReportBroadcaster()
        {
            if (Interlocked.CompareExchange(ref _broadcasterActive, 1, 0) != 0)
                return false;

            _broadcaster = new Timer(async state => { if (Executive.Current != null) await Executive.Current.SendReport(_statistics); }, null, TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(2));
            return true;
        }

        /// <summary>
        /// Runs the check the validator's type names over every entity: its source must exist, and
        /// for names, URL length and file size each file that goes must pass; reports the share of
        /// entities checked.
        /// </summary>
        public Task<bool> ValidateAsync()
        {
            bool valid = true;
            for (int i = 0; i < _entities.Count && CanProceed; i++)
            {
                var entity = _entities[i];
                var failures = !Directory.Exists(entity.SourcePath) && !File.Exists(entity.SourcePath)
                    ? new[] { entity.SourcePath }
                    : EnumerateEntityFiles(entity).Where(f => !Passes(entity, f.Key, f.Value)).Select(f => f.Key).ToArray();
                foreach (var failure in failures)
                {
                    valid = false;
                    LogService.ActiveLogWriter.WriteWarning(_correlationId, nameof(CMPackageCloudStorageClient), nameof(ValidateAsync), ValidatorType.ToString(), failure);
                }

                ValidationReport?.Report((i + 1) * 100.0 / _entities.Count);
            }

            return Task.FromResult(valid);
        }

        private bool Passes(CMPackageCloudImportEntity entity, string path, string relative)
        {
            switch (ValidatorType)
            {
                case ValidatorType.ValidNames:
                    return relative.Split('/').All(SPItemNameValidator.IsValidName);
                case ValidatorType.UrlLength:
                    return !SPItemNameValidator.IsUrlLengthExceeded(entity.TargetPath.TrimEnd('/') + "/" + relative);
                case ValidatorType.FileSizeExceed:
                    return new FileInfo(path).Length <= 2L * 1024 * 1024 * 1024;
                default:
                    return true;
            }
        }

        public int Cancel()
        {
            _tokenSource.Cancel();
            _statistics._currentStage = CMPackageCloudUploadStages.CancellationStage;
            return 0;
        }

        public void Cancel(Guid uniqueID, string sourceFilePath)
        {
            LogService.ActiveLogWriter.WriteWarning(_correlationId, nameof(CMPackageCloudStorageClient), nameof(Cancel), sourceFilePath);
        }

        /// <summary>Writes the users a replicator mapped from source to target to the job's audit.</summary>
        internal Task WriteTargetUsersAsync(MappedUsers users) => _replicatorAudit.WriteAsync("MappedUsers.csv", users.WebId, users.ListId, users.SourceId, users.SourceName, users.TargetId, users.TargetName);

        public void Dispose()
        {
            _broadcaster?.Dispose();
            _tokenSource.Dispose();
        }

        /// <summary>Lists a folder's entries as the traversals read them.</summary>
        public static class NativeDirectoryHelper
        {
            public static IEnumerable<FileSystemInfoCache> EnumerateFiles(string path, string searchPattern)
            {
                return Directory.EnumerateFiles(path, searchPattern).Select(f => new FileSystemInfoCache(f, FileAttributes.Normal));
            }

            public static IEnumerable<FileSystemInfoCache> EnumerateDirectories(string path, string searchPattern)
            {
                return Directory.EnumerateDirectories(path, searchPattern).Select(d => new FileSystemInfoCache(d, FileAttributes.Directory));
            }
        }

        /// <summary>One line of the replicators' audit report.</summary>
        public sealed class AuditInformation
        {
            public Guid WebId { get; set; }
            public Guid ListId { get; set; }
            public string SourceUrl { get; set; } = string.Empty;
            public string TargetUrl { get; set; } = string.Empty;
            public string Action { get; set; } = string.Empty;
            public string Object { get; set; } = string.Empty;
            public string Status { get; set; } = string.Empty;
            public string Remarks { get; set; } = string.Empty;
            public string Category { get; set; } = string.Empty;
        }

        /// <summary>A source principal and the target principal it was mapped to.</summary>
        public sealed class MappedUsers
        {
            public Guid WebId { get; set; }
            public Guid ListId { get; set; }
            public int SourceId { get; set; }
            public string SourceName { get; set; }
            public int TargetId { get; set; }
            public string TargetName { get; set; }
        }

        /// <summary>Appends the replicators' audit lines to CSV files in the job's log folder.</summary>
        internal sealed class ReplicatorAudit
        {
            private readonly CMPackageCloudStorageClient _client;
            private readonly SemaphoreSlim _lock = new SemaphoreSlim(1);

            public ReplicatorAudit(CMPackageCloudStorageClient client)
            {
                _client = client;
            }

            public Task RegisterAsync(AuditInformation info) => WriteAsync("ReplicationAudit.csv", info.WebId, info.ListId, info.SourceUrl, info.TargetUrl, info.Action, info.Object, info.Status, info.Remarks, info.Category);

            /// <summary>Adds an upload to the job's activity log, which the activity log generator reads.</summary>
            internal Task WriteActivityAsync(CMPackageCloudUploadProgressReport r)
            {
                string log = Path.Combine(_client._project.TimestampLogsFolder, "DockitActivity.log");
                Directory.CreateDirectory(_client._project.TimestampLogsFolder);
                if (!File.Exists(log))
                    File.WriteAllText(log, "ActivityDate,SourceIndex,Container,WebID,UniqueID,Path,Type,Blob,Destination,MD5,Size,Status,Remarks,ActionResult" + Environment.NewLine);
                return WriteAsync("DockitActivity.log", r.ActivityDate.ToString("s"), r.SourceIndex, r.ContainerIndex, r.WebID, r.UniqueID, r.Path, r.ObjectType, r.BlobName, r.TargetPath, r.ContentMD5, r.Size, r.Status, r.Remarks, r.ActionResult);
            }

            internal async Task WriteAsync(string fileName, params object[] values)
            {
                var line = string.Join(",", values.Select(v => "\"" + Convert.ToString(v)?.Replace("\"", "\"\"") + "\"")) + Environment.NewLine;
                await _lock.WaitAsync().ConfigureAwait(false);
                try
                {
                    Directory.CreateDirectory(_client._project.TimestampLogsFolder);
                    File.AppendAllText(Path.Combine(_client._project.TimestampLogsFolder, fileName), line);
                }
                finally
                {
                    _lock.Release();
                }
            }
        }
    }
}
