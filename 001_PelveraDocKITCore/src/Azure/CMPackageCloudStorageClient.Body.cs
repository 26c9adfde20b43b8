using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Serialization;
using Microsoft.WindowsAzure.Storage;
using Microsoft.WindowsAzure.Storage.Auth;
using Microsoft.WindowsAzure.Storage.Blob;
using Microsoft.WindowsAzure.Storage.Queue;
using ClientContext = Microsoft.SharePoint.Client.ClientContext;
using EncryptionOption = Microsoft.SharePoint.Client.EncryptionOption;
using MigrationJobState = Microsoft.SharePoint.Client.MigrationJobState;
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
        private SPOnlineClaimsContext _context;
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
        private SQLiteRegistryService _registry;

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

                for (int index = 0; CanProceed && batchFile.FetchNextEntity(); index++)
                {
                    var entity = batchFile.CurrentEntity;
                    entity.SourceIndex = index;
                    if (_pool == null || entity.TargetPath.StartsWith(_context.Web.Url, StringComparison.InvariantCultureIgnoreCase))
                        _entities.Add(entity);
                }

                batchFile.EndReading();
            }

            _statistics._entities = _entities.Count;
        }

        /// <summary>
        /// Makes the job's package: every entity's entries go through its source handler into the
        /// package generator, whose files are uploaded into the content container; the manifest is
        /// then written to the job's manifest folder and uploaded into the manifest container.
        /// Unless job submission is off (a mock run), the package is then submitted as a migration
        /// job to the target site and followed until it ends.
        /// </summary>
        public async Task ExecuteAsync()
        {
            _executionResult = ExecutionResult.Incomplete;
            _statistics.StartTime = DateTime.UtcNow;
            _statistics._currentStage = CMPackageCloudUploadStages.UploadFilesStage;
            try
            {
                await OpenRegistryAsync().ConfigureAwait(false);
                await LoadMetadataAsync().ConfigureAwait(false);
                var storage = await ProvisionStorageAsync().ConfigureAwait(false);
                generator = new CMPackageGenerator(this);
                _fileUploader = new CMPackageFileUploader(this, storage.Key, storage.Value);
                for (int index = 0; index < _entities.Count && CanProceed && !_evalLimitReached; index++)
                    await (_sourceContext != null ? (MigrationSourceHandler)new SharePointSourceHandler(this, _entities[index]) : new FileSystemSourceHandler(this, _entities[index])).HandleAsync().ConfigureAwait(false);

                if (CanProceed)
                {
                    generator.State = CMPackageGeneratorState.Completed;
                    Interlocked.Increment(ref _statistics._migrationPackagesCreated);
                    string package = Path.Combine(_project.TimestampManifestFolder, _correlationId.ToString("N"));
                    Directory.CreateDirectory(package);
                    var serializer = new XmlSerializer(typeof(SPGenericObject[]), new XmlRootAttribute("SPObjects") { Namespace = "urn:deployment-manifest-schema" });
                    using (var stream = File.Create(Path.Combine(package, "Manifest.xml")))
                        serializer.Serialize(stream, generator.Objects.ToArray());
                    await new CMPackageCloudBlobContainer(this, storage.Value).UploadPackageAsync(package).ConfigureAwait(false);
                }

                await _fileUploader.CompleteAsync().ConfigureAwait(false);
                if (CanProceed)
                {
                    Interlocked.Increment(ref _statistics._migrationPackagesUploaded);
                    await SaveStorageInformationAsync().ConfigureAwait(false);
                    if (_context != null && _project.EnableAutoMigrationJobSubmission)
                        await DispatchAsync().ConfigureAwait(false);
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
        /// The package's content and manifest containers and the job's report queue: the target
        /// site provisions them when the project uses the free storage, else they are made in the
        /// project's own account with shared access addresses for the migration job; an encrypted
        /// package gets its key from the site, or a new one.
        /// </summary>
        private async Task<KeyValuePair<CloudBlobContainer, CloudBlobContainer>> ProvisionStorageAsync()
        {
            var info = StorageInformation;
            if (_project.AzureStorage.UseFreeAzureStorage && _context != null)
            {
                using (var ctx = _context.CreateClientContext(_context.BaseAddress.ToString()))
                {
                    var containers = ctx.Site.ProvisionMigrationContainers();
                    var queue = ctx.Site.ProvisionMigrationQueue();
                    await ctx.ExecuteQueryAsync().ConfigureAwait(false);
                    info.SourceContainerSASUri = containers.Value.DataContainerUri.ToString();
                    info.ManifestContainerSASUri = containers.Value.MetadataContainerUri.ToString();
                    info.ReportQueueSASUri = queue.Value.JobQueueUri.ToString();
                    info.EncryptionKey = containers.Value.EncryptionKey;
                }

                var content = new CloudBlobContainer(new Uri(info.SourceContainerSASUri));
                var manifest = new CloudBlobContainer(new Uri(info.ManifestContainerSASUri));
                info.SourceContainerName = content.Name;
                info.ManifestContainerName = manifest.Name;
                info.ReportQueueName = new CloudQueue(new Uri(info.ReportQueueSASUri)).Name;
                return new KeyValuePair<CloudBlobContainer, CloudBlobContainer>(content, manifest);
            }

            var account = CreateStorageAccount();
            var blobClient = account.CreateCloudBlobClient();
            info.SourceContainerName = _correlationId.ToString("N") + "-content";
            info.ManifestContainerName = _correlationId.ToString("N") + "-manifest";
            info.ReportQueueName = _correlationId.ToString("N") + "-queue";
            var source = blobClient.GetContainerReference(info.SourceContainerName);
            var target = blobClient.GetContainerReference(info.ManifestContainerName);
            var reports = account.CreateCloudQueueClient().GetQueueReference(info.ReportQueueName);
            await source.CreateIfNotExistsAsync(BlobContainerPublicAccessType.Off, null, null, Token).ConfigureAwait(false);
            await target.CreateIfNotExistsAsync(BlobContainerPublicAccessType.Off, null, null, Token).ConfigureAwait(false);
            await reports.CreateIfNotExistsAsync(null, null, Token).ConfigureAwait(false);
            var expiry = DateTimeOffset.UtcNow.AddDays(30);
            info.SourceContainerSASUri = source.Uri + source.GetSharedAccessSignature(new SharedAccessBlobPolicy { Permissions = SharedAccessBlobPermissions.Read | SharedAccessBlobPermissions.List, SharedAccessExpiryTime = expiry });
            info.ManifestContainerSASUri = target.Uri + target.GetSharedAccessSignature(new SharedAccessBlobPolicy { Permissions = SharedAccessBlobPermissions.Read | SharedAccessBlobPermissions.List | SharedAccessBlobPermissions.Write, SharedAccessExpiryTime = expiry });
            info.ReportQueueSASUri = reports.Uri + reports.GetSharedAccessSignature(new SharedAccessQueuePolicy { Permissions = SharedAccessQueuePermissions.Add | SharedAccessQueuePermissions.Read | SharedAccessQueuePermissions.Update | SharedAccessQueuePermissions.ProcessMessages, SharedAccessExpiryTime = expiry });
            if (_project.AzureStorage.UseEncryptedBlobs)
            {
                info.EncryptionKey = new byte[32];
                using (var random = RandomNumberGenerator.Create())
                    random.GetBytes(info.EncryptionKey);
            }

            return new KeyValuePair<CloudBlobContainer, CloudBlobContainer>(source, target);
        }

        /// <summary>
        /// The package's storage information goes beside the job's logs, where the activity log
        /// generator and the storage cleanup read it; its folder and file names are hidden strings
        /// (the ata accessors idi, lyj), so a failure to write it is only logged.
        /// </summary>
        private async Task SaveStorageInformationAsync()
        {
            try
            {
                await StorageInformation.SaveAsync(_project.TimestampLogsFolder).ConfigureAwait(false);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteWarning(_correlationId, nameof(CMPackageCloudStorageClient), nameof(SaveStorageInformationAsync), ex.Message);
            }
        }

        /// <summary>
        /// Submits the package as a migration job to the target web and follows it; a job with
        /// objects that failed is submitted again while the storage information asks for it.
        /// </summary>
        private async Task DispatchAsync()
        {
            _statistics._currentStage = CMPackageCloudUploadStages.MigrationStage;
            _statistics._migrateStageState = JobStageState.Running;
            var info = StorageInformation;
            using (var ctx = _context.CreateClientContext(_context.BaseAddress.ToString()))
            {
                var web = ctx.Web;
                ctx.Load(web);
                await ctx.ExecuteQueryAsync().ConfigureAwait(false);
                do
                {
                    var job = info.EncryptionKey == null
                        ? ctx.Site.CreateMigrationJob(web.Id, info.SourceContainerSASUri, info.ManifestContainerSASUri, info.ReportQueueSASUri)
                        : ctx.Site.CreateMigrationJobEncrypted(web.Id, info.SourceContainerSASUri, info.ManifestContainerSASUri, info.ReportQueueSASUri, new EncryptionOption { AES256CBCKey = info.EncryptionKey });
                    await ctx.ExecuteQueryAsync().ConfigureAwait(false);
                    info.SetJobId(job.Value);
                    Interlocked.Increment(ref _statistics._migrationPackagesSubmitted);
                    LogService.ActiveLogWriter.WriteLine(_correlationId, nameof(CMPackageCloudStorageClient), nameof(DispatchAsync), info.JobID.ToString());
                    await FollowAsync(ctx, info.JobID).ConfigureAwait(false);
                }
                while (CanProceed && !info.IsDispatchComplete(info.JobID));
            }

            Interlocked.Increment(ref _statistics._migrationPackagesCompleted);
            _statistics._migrateStageState = JobStageState.Completed;
            await SaveStorageInformationAsync().ConfigureAwait(false);
        }

        /// <summary>
        /// Reads the job's report queue until the site says the job is no longer queued or
        /// processing, then reads what is left on the queue.
        /// </summary>
        private async Task FollowAsync(ClientContext ctx, Guid jobId)
        {
            var queue = new CloudQueue(new Uri(StorageInformation.ReportQueueSASUri));
            while (true)
            {
                var state = ctx.Site.GetMigrationJobStatus(jobId);
                await ctx.ExecuteQueryAsync().ConfigureAwait(false);
                await ReadReportsAsync(queue, jobId).ConfigureAwait(false);
                if (state.Value == MigrationJobState.None)
                    break;
                _statistics._migrationJobStatus = state.Value.ToString();
                StatisticsReporter?.Report(_statistics);
                await Task.Delay(TimeSpan.FromSeconds(1), Token).ConfigureAwait(false);
            }

            await ReadReportsAsync(queue, jobId).ConfigureAwait(false);
            _statistics._migrationJobStatus = MigrationJobState.None.ToString();
        }

        /// <summary>
        /// Takes the job's events off its queue: progress and end carry the job's counters, an error
        /// names a failed object; an encrypted message is read with the package's key. The event's
        /// type is told by its name, whose texts are hidden strings (the ata accessors lzb-lzi).
        /// </summary>
        private async Task ReadReportsAsync(CloudQueue queue, Guid jobId)
        {
            var visibility = TimeSpan.FromMinutes(5);
            for (var message = await queue.GetMessageAsync(visibility, null, null).ConfigureAwait(false); message != null; message = await queue.GetMessageAsync(visibility, null, null).ConfigureAwait(false))
            {
                string text = message.AsString;
                var type = MigrationJobEvent.GetEventType(text);
                if (type == MigrationJobEventType.Encrypted && StorageInformation.EncryptionKey != null)
                {
                    var encrypted = (EncryptionMigrationQueueMessage)MigrationJobEvent.DeserializeObject(type, text);
                    using (var aes = Aes.Create())
                    using (var decryptor = aes.CreateDecryptor(StorageInformation.EncryptionKey, Convert.FromBase64String(encrypted.IV)))
                    {
                        var content = Convert.FromBase64String(encrypted.Content);
                        text = Encoding.UTF8.GetString(decryptor.TransformFinalBlock(content, 0, content.Length));
                    }
                    type = MigrationJobEvent.GetEventType(text);
                }

                var report = MigrationJobEvent.DeserializeObject(type, text);
                _statistics.LastMessageReceived = DateTime.UtcNow;
                if (report is MigrationJobErrorEvent error && type == MigrationJobEventType.JobError)
                {
                    Interlocked.Increment(ref _statistics._totalErrors);
                    if (!string.IsNullOrEmpty(error.Id))
                        StorageInformation.AddFailedObject(jobId, error.Id);
                }
                else if (report is MigrationJobProgressEvent progress)
                {
                    _statistics._totalFilesMigrated = progress.FilesCreated ?? _statistics._totalFilesMigrated;
                    _statistics._totalBytesProcessedDuringMigration = progress.BytesProcessed ?? _statistics._totalBytesProcessedDuringMigration;
                    _statistics._totalItemsMigrated = progress.ObjectsProcessed ?? _statistics._totalItemsMigrated;
                }

                LogService.ActiveLogWriter.WriteLine(_correlationId, nameof(CMPackageCloudStorageClient), nameof(ReadReportsAsync), type.ToString(), text);
                try
                {
                    await queue.DeleteMessageAsync(message).ConfigureAwait(false);
                }
                catch (StorageException ex) when (ex.RequestInformation?.HttpStatusCode == 404)
                {
                    // Read already: the message was taken off the queue.
                }
                StatisticsReporter?.Report(_statistics);
            }
        }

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

        /// <summary>
        /// The project's own storage account; a storage name that holds a whole connection string
        /// (such as a local emulator's) is used as it stands.
        /// </summary>
        private CloudStorageAccount CreateStorageAccount()
        {
            var storage = _project.AzureStorage;
            return storage.StorageName != null && storage.StorageName.Contains("=")
                ? CloudStorageAccount.Parse(storage.StorageName)
                : new CloudStorageAccount(new StorageCredentials(storage.StorageName, storage.AccountKey), true);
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
                if (_registry != null)
                {
                    await _registry.CloseAsync().ConfigureAwait(false);
                    _registry.CloseStore();
                }

                // The run's activity report (and, for on-premises jobs, its activity database and
                // statistics) is made from its activity log.
                using (var generator = new ActivityLogGenerator(_project.MigrationJobType, _project.TimestampLogsFolder))
                {
                    if (await generator.PrepareAsync().ConfigureAwait(false))
                    {
                        await generator.GenerateAsync().ConfigureAwait(false);
                        if (_project.MigrationJobType == JobType.SPOnPremises)
                            await generator.GetStatisticsAsync().ConfigureAwait(false);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(_correlationId, nameof(CMPackageCloudStorageClient), nameof(CompleteExecutionAsync), ex.Message);
            }

            return _executionResult;
        }

        /// <summary>
        /// Opens the run's registry in its time-stamped folder, the store the history screen hands
        /// to the post-migration verifier: one row for each file and folder the run packaged.
        /// </summary>
        private async Task OpenRegistryAsync()
        {
            Directory.CreateDirectory(_project.TimestampFolder);
            _registry = new SQLiteRegistryService(Path.Combine(_project.TimestampFolder, _project.Name + ".log"), Token);
            if (await _registry.CreateOrOpenRegistryStoreAsync().ConfigureAwait(false))
                await _registry.ExecuteNonQueryAsync(new SQLiteCommand("CREATE TABLE IF NOT EXISTS Records (SourceIndex INTEGER, PackageIndex INTEGER, Source TEXT, WebUrl TEXT, WebServerRelativeUrl TEXT, ListId GUID, TargetFolderUrl TEXT, TargetItemUrl TEXT, TargetItemId GUID, ItemType TEXT, State TEXT)")).ConfigureAwait(false);
            else
                _registry = null;
        }

        /// <summary>Adds a packaged file or folder, by its target address, to the run's registry.</summary>
        internal Task RegisterAsync(CMPackageCloudUploadManifestRecord record, string target)
        {
            if (_registry == null)
                return Task.CompletedTask;
            Func<string, string> serverRelative = url => "/" + Uri.UnescapeDataString(Uri.TryCreate(url, UriKind.Absolute, out var uri) ? uri.AbsolutePath : url).Trim('/');
            string item = serverRelative(target);
            var values = new object[] { record.SourceIndex, StorageInformation.JobIndex, record.SourceItem.FullName, _context?.BaseAddress?.ToString() ?? string.Empty, _context?.BaseAddress?.AbsolutePath.TrimEnd('/') ?? string.Empty,
                record.DestinationListCache?.ID ?? Guid.Empty, record.IsDirectory ? item : serverRelative(record.DestinationFolderPath), item, Guid.Parse(record.ManifestedItemId), record.IsDirectory ? Strings.FolderText : "File", "Packaged" };
            var command = new SQLiteCommand("INSERT INTO Records VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)");
            for (int i = 0; i < values.Length; i++)
                command.Parameters.AddWithValue("@p" + i, values[i]);
            return _registry.ExecuteNonQueryAsync(command);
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
        /// entities checked. Its findings go to the check's report in the project's validation
        /// folder, where the validation screen reads them: a line of column names, then one line each,
        /// its values in double quotes (inner quotes doubled), so a value may hold a comma.
        /// </summary>
        public Task<bool> ValidateAsync()
        {
            bool valid = true;
            var findings = new List<string> { "Source,Destination,Remarks" };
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
                    findings.Add(string.Join(",", new[] { failure, entity.TargetPath, Pelvera.DocKIT.UX.View.EnumDescriptions.ToDescription(ValidatorType) }.Select(v => v.DoubleQuoted())));
                }

                ValidationReport?.Report((i + 1) * 100.0 / _entities.Count);
            }

            if (!valid && _project.ProjectValidationFolder != null)
            {
                Directory.CreateDirectory(_project.ProjectValidationFolder);
                File.WriteAllLines(_project.GetValidationLogPath(ValidatorType, true), findings);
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
                    return !File.Exists(path) || new FileInfo(path).Length <= 2L * 1024 * 1024 * 1024;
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
            internal async Task WriteActivityAsync(CMPackageCloudUploadProgressReport r)
            {
                string log = Path.Combine(_client._project.TimestampLogsFolder, "DockitActivity.log");
                await _lock.WaitAsync().ConfigureAwait(false);
                try
                {
                    Directory.CreateDirectory(_client._project.TimestampLogsFolder);
                    if (!File.Exists(log))
                        File.WriteAllText(log, "ActivityDate,SourceIndex,Container,WebID,UniqueID,Path,Type,Blob,Destination,MD5,Size,Status,Remarks,ActionResult" + Environment.NewLine);
                }
                finally
                {
                    _lock.Release();
                }

                await WriteAsync("DockitActivity.log", r.ActivityDate.ToString("s"), r.SourceIndex, r.ContainerIndex, r.WebID, r.UniqueID, r.Path, r.ObjectType, r.BlobName, r.TargetPath, r.ContentMD5, r.Size, r.Status, r.Remarks, r.ActionResult);
            }

            internal void WriteActivity(CMPackageCloudUploadProgressReport r) => WriteActivityAsync(r).GetAwaiter().GetResult();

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
