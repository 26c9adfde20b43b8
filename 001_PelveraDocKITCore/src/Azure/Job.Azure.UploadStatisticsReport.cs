/*
 * Accumulates the counters, stage states and status text of one upload-and-migration job so they
 * can be saved as XML. Most values live in a public field wrapped by a pass-through property.
 * Nothing validates, clamps or relates the numbers, so keeping totals, completed counts and
 * failures consistent is left to the callers. UpdateTotalSizeUploaded is the one atomic update,
 * adding to the uploaded size with Interlocked; every setter is a plain write. SaveAsync writes
 * the whole object to a file named by FileTypeNames.Status inside a given folder, creating that
 * folder first when it does not exist.
 */
using System;
using System.IO;
using System.Threading.Tasks;
using System.Xml.Serialization;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.Azure
{
    [Serializable]
    public sealed class CMPackageCloudUploadStatisticsReport 
    {
        #region Data Members
        /// <summary>
        /// Counters are public fields whose explicit zero starts match their defaults;
        /// UpdateTotalSizeUploaded passes _totalSizeUploaded by ref to Interlocked.Add, which needs
        /// a field and cannot take a property.
        /// </summary>
        public long _totalSites = 0;
        public long _totalLists = 0;
        public long _entities = 0;
        public long _totalFiles = 0;
        public long _totalVersions = 0;
        public long _totalAttachments = 0;
        public long _totalListItems = 0;
        public long _totalFilesUploaded = 0;
        public long _totalFilesUploadFailed = 0;
        public long _totalFilesIgnored = 0;
        public long _totalFilesProcessed = 0;
        public long _totalFilesManifestSucceeded = 0;
        public long _totalFilesManifestFailed = 0;
        public long _totalFilesManifestQualified = 0;
        public long _totalFilesManifestDisqualified = 0;
        public long _totalFolders = 0;
        public long _totalFoldersProcessed = 0;
        public long _totalFoldersIgnored = 0;
        public long _totalFoldersManifestSucceeded = 0;
        public long _totalFoldersManifestFailed = 0;
        public long _totalFoldersUploaded = 0;
        /// <summary>
        /// _totalSize, _totalSizeUploaded and _totalBytesUploaded are three independent values; no
        /// code here derives one from another or keeps them in step.
        /// </summary>
        public long _totalSize = 0;
        public long _totalSizeUploaded = 0;
        public long _totalBytesUploaded = 0;
        public long _totalItems = 0;
        public long _totalItemsUploaded = 0;
        public long _totalListItemsUploaded = 0;
        public long _totalListItemsUploadFailed = 0;
        public long _totalListItemsIgnored = 0;
        public long _totalListItemsProcessed = 0;
        public long _totalListItemsManifestSucceeded = 0;
        public long _totalListItemsManifestFailed = 0;
        public long _totalListItemsManifestQualified = 0;
        public long _totalListItemsManifestDisqualified = 0;
        public long _totalSizeProcessed = 0;
        public long _totalErrors = 0;
        /// <summary>
        /// Both estimates are stored as given; this class computes neither and attaches no unit to
        /// them.
        /// </summary>
        public long _estimatedTimeToComplete = 0;
        public long _estimatedTimeToCompleteByRecentSamples = 0;
        /// <summary>
        /// No initialiser, so it holds the enum's zero value until a stage is assigned.
        /// </summary>
        public CMPackageCloudUploadStages _currentStage;
        /// <summary>
        /// Starts empty, whereas _statusMsg, _replicationTitle and _replicationText start null;
        /// readers of these strings must handle both cases.
        /// </summary>
        public string _migrationJobStatus = string.Empty;
        /// <summary>
        /// Package counters are int while most other counters are long, so they have int's smaller
        /// range.
        /// </summary>
        public int _migrationPackagesCreated = 0;
        public int _migrationPackagesUploaded = 0;
        public int _migrationPackagesSubmitted = 0;
        public int _migrationPackagesCompleted = 0;
        public long _totalItemsMigrated = 0;
        public long _totalFilesMigrated = 0;
        public long _totalListItemsMigrated = 0;
        public long _totalFoldersMigrated = 0;
        public long _totalBytesProcessedDuringMigration = 0;
        /// <summary>
        /// These are flags only; setting either does not stop any work from within this class.
        /// </summary>
        public bool _isJobCancelled = false;
        public bool _isEvalLimitReached = false;
        public string _statusMsg;
        public long _totalFeatures = 0;
        public long _totalCompletedFeatures = 0;
        public long _totalColumns = 0;
        public long _totalCompletedColumns = 0;
        public long _totalContentTypes = 0;
        public long _totalCompletedContentTypes = 0;
        public long _totalViews = 0;
        public long _totalCompletedViews = 0;
        public long _totalPermissions = 0;
        public long _totalCompletedPermissions = 0;
        public string _replicationTitle;
        public string _replicationText;
        /// <summary>
        /// Public field with no underscore and no wrapping property, named the same as its type; it
        /// starts at that enum's zero value.
        /// </summary>
        public ReplicationCategory ReplicationCategory;
        public long _totalCompletedLibraries = 0;
        public long _totalCompletedSites = 0;

        /// <summary>
        /// The four stage states have no initialiser, so each starts at JobStageState's zero value.
        /// </summary>
        public JobStageState _scanStageState;
        public JobStageState _prepareStageState;
        public JobStageState _uploadStageState;
        public JobStageState _migrateStageState;
        public long _totalMigratedWorkFlows = 0;
        public long _totalMigratedWebParts = 0;
        public long _totalMigratedUserAlerts = 0;
        public long _totalMigratedQuickLaunch = 0;
        public long _totalMigratedNavigationService = 0;
        #endregion

        #region constructor
        /// <summary>
        /// Sets only values that differ from a field default, apart from the bandwidth; every
        /// counter is already zero from its initialiser.
        /// </summary>
        public CMPackageCloudUploadStatisticsReport()
        {
            this.AverageUploadBandwidthKbps = 0;
            // Copies Product.TimeStamp and Product.TimestampFolder once, at construction, so the
            // report keeps the values that were current when it was created.
            this.TimestampFolderName = Product.TimeStamp;
            this.TimestampFolderPath = Product.TimestampFolder;
            // Holds StringConstants.Default until a caller sets a real user ID.
            this.PersonalSiteUserID = StringConstants.Default;
            // DateTime.MinValue is the earliest possible DateTime, so any real timestamp assigned
            // later compares greater than this starting value.
            this.LastMessageReceived = DateTime.MinValue;
        }
        #endregion

        public string ProjectName
        {
            get;
            set;
        }

        public string PersonalSiteUserID { get; set; }

        /// <summary>
        /// Neither StartTime nor EndTime is set by the constructor, so both start at
        /// default(DateTime), which equals DateTime.MinValue.
        /// </summary>
        public DateTime StartTime
        {
            get;
            set;
        }

        public DateTime EndTime
        {
            get;
            set;
        }

        public DateTime LastMessageReceived
        {
            get;
            set;
        }

        /// <summary>
        /// Written to XML while TimestampFolderPath below is ignored, so a saved report carries the
        /// folder name but not its full path.
        /// </summary>
        public string TimestampFolderName
        {
            get;
            set;
        }

        /// <summary>
        /// With XmlSerializer an ignored property is neither written nor read, so a report loaded
        /// through the parameterless constructor takes this path from Product.TimestampFolder of
        /// the loading process.
        /// </summary>
        [XmlIgnore]
        public string TimestampFolderPath
        {
            get;
            set;
        }

        /// <summary>
        /// XmlIgnore leaves out only the property; _totalSites is itself a public field, and
        /// XmlSerializer writes public fields too, so the count can still appear under the field's
        /// name.
        /// </summary>
        [XmlIgnore]
        public long TotalSites
        {
            get
            {
                return _totalSites;
            }
            set
            {
                _totalSites = value;
            }
        }

        /// <summary>
        /// Same arrangement as TotalSites: the property is ignored while the public field
        /// _totalLists stays exposed.
        /// </summary>
        [XmlIgnore]
        public long TotalLists
        {
            get
            {
                return _totalLists;
            }
            set
            {
                _totalLists = value;
            }
        }

        /// <summary>
        /// Same arrangement again, with _entities as the exposed public field.
        /// </summary>
        [XmlIgnore]
        public long Entities
        {
            get
            {
                return _entities;
            }
            set
            {
                _entities = value;
            }
        }

        /// <summary>
        /// No property after this point carries XmlIgnore, so with XmlSerializer both a property
        /// and its public backing field are written, giving the same value under two element names.
        /// </summary>
        public long TotalFiles
        {
            get
            {
                return _totalFiles;
            }
            set
            {
                _totalFiles = value;
            }
        }

        public long TotalVersions
        {
            get
            {
                return _totalVersions;
            }
            set
            {
                _totalVersions = value;
            }
        }

        public long TotalAttachments
        {
            get
            {
                return _totalAttachments;
            }
            set
            {
                _totalAttachments = value;
            }
        }

        public long TotalListItems
        {
            get
            {
                return _totalListItems;
            }
            set
            {
                _totalListItems = value;
            }
        }

        /// <summary>
        /// Uploaded and failed are separate counters; nothing here checks that their sum stays
        /// within TotalFiles.
        /// </summary>
        public long TotalFilesUploaded
        {
            get
            {
                return _totalFilesUploaded;
            }
            set
            {
                _totalFilesUploaded = value;
            }
        }

        public long TotalFilesUploadFailed
        {
            get
            {
                return _totalFilesUploadFailed;
            }
            set
            {
                _totalFilesUploadFailed = value;
            }
        }

        public long TotalFilesIgnored
        {
            get
            {
                return _totalFilesIgnored;
            }
            set
            {
                _totalFilesIgnored = value;
            }
        }

        /// <summary>
        /// Processed is its own field, not computed from uploaded, failed and ignored; a caller
        /// that updates one must update the related counters itself.
        /// </summary>
        public long TotalFilesProcessed
        {
            get
            {
                return _totalFilesProcessed;
            }
            set
            {
                _totalFilesProcessed = value;
            }
        }

        /// <summary>
        /// The four file manifest counters are independent: with 10 qualified, 8 succeeded and 1
        /// failed, one file is left unaccounted for and nothing in this class notices.
        /// </summary>
        public long TotalFilesManifestSucceeded
        {
            get
            {
                return _totalFilesManifestSucceeded;
            }
            set
            {
                _totalFilesManifestSucceeded = value;
            }
        }

        public long TotalFilesManifestFailed
        {
            get
            {
                return _totalFilesManifestFailed;
            }
            set
            {
                _totalFilesManifestFailed = value;
            }
        }

        public long TotalFilesManifestQualified
        {
            get
            {
                return _totalFilesManifestQualified;
            }
            set
            {
                _totalFilesManifestQualified = value;
            }
        }

        public long TotalFilesManifestDisqualified
        {
            get
            {
                return _totalFilesManifestDisqualified;
            }
            set
            {
                _totalFilesManifestDisqualified = value;
            }
        }

        public long TotalFolders
        {
            get
            {
                return _totalFolders;
            }
            set
            {
                _totalFolders = value;
            }
        }

        public long TotalFoldersProcessed
        {
            get
            {
                return _totalFoldersProcessed;
            }
            set
            {
                _totalFoldersProcessed = value;
            }
        }

        public long TotalFoldersIgnored
        {
            get
            {
                return _totalFoldersIgnored;
            }
            set
            {
                _totalFoldersIgnored = value;
            }
        }

        /// <summary>
        /// The property name is singular Folder while its field is _totalFoldersManifestSucceeded;
        /// callers and XML element names use the property name as it stands.
        /// </summary>
        public long TotalFolderManifestSucceeded
        {
            get
            {
                return _totalFoldersManifestSucceeded;
            }
            set
            {
                _totalFoldersManifestSucceeded = value;
            }
        }

        public long TotalFoldersManifestFailed
        {
            get
            {
                return _totalFoldersManifestFailed;
            }
            set
            {
                _totalFoldersManifestFailed = value;
            }
        }

        public long TotalFoldersUploaded
        {
            get
            {
                return _totalFoldersUploaded;
            }
            set
            {
                _totalFoldersUploaded = value;
            }
        }

        public long TotalSize
        {
            get
            {
                return _totalSize;
            }
            set
            {
                _totalSize = value;
            }
        }

        /// <summary>
        /// The setter replaces the value with a plain write, while UpdateTotalSizeUploaded adds to
        /// the same field atomically; the getter reads it without Interlocked.Read.
        /// </summary>
        public long TotalSizeUploaded
        {
            get
            {
                return _totalSizeUploaded;
            }
            set
            {
                _totalSizeUploaded = value;
            }
        }

        public long TotalBytesUploaded
        {
            get
            {
                return _totalBytesUploaded;
            }
            set
            {
                _totalBytesUploaded = value;
            }
        }

        /// <summary>
        /// TotalItems is stored on its own, not summed from the file, folder and list item counts.
        /// </summary>
        public long TotalItems
        {
            get
            {
                return _totalItems;
            }
            set
            {
                _totalItems = value;
            }
        }

        public long TotalItemsUploaded
        {
            get
            {
                return _totalItemsUploaded;
            }
            set
            {
                _totalItemsUploaded = value;
            }
        }

        /// <summary>
        /// List item counters mirror the file counters above and, like them, are stored without
        /// cross-checks.
        /// </summary>
        public long TotalListItemsUploaded
        {
            get
            {
                return _totalListItemsUploaded;
            }
            set
            {
                _totalListItemsUploaded = value;
            }
        }

        public long TotalListItemsUploadFailed
        {
            get
            {
                return _totalListItemsUploadFailed;
            }
            set
            {
                _totalListItemsUploadFailed = value;
            }
        }

        public long TotalListItemsIgnored
        {
            get
            {
                return _totalListItemsIgnored;
            }
            set
            {
                _totalListItemsIgnored = value;
            }
        }

        public long TotalListItemsProcessed
        {
            get
            {
                return _totalListItemsProcessed;
            }
            set
            {
                _totalListItemsProcessed = value;
            }
        }

        public long TotalListItemsManifestSucceeded
        {
            get
            {
                return _totalListItemsManifestSucceeded;
            }
            set
            {
                _totalListItemsManifestSucceeded = value;
            }
        }

        public long TotalListItemsManifestFailed
        {
            get
            {
                return _totalListItemsManifestFailed;
            }
            set
            {
                _totalListItemsManifestFailed = value;
            }
        }

        public long TotalListItemsManifestQualified
        {
            get
            {
                return _totalListItemsManifestQualified;
            }
            set
            {
                _totalListItemsManifestQualified = value;
            }
        }

        public long TotalListItemsManifestDisqualified
        {
            get
            {
                return _totalListItemsManifestDisqualified;
            }
            set
            {
                _totalListItemsManifestDisqualified = value;
            }
        }

        /// <summary>
        /// TotalSizeProcessed is its own field, independent of TotalSize and TotalSizeUploaded.
        /// </summary>
        public long TotalSizeProcessed
        {
            get
            {
                return _totalSizeProcessed;
            }
            set
            {
                _totalSizeProcessed = value;
            }
        }

        /// <summary>
        /// UpdateTotalSizeUploaded does not raise this count when its add fails; that path only
        /// writes to the log.
        /// </summary>
        public long TotalErrors
        {
            get
            {
                return _totalErrors;
            }
            set
            {
                _totalErrors = value;
            }
        }

        public long EstimatedTimeToComplete
        {
            get
            {
                return _estimatedTimeToComplete;
            }
            set
            {
                _estimatedTimeToComplete = value;
            }
        }

        public long EstimatedTimeToCompleteByRecentSamples
        {
            get
            {
                return _estimatedTimeToCompleteByRecentSamples;
            }
            set
            {
                _estimatedTimeToCompleteByRecentSamples = value;
            }
        }

        /// <summary>
        /// The only counter kept as an auto-property, so it has no public field and cannot be
        /// passed by ref to Interlocked; the constructor sets it to 0, which is already its
        /// default.
        /// </summary>
        public int AverageUploadBandwidthKbps
        {
            get;
            set;
        }

        public CMPackageCloudUploadStages CurrentStage
        {
            get
            {
                return _currentStage;
            }
            set
            {
                _currentStage = value;
            }
        }

        /// <summary>
        /// Starts as string.Empty from its field initialiser, but the setter accepts null.
        /// </summary>
        public string MigrationJobStatus
        {
            get
            {
                return _migrationJobStatus;
            }
            set
            {
                _migrationJobStatus = value;
            }
        }

        /// <summary>
        /// Created, uploaded, submitted and completed package counts are stored separately; nothing
        /// makes each stay at or below the count before it.
        /// </summary>
        public int MigrationPackagesCreated
        {
            get
            {
                return _migrationPackagesCreated;
            }
            set
            {
                _migrationPackagesCreated = value;
            }
        }

        public int MigrationPackagesUploaded
        {
            get
            {
                return _migrationPackagesUploaded;
            }
            set
            {
                _migrationPackagesUploaded = value;
            }
        }

        public int MigrationPackagesSubmitted
        {
            get
            {
                return _migrationPackagesSubmitted;
            }
            set
            {
                _migrationPackagesSubmitted = value;
            }
        }

        public int MigrationPackagesCompleted
        {
            get
            {
                return _migrationPackagesCompleted;
            }
            set
            {
                _migrationPackagesCompleted = value;
            }
        }

        /// <summary>
        /// Migrated totals are independent of the upload totals above; the class keeps no link
        /// between the two sets of numbers.
        /// </summary>
        public long TotalItemsMigrated
        {
            get
            {
                return _totalItemsMigrated;
            }
            set
            {
                _totalItemsMigrated = value;
            }
        }

        public long TotalFilesMigrated
        {
            get
            {
                return _totalFilesMigrated;
            }
            set
            {
                _totalFilesMigrated = value;
            }
        }

        public long TotalListItemsMigrated
        {
            get
            {
                return _totalListItemsMigrated;
            }
            set
            {
                _totalListItemsMigrated = value;
            }
        }

        public long TotalFoldersMigrated
        {
            get
            {
                return _totalFoldersMigrated;
            }
            set
            {
                _totalFoldersMigrated = value;
            }
        }

        public long TotalBytesProcessedDuringMigration
        {
            get
            {
                return _totalBytesProcessedDuringMigration;
            }
            set
            {
                _totalBytesProcessedDuringMigration = value;
            }
        }

        public bool IsJobCancelled
        {
            get
            {
                return _isJobCancelled;
            }
            set
            {
                _isJobCancelled = value;
            }
        }

        public bool IsEvalLimitReached
        {
            get
            {
                return _isEvalLimitReached;
            }
            set
            {
                _isEvalLimitReached = value;
            }
        }

        /// <summary>
        /// Null until set, since _statusMsg has no initialiser.
        /// </summary>
        public string StatusMsg
        {
            get
            {
                return _statusMsg;
            }
            set
            {
                _statusMsg = value;
            }
        }

        /// <summary>
        /// Each total from here on has a matching completed counter; nothing keeps the completed
        /// value at or below its total.
        /// </summary>
        public long TotalFeatures
        {
            get
            {
                return _totalFeatures;
            }
            set
            {
                _totalFeatures = value;
            }
        }

        public long TotalCompletedFeatures
        {
            get
            {
                return _totalCompletedFeatures;
            }
            set
            {
                _totalCompletedFeatures = value;
            }
        }

        public long TotalColumns
        {
            get
            {
                return _totalColumns;
            }
            set
            {
                _totalColumns = value;
            }
        }

        public long TotalCompletedColumns
        {
            get
            {
                return _totalCompletedColumns;
            }
            set
            {
                _totalCompletedColumns = value;
            }
        }

        public long TotalContentTypes
        {
            get
            {
                return _totalContentTypes;
            }
            set
            {
                _totalContentTypes = value;
            }
        }

        public long TotalCompletedContentTypes
        {
            get
            {
                return _totalCompletedContentTypes;
            }
            set
            {
                _totalCompletedContentTypes = value;
            }
        }

        public long TotalViews
        {
            get
            {
                return _totalViews;
            }
            set
            {
                _totalViews = value;
            }
        }

        public long TotalCompletedViews
        {
            get
            {
                return _totalCompletedViews;
            }
            set
            {
                _totalCompletedViews = value;
            }
        }

        public long TotalPermissions
        {
            get
            {
                return _totalPermissions;
            }
            set
            {
                _totalPermissions = value;
            }
        }

        public long TotalCompletedPermissions
        {
            get
            {
                return _totalCompletedPermissions;
            }
            set
            {
                _totalCompletedPermissions = value;
            }
        }

        /// <summary>
        /// ReplicationTitle and ReplicationText both start null.
        /// </summary>
        public string ReplicationTitle
        {
            get
            {
                return _replicationTitle;
            }
            set
            {
                _replicationTitle = value;
            }
        }

        public string ReplicationText
        {
            get
            {
                return _replicationText;
            }
            set
            {
                _replicationText = value;
            }
        }

        /// <summary>
        /// Completed library and site counts are stored without comparison to TotalLists or
        /// TotalSites.
        /// </summary>
        public long TotalCompletedLibraries
        {
            get
            {
                return _totalCompletedLibraries;
            }
            set
            {
                _totalCompletedLibraries = value;
            }
        }

        public long TotalCompletedSites
        {
            get
            {
                return _totalCompletedSites;
            }
            set
            {
                _totalCompletedSites = value;
            }
        }

        /// <summary>
        /// Stage states are independent; setting one changes neither CurrentStage nor any other
        /// stage state.
        /// </summary>
        public JobStageState ScanStageState
        {
            get
            {
                return _scanStageState;
            }
            set
            {
                _scanStageState = value;
            }
        }

        public JobStageState PrepareStageState
        {
            get
            {
                return _prepareStageState;
            }
            set
            {
                _prepareStageState = value;
            }
        }

        public JobStageState UploadStageState
        {
            get
            {
                return _uploadStageState;
            }
            set
            {
                _uploadStageState = value;
            }
        }

        public JobStageState MigrateStageState
        {
            get
            {
                return _migrateStageState;
            }
            set
            {
                _migrateStageState = value;
            }
        }

        /// <summary>
        /// These five migrated counts have no matching total in this class.
        /// </summary>
        public long TotalMigratedWorkFlows
        {
            get
            {
                return _totalMigratedWorkFlows;
            }
            set
            {
                _totalMigratedWorkFlows = value;
            }
        }

        public long TotalMigratedWebParts
        {
            get
            {
                return _totalMigratedWebParts;
            }
            set
            {
                _totalMigratedWebParts = value;
            }
        }

        public long TotalMigratedUserAlerts
        {
            get
            {
                return _totalMigratedUserAlerts;
            }
            set
            {
                _totalMigratedUserAlerts = value;
            }
        }

        public long TotalMigratedQuickLaunch
        {
            get
            {
                return _totalMigratedQuickLaunch;
            }
            set
            {
                _totalMigratedQuickLaunch = value;
            }
        }

        public long TotalMigratedNavigationService
        {
            get
            {
                return _totalMigratedNavigationService;
            }
            set
            {
                _totalMigratedNavigationService = value;
            }
        }

        /// <param name="path"></param>
        public Task SaveAsync(string path)
        {
            // Builds the target as path plus the name from FileTypeNames.Status; a null path makes
            // Path.Combine throw before any folder is created.
            string file = Path.Combine(path, FileTypeNames.Status);
            // Directory.CreateDirectory also creates missing parent folders, so a nested path
            // works even when only its root exists; this step runs synchronously on the caller's
            // thread before the serializer is called.
            if (!Directory.Exists(path))
            {
                Directory.CreateDirectory(path);
            }
            // The task is handed back unawaited; the caller must await it to know the file has
            // been written.
            return XmlSerializationManager<CMPackageCloudUploadStatisticsReport>.SerializeAsync(this, file);           
        }

        /// <param name="length"></param>
        /// <param name="startTime"></param>
        public void UpdateTotalSizeUploaded(long length , DateTime startTime)
        {
            // Interlocked.Add keeps concurrent calls from losing each other's work: two threads
            // adding 100 and 250 to 1000 always leave 1350. On long overflow it wraps instead of
            // throwing.
            try
            {
                System.Threading.Interlocked.Add(ref _totalSizeUploaded, length);
            }
            catch(Exception Error)
            {
                // A failure is only logged, with the length, startTime in
                // StringConstants.OutputFileNameFormat and the error message; startTime is used
                // nowhere else, and no counter such as TotalErrors is raised.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, typeof(CMPackageCloudUploadStatisticsReport).Name, "UpdateTotalSizeUploaded", new string[] { length.ToString(), startTime.ToString(StringConstants.OutputFileNameFormat), Error.Message });
            }
        }
    }
}
