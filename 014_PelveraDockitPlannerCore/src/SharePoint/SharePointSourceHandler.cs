/*
 * Builds a local SQLite inventory of a SharePoint source, together with pre-validation findings,
 * for a planning job. The constructor starts preparing the registry store and its entity and
 * validator tables. Two feature scans then compare the source web's active features with the
 * feature ids read from a target page, and record missing dependencies in the statistics report,
 * the entity table or the validator audit table. List inventory flows from
 * CommenceEntityPropagationAsync through bufferBlock into a caller-supplied actionBlock.
 * OnPropagateEntityAsync writes a list row and one row per item, and
 * CommenceListItemPropagationAsync reads those rows back so that PropagateEntity can add version
 * and attachment rows. Reader methods rebuild validator and task-history rows as report objects,
 * and most writers execute their inserts one by one and then commit once, passing the last
 * command.
 */
namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    using global::Core.SharePoint;
    using SP = Microsoft.SharePoint.Client;
    using System;
    using System.Collections.Concurrent;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Security.Authentication;
    using System.Security.Policy;
    using System.Text;
    using System.Threading;
    using System.Threading.Tasks;
    using Pelvera.Dockit.Planner.Core.SharePoint;
    using Pelvera.Dockit.Planner.Core.Utilities;
    using Pelvera.DocKIT.Core.Logging;
    using System.Data.SQLite;
    using System.Xml.XPath;
    using System.Threading.Tasks.Dataflow;
    using System.Data.Common;
    using Pelvera.Dockit.Planner.Core.Settings;
    using System.Data.SqlClient;
    using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
    using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
    using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;
    using ISQLiteEntityReadable = Pelvera.DocKIT.Core.Utilities.ISQLiteEntityReadable;


    /// <summary>
    /// Holds the registry, the counters and the pipeline blocks for one job, and the nested classes
    /// below share that state through the handler instance passed to them.
    /// </summary>
    public class SharePointSourceHandler
    {
        public ProjectSettings _jobSettings;
        /// <summary>
        /// Writes audit rows through this handler's _registry, so it can only work once
        /// PrepareAsync or GetPreValidationResultsAsync has assigned that field.
        /// </summary>
        internal ValidatorAuditInformation _validatorAudit;
        public string _jobName;
        string _tableName;
        public string _folderPath;
        public Guid _correlationId;
        public SharePointStatisticsReport _statisticsReport;
        /// <summary>
        /// Not read or written anywhere in this class; callers set and use it directly.
        /// </summary>
        public SharePointRegistry sharePointRegistry;
        int _cancelRequestsCount;
        /// <summary>
        /// Backs both Token and CanProceed; the registry opened in PrepareAsync is also given this
        /// source's token, so cancelling it reaches the store as well.
        /// </summary>
        public CancellationTokenSource _token;
        /// <summary>
        /// Single registry store shared by every writer in this class; it is assigned in
        /// PrepareAsync, or lazily in GetPreValidationResultsAsync when still null.
        /// </summary>
        public SQLiteRegistryService _registry;
        /// <summary>
        /// Running id for rows written to the entity table. Each insert takes Interlocked.Increment
        /// of it, so the first row gets 1, and concurrent callbacks never receive the same id.
        /// </summary>
        long _contentIndex;
        long _contentCount;
        /// <summary>
        /// Counts insert commands issued through the site, list, item, version and missing-feature
        /// paths; the attachment path does not add to it.
        /// </summary>
        long _batchCount;
        /// <summary>
        /// Declared readonly and never assigned in this class, so it keeps its default; the feature
        /// scans use SPClaimsContext.CurrentContext instead.
        /// </summary>
        public readonly SPClaimsContext _context;
        int _versionCount;
        long _totalSize;
        int _attachmentCount;
        int _totalFolders;
        int _totalFiles;
        int _totalListItems;
        /// <summary>
        /// Insert statement for the entity table, rebuilt on each OnPropagateEntityAsync call and
        /// read by that call's traversal callback.
        /// </summary>
        string _insertQueryString;
        /// <summary>
        /// Consumer that CompleteEntityPropagationAsync links bufferBlock to; callers must assign
        /// it before that call.
        /// </summary>
        public ActionBlock<SPListCache> actionBlock;
        public ProjectSettings.ProjectType _projectType = ProjectSettings.ProjectType.DockitMigrator;
        string _settingsFolderPath = string.Empty;

        /// <summary>
        /// Collects unresolved features: the site scan replaces it with display names, while the
        /// web scan appends raw feature ids to it.
        /// </summary>
        public List<string> unresolvedSiteFeaturesList = new List<string>();
        /// <summary>
        /// Feature ids read from the target by either scan. Both scans append to the same list
        /// without clearing it, and every later activity check reads it.
        /// </summary>
        List<string> activatedFeatures = new List<string>();
        // The target's features found by both scans, as the workflow check reads them.
        internal List<string> _siteCollectionActivatedFeatures => activatedFeatures;
        internal List<string> _webActivatedFeatures => activatedFeatures;
        /// <summary>
        /// Not used by the scans below, which each create their own SPFeatureCache.
        /// </summary>
        internal readonly SPFeatureCache _featureCache = new SPFeatureCache();
        internal readonly SharePointLocalization _sharePointLocalization = new SharePointLocalization();
        /// <summary>
        /// Unbounded queue of lists. It has no consumer until CompleteEntityPropagationAsync links
        /// it to actionBlock, so the lists sent earlier wait here.
        /// </summary>
        BufferBlock<SPListCache> bufferBlock = new BufferBlock<SPListCache>();

        /// <summary>
        /// folderPath is the root for the registry sub-folder and settingsFolderPath is where
        /// SPFeatureReader looks for feature definitions. The report's PreValidationResults list is
        /// set after PrepareAsync is started, and the scans add to it.
        /// </summary>
        public SharePointSourceHandler(string folderPath, string settingsFolderPath)
        {
            _folderPath = folderPath;
            _settingsFolderPath = settingsFolderPath;

            _statisticsReport = new SharePointStatisticsReport();
            _token = new CancellationTokenSource();

            _jobSettings = new ProjectSettings();
            _validatorAudit = new ValidatorAuditInformation(this);

            // PrepareAsync is async void, so the constructor returns as soon as its first await
            // yields, and the registry setup carries on in the background.
            this.PrepareAsync();
            _statisticsReport.PreValidationResults = new List<ValidationReport>();
        }

        /// <summary>
        /// Creates a fresh registry for the job. It ensures the storage sub-folder exists, removes
        /// any registry file left at the same path, opens a new store, creates the entity table and
        /// then mounts the validator table. Any failure is only logged, leaving _registry either
        /// null or only partly set up.
        /// </summary>
        private async void PrepareAsync()
        {
            try
            {
                // Only the first call does any work; once _registry is assigned, later calls fall
                // straight through.
                if (_registry == null)
                {
                    string subFolder = Path.Combine(_folderPath, AppGlobalConstants.RegistryStorageFolderName);
                    if (!Directory.Exists(subFolder))
                    {
                        Directory.CreateDirectory(subFolder);
                    }
                    // Deleting the old file means that every handler starts from an empty store
                    // rather than adding rows to an earlier job's rows.
                    if (File.Exists(subFolder + AppGlobalConstants.RegistryStorageSQLiteFileName))
                    {
                        File.Delete(subFolder + AppGlobalConstants.RegistryStorageSQLiteFileName);
                    }

                    _registry = new SQLiteRegistryService(subFolder + AppGlobalConstants.RegistryStorageSQLiteFileName, _token.Token);

                    await _registry.CreateOrOpenRegistryStoreAsync();

                    // SPEntityTable is formatted into the create statement so that the same
                    // template can serve other table names.
                    var sqlTable = AppGlobalConstants.SPEntityTable;
                    var sqlCommand = new SQLiteCommand(string.Format(AppGlobalConstants.SQLiteCreateItemTable, sqlTable));
                    await _registry.ExecuteNonQueryAsync(sqlCommand);
                    await _registry.CommitAsync(sqlCommand);

                    // The validator table is created after the entity table, and both happen on
                    // the same store before any audit row can be registered.
                    await _validatorAudit.MountAsync();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.LogTableIndexTableCreationFailed, ex.Message);
            }
        }

        /// <summary>
        /// Async void, so callers cannot await it: the store is asynchronously closed and then
        /// closed as a store, and nothing happens when no registry was ever created.
        /// </summary>
        public async void CloseSQLiteConnection()
        {
            if (_registry != null)
            {
                await _registry.CloseAsync();
                _registry.CloseStore();
            }
        }

        /// <summary>
        /// Writes one audit row to the validator table. Null webTitle or listTitle make
        /// RegisterAsync throw, because it calls ToString on both.
        /// </summary>
        public async Task WriteInfo(string webTitle, string listTitle, string sourceUrl, string targetUrl, string action, string objectinfo, string status, string remarks, string category)
        {
            // Mounting first makes sure the validator table exists before the insert.
            await _validatorAudit.MountAsync();

            await _validatorAudit.RegisterAsync(new AuditInformation()
            {
                WebTitle = webTitle,
                ListTitle = listTitle,
                SourceUrl = sourceUrl,
                TargetUrl = targetUrl,
                Action = action,
                Object = objectinfo,
                Status = status,
                Remarks = remarks,
                Category = category
            });

            // RegisterAsync does not commit, so this second mount supplies a CommitAsync call
            // after the insert has been executed.
            await _validatorAudit.MountAsync();
        }

        /// <summary>
        /// Creates the validator table and inserts audit rows into it, using the owning handler's
        /// _registry for every statement.
        /// </summary>
        internal sealed class ValidatorAuditInformation
        {
            readonly SharePointSourceHandler _sourceHandler;
            readonly string _insertQueryString;
            readonly string _auditTableName;

            /// <summary>
            /// The insert statement is formatted once from DOPValidatorCreateQuery and the table
            /// name, and reused for every RegisterAsync call.
            /// </summary>
            internal ValidatorAuditInformation(SharePointSourceHandler sourceHandler)
            {
                _sourceHandler = sourceHandler;
                _auditTableName = AppGlobalConstants.ValidatorTable;
                _insertQueryString = string.Format(AppGlobalConstants.DOPValidatorCreateQuery, _auditTableName);
            }

            /// <summary>
            /// Runs the validator create statement and commits it. It returns true when both
            /// succeed, and on any exception it logs, including the table name, and returns false
            /// instead of throwing.
            /// </summary>
            internal async Task<bool> MountAsync()
            {
                bool result = false;
                try
                {
                    var createQuery = new SQLiteCommand(string.Format(AppGlobalConstants.PVSQLiteCreateValidatorTable, _auditTableName));
                    await _sourceHandler._registry.ExecuteNonQueryAsync(createQuery);
                    await _sourceHandler._registry.CommitAsync(createQuery);
                    result = true;
                }
                catch (Exception ex)
                {
                    result = false;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryPreValidator, AppGlobalConstants.LogExceptionDuringValidatorCreation, _auditTableName, ex.Message);
                }

                return result;
            }

            /// <summary>
            /// Binds the nine audit fields as named parameters and returns the execute task without
            /// committing; committing is left to whoever calls next.
            /// </summary>
            internal Task RegisterAsync(AuditInformation auditInfo)
            {
                // WebTitle and ListTitle go through ToString, so a null in either throws here,
                // while the other seven fields are bound as they are.
                var preValidation = new SQLiteCommand(_insertQueryString);
                preValidation.Parameters.AddWithValue(AppGlobalConstants.SQLiteCreateWebTitle, auditInfo.WebTitle.ToString());
                preValidation.Parameters.AddWithValue(AppGlobalConstants.SQLiteCreateListTitle, auditInfo.ListTitle.ToString());
                preValidation.Parameters.AddWithValue(AppGlobalConstants.SQLiteCreateSourceUrl, auditInfo.SourceUrl);
                preValidation.Parameters.AddWithValue(AppGlobalConstants.SQLiteCreateTargetUrl, auditInfo.TargetUrl);
                preValidation.Parameters.AddWithValue(AppGlobalConstants.SQLiteCreateAction, auditInfo.Action);
                preValidation.Parameters.AddWithValue(AppGlobalConstants.SQLiteCreateObject, auditInfo.Object);
                preValidation.Parameters.AddWithValue(AppGlobalConstants.SQLiteCreateStatus, auditInfo.Status);
                preValidation.Parameters.AddWithValue(AppGlobalConstants.SQLiteCreateRemarks, auditInfo.Remarks);
                preValidation.Parameters.AddWithValue(AppGlobalConstants.SQLiteCreateCategory, auditInfo.Category);
                return _sourceHandler._registry.ExecuteNonQueryAsync(preValidation);
            }
        }

        /// <summary>
        /// One validator-table row. The constructor sets every field to an empty string, so
        /// instances built by code never hold null.
        /// </summary>
        internal sealed class AuditInformation : ISQLiteEntityReadable
        {
            public AuditInformation()
            {
                WebTitle = string.Empty;
                ListTitle = string.Empty;
                SourceUrl = string.Empty;
                TargetUrl = string.Empty;
                Action = string.Empty;
                Object = string.Empty;
                Status = string.Empty;
                Remarks = string.Empty;
                Category = string.Empty;
            }

            /// <summary>
            /// Fills the object from the current reader row, looking up each column by name; Action
            /// and Remarks use the LinqProvider field constants rather than the SQLiteCreate names
            /// used for the other fields.
            /// </summary>
            public void ReadEntity(DbDataReader reader)
            {
                WebTitle = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteCreateWebTitle));
                ListTitle = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteCreateListTitle));
                SourceUrl = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteCreateSourceUrl));
                TargetUrl = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteCreateTargetUrl));
                Action = reader.GetString(reader.GetOrdinal(AppGlobalConstants.LinqProviderActionField));
                Object = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteCreateObject));
                Status = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteCreateStatus));
                Remarks = reader.GetString(reader.GetOrdinal(AppGlobalConstants.LinqProviderRemarksField));
                Category = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteCreateCategory));
            }
            public string WebTitle { get; set; }
            public string ListTitle { get; set; }
            public string SourceUrl { get; set; }
            public string TargetUrl { get; set; }
            public string Action { get; set; }
            public string Object { get; set; }
            public string Status { get; set; }
            public string Remarks { get; set; }
            public string Category { get; set; }
        }

        /// <summary>
        /// One task-history row as read back by GetTaskHistoryResultsAsync, with the totals kept as
        /// strings rather than numbers.
        /// </summary>
        internal sealed class TaskHistoryInformation : ISQLiteEntityReadable
        {
            public TaskHistoryInformation()
            {
                TaskName = string.Empty;
                Source = string.Empty;
                Target = string.Empty;
                // Both times default to the local clock at construction and are overwritten when
                // ReadEntity reads a row.
                StartTime = DateTime.Now;
                EndTime = DateTime.Now;
                TotalSize = string.Empty;
                TotalSites = string.Empty;
                TotalLists = string.Empty;
                TotalItems = string.Empty;
                TotalErrors = string.Empty;
            }

            public void ReadEntity(DbDataReader reader)
            {
                TaskName = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteTaskHistoryTaskName));
                Source = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteTaskHistorySource));
                Target = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteTaskHistoryTarget));
                StartTime = reader.GetDateTime(reader.GetOrdinal(AppGlobalConstants.SQLiteTaskHistoryStartTime));
                EndTime = reader.GetDateTime(reader.GetOrdinal(AppGlobalConstants.SQLiteTaskHistoryEndTime));
                TotalSize = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteTaskHistoryTotalSize));
                TotalSites = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteTaskHistoryTotalSites));
                TotalLists = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteTaskHistoryTotalLists));
                TotalItems = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteTaskHistoryTotalItems));
                TotalErrors = reader.GetString(reader.GetOrdinal(AppGlobalConstants.SQLiteTaskHistoryTotalErrors));
            }

            public string TaskName { get; set; }
            public string Source { get; set; }
            public string Target { get; set; }
            public DateTime StartTime { get; set; }
            public DateTime EndTime { get; set; }
            public string TotalSize { get; set; }
            public string TotalSites { get; set; }
            public string TotalLists { get; set; }
            public string TotalItems { get; set; }
            public string TotalErrors { get; set; }
        }


        public string TableName
        {
            get { return _tableName; }
        }

        public string SettingsFolderPath
        {
            get => _settingsFolderPath;
        }

        public Guid CorrelationID
        {
            get
            {
                return _correlationId;
            }
        }

        /// <summary>
        /// True only while no cancel request has been counted and the token source has not been
        /// cancelled.
        /// </summary>
        public bool CanProceed
        {
            get
            {
                return _cancelRequestsCount == 0 && !_token.IsCancellationRequested;
            }
        }

        public CancellationToken Token
        {
            get
            {
                return _token.Token;
            }
        }

        public SharePointStatisticsReport StatisticsReporter
        {
            get { return _statisticsReport; }
            set { _statisticsReport = value; }
        }


        public void CreateBufferBlockAsync(SPListCache listCache, CancellationToken token)
        {

        }
        /// <summary>
        /// Site-collection feature check. It reads the feature ids active on the target page into
        /// activatedFeatures, then walks the source web's active site features. For each feature
        /// missing on the target, it reports the inactive, resolvable dependencies that
        /// ResolveFeatureActivation returns as warnings, report entries and entity-table rows.
        /// Finally it replaces unresolvedSiteFeaturesList with their display names.
        /// </summary>
        public async Task GetAcivatedSiteCollectionFeatureAsync(SPWebCache web, string targetPath, Func<SharePointStatisticsReport, Task> status)
        {
            // Trailing slashes are trimmed before targetPath is formatted into the page address,
            // so "…/site/" and "…/site" request the same page.
            var response = await SPClaimsContext.CurrentContext.GetDocumentAsync(string.Format(AppGlobalConstants.URLInjectDocumentsViews, targetPath.TrimEnd(AppGlobalConstants.ForwardSlash.ToCharArray())), false);
            // Each node matched by the XPath holds one feature whose id sits in a child node; the
            // child's value is appended without trimming or de-duplication.
            var nodes = response.CreateNavigator().Select(AppGlobalConstants.SiteActionsActivateSiteFeatureSelectContent, SPClaimsContext.DefaultNamespaces);
            foreach (XPathNavigator item in nodes)
            {
                activatedFeatures.Add(item.SelectSingleNode(AppGlobalConstants.FeatureUpgraderReaderTreeItemField, SPClaimsContext.DefaultNamespaces).Value);
            }
            // This method's own list of display names, which is assigned to
            // unresolvedSiteFeaturesList only after the whole walk.
            List<string> unresolvedSiteFeatures = new List<string>();
            var featureCache = new SPFeatureCache();
            // The reader is tied to the source context's version and to SettingsFolderPath, and it
            // must be mounted before TryGetDependentFeatures is used.
            var featureReader = new SPFeatureReader(web.Context.Version, this.SettingsFolderPath);

            await featureReader.MountAsync();

            // Runs the same entity-table create statement as PrepareAsync and commits it before
            // any missing-feature row is inserted.
            var sqlCommand = new SQLiteCommand(string.Format(AppGlobalConstants.SQLiteCreateItemTable, AppGlobalConstants.SPEntityTable));
            await this._registry.ExecuteNonQueryAsync(sqlCommand);
                   
            await this._registry.CommitAsync(sqlCommand);

            // If cancellation has already been requested, no features are walked and
            // unresolvedSiteFeaturesList keeps its previous contents.
            if (!_token.IsCancellationRequested)
            {
                string _insertQuery = string.Format(AppGlobalConstants.SQLiteCreateItemInsertTable, AppGlobalConstants.SPEntityTable);
                // The callback runs once per feature id from the source web; Token is passed so
                // that the walk itself can stop on cancellation.
                await web.GetActivatedSiteFeaturesAsync(async (feature) =>
                {
                    // The first check uses the raw id and filters out blanks and ids already
                    // active on the target, ignoring case.
                    if (!string.IsNullOrWhiteSpace(feature) && !activatedFeatures.Contains(feature, StringComparer.InvariantCultureIgnoreCase))
                    {
                        if (!_token.IsCancellationRequested)
                        {
                            try
                            {
                                // The id is trimmed and checked again, so that " abc " is also
                                // matched against an active "ABC".
                                feature = feature.Trim();
                                if (!activatedFeatures.Contains(feature, StringComparer.InvariantCultureIgnoreCase))
                                {
                                    // What gets reported are the feature's own inactive direct
                                    // dependencies returned by the resolver, not the feature id
                                    // itself.
                                    var toActivate = await this.ResolveFeatureActivation(featureReader.TryGetDependentFeatures(feature), targetPath, featureReader);
                                    if (toActivate.Count > 0)
                                    {
                                        // Each missing dependency is inserted on its own, and the
                                        // single commit after the loop passes the last command
                                        // issued.
                                        SQLiteCommand lastCommand = null;
                                        foreach (var unresolvedFeature in toActivate)
                                        {
                                            unresolvedSiteFeatures.Add(featureCache.GetFeatureDisplayName(web.Context, unresolvedFeature, true));
                                            // _totalErrors counts one for each missing dependency,
                                            // not one for each source feature.
                                            Interlocked.Increment(ref _statisticsReport._totalErrors);

                                            // The id is taken before the cancellation check, so
                                            // cancelling here can leave a gap in the entity-table
                                            // ids.
                                            var currentId = Interlocked.Increment(ref _contentIndex);
                                            var command = new SQLiteCommand(_insertQuery);
                                            // This return leaves only the current feature's
                                            // callback, skipping its commit; rows already executed
                                            // for that feature are not committed by this call.
                                            if (_token.IsCancellationRequested)
                                                return;
                                            var preValidation = new ValidationReport();
                                            preValidation.WebTitle = web.Title;
                                            preValidation.ListTitle = "";
                                            preValidation.SourceUrl = web.Url;
                                            preValidation.targetUrl = targetPath;
                                            preValidation.Action = AppGlobalConstants.ValidationMissingFeature;
                                            preValidation.Object = unresolvedFeature;
                                            preValidation.Status = AppGlobalConstants.StatusWarning;
                                            preValidation.Remarks = string.Format(AppGlobalConstants.RemarksMissingFeature, unresolvedFeature);
                                            preValidation.Category = AppGlobalConstants.SitesValidation;

                                            // The report entry is added and status is awaited
                                            // before the row is written, so the caller sees each
                                            // warning as it is found.
                                            _statisticsReport.PreValidationResults.Add(preValidation);
                                            await status(_statisticsReport);

                                            // The web id fills both the site and list id
                                            // parameters, because a feature row belongs to the web
                                            // and not to a list.
                                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemIdParameter, currentId);
                                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSourceIndexParameter, AppGlobalConstants.SPSyncWeb);
                                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSourceAddressParameter, web.Url);
                                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemDestinationAddressParameter, targetPath);
                                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteSiteWebIdParameter, web.ID.ToString());
                                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteListListIdParameter, web.ID.ToString());
                                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteValidationItemTitleParameter, unresolvedFeature.ToString());
                                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemActionParameter, AppGlobalConstants.SPImportErrorLog);
                                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemStatusParameter, AppGlobalConstants.SPImportError);
                                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemRemarkParameter, "");
                                            Interlocked.Increment(ref _batchCount);

                                            await _registry.ExecuteNonQueryAsync(command);
                                            lastCommand = command;
                                        }

                                        // Reached only when toActivate is non-empty and the loop
                                        // ran to its end, so lastCommand is set.
                                        await _registry.CommitAsync(lastCommand);
                                    }

                                }
                            }
                            catch (Exception _exception)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.SPSiteFeatureResolution, _exception.Message);
                            }
                        }
                    }
                }, Token);
                // Assigning here replaces the list, so ids appended to it earlier by
                // GetActivatedWebFeatureAsync are dropped.
                this.unresolvedSiteFeaturesList = unresolvedSiteFeatures;
            }
        }

        /// <summary>
        /// Web-scoped counterpart of the site check. It reads the target's features in the same way
        /// and resolves the source web's active web features against them, but it records the
        /// findings in the validator audit table rather than in the entity table, sets the report's
        /// feature-validation flags and counters, and finally marks feature validation complete.
        /// </summary>
        public async Task GetActivatedWebFeatureAsync(SPWebCache web, string targetPath, Func<SharePointStatisticsReport, Task> status)
        {
            var featureReader = new SPFeatureReader(web.Context.Version, this.SettingsFolderPath);
            var featureCache = new SPFeatureCache();
            // Uses the same page and XPath as the site scan, so calling both appends the target's
            // ids to activatedFeatures twice.
            var response = await SPClaimsContext.CurrentContext.GetDocumentAsync(string.Format(AppGlobalConstants.URLInjectDocumentsViews, targetPath.TrimEnd(AppGlobalConstants.ForwardSlash.ToCharArray())), false);
            var nodes = response.CreateNavigator().Select(AppGlobalConstants.SiteActionsActivateSiteFeatureSelectContent, SPClaimsContext.DefaultNamespaces);
            foreach (XPathNavigator item in nodes)
            {
                activatedFeatures.Add(item.SelectSingleNode(AppGlobalConstants.FeatureUpgraderReaderTreeItemField, SPClaimsContext.DefaultNamespaces).Value);
            }
            // The reader is mounted after the target ids are read but before any dependency lookup
            // needs it.
            await featureReader.MountAsync();
            List<string> unresolvedWebFeatures = new List<string>();


            // Ensures the validator table exists before the audit rows are registered below.
            await _validatorAudit.MountAsync();

            // For each source feature the callback repeats the site scan's blank, active and
            // trimmed-id filters before resolving the feature's dependencies.
            await web.GetActivatedWebFeaturesAsync(async (feature) =>
            {
                if (!string.IsNullOrWhiteSpace(feature) && !activatedFeatures.Contains(feature, StringComparer.InvariantCultureIgnoreCase))
                {
                    if (!_token.IsCancellationRequested)
                    {
                        try
                        {
                            feature = feature.Trim();
                            if (!activatedFeatures.Contains(feature, StringComparer.InvariantCultureIgnoreCase))
                            {
                                var toActivate = await this.ResolveFeatureActivation(featureReader.TryGetDependentFeatures(feature), targetPath, featureReader);
                                if (toActivate.Count > 0)
                                {
                                    foreach (var unresolvedFeature in toActivate)
                                    {
                                        // Display names are gathered in unresolvedWebFeatures, a
                                        // list that is not read after the walk.
                                        unresolvedWebFeatures.Add(featureCache.GetFeatureDisplayName(web.Context, unresolvedFeature, false));
                                        // Raw dependency ids are appended to the shared list that
                                        // the site scan assigns, so its final contents depend on
                                        // which scan runs last.
                                        unresolvedSiteFeaturesList.Add(unresolvedFeature);
                                        // Both the failed-items flag and its counter are set for
                                        // each missing dependency, so a single feature with three
                                        // missing dependencies adds 3.
                                        _statisticsReport._isFeatureValidationHasFaileditems = true;
                                        Interlocked.Increment(ref _statisticsReport._totalErrors);
                                        Interlocked.Increment(ref _statisticsReport._featureValidationFaileditems);

                                        var currentId = Interlocked.Increment(ref _contentIndex);
                                        // As in the site scan, the id has already been taken when
                                        // cancellation ends the callback early.
                                        if (_token.IsCancellationRequested)
                                            return;
                                        var preValidation = new ValidationReport();
                                        preValidation.WebTitle = web.Title;
                                        preValidation.ListTitle = "";
                                        preValidation.SourceUrl = web.Url;
                                        preValidation.targetUrl = targetPath;
                                        preValidation.Action = AppGlobalConstants.ValidationMissingFeature;
                                        preValidation.Object = unresolvedFeature;
                                        preValidation.Status = AppGlobalConstants.StatusWarning;
                                        preValidation.Remarks = string.Format(AppGlobalConstants.RemarksMissingFeature, unresolvedFeature);
                                        preValidation.Category = AppGlobalConstants.SitesValidation;

                                        _statisticsReport.PreValidationResults.Add(preValidation);
                                        await status(_statisticsReport);


                                        // RegisterAsync executes the insert without committing it;
                                        // the MountAsync call after the walk is the next commit
                                        // issued.
                                        await _validatorAudit.RegisterAsync(new AuditInformation()
                                        {
                                            WebTitle = web.Title,
                                            ListTitle = "",
                                            SourceUrl = web.Url,
                                            TargetUrl = targetPath,
                                            Action = AppGlobalConstants.ValidationMissingFeature,
                                            Object = web.Title,
                                            Status = AppGlobalConstants.StatusWarning,
                                            Remarks = string.Format(AppGlobalConstants.RemarksMissingFeature, unresolvedFeature),
                                            Category = AppGlobalConstants.SitesValidation
                                        });
                                    }

                                }

                            }
                        }
                        catch (Exception _exception)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.SPWebFeatureResolutionFailed, _exception.Message);
                        }
                    }
                }
            }, Token);

            // Runs the validator create statement again, which also issues a CommitAsync after all
            // the audit inserts of the walk.
            await _validatorAudit.MountAsync();

            // Set even when the walk ended early through cancellation or logged errors.
            _statisticsReport._isFeatureValidationCompleted = true;
        }

        /// <summary>
        /// Returns the direct dependencies of featureInfo that are inactive on the target, are not
        /// hidden, and have no unresolved dependencies of their own.
        /// </summary>
        private async Task<List<string>> ResolveFeatureActivation(FeatureInfo featureInfo, string targetPath, SPFeatureReader reader)
        {
            // Collects the features to report for this level of the dependency tree.
            List<string> result = new List<string>();
            // Only direct dependencies are returned: deeper levels decide whether a dependency
            // qualifies, but they never add their own ids here.
            foreach (var featureId in featureInfo.Dependencies)
            {
                // Dependencies already active on the target, ignoring case, are skipped without
                // any lookup.
                if (!activatedFeatures.Contains(featureId, StringComparer.InvariantCultureIgnoreCase))
                {
                    try
                    {
                        // Throws when the dependency has no definition in the reader, and the
                        // catch below then reports it as unresolved.
                        var fInfo = reader.TryGetDependentFeatures(featureId);
                        List<string> unresolvedFeatures = new List<string>();
                        // Recursion happens only when the dependency has dependencies of its own.
                        // For example, A needs B and C, C is inactive and not hidden, and C needs
                        // D, which is inactive. D comes back from the recursion, so C's list is
                        // non-empty, C is not added, and A's result stays empty.
                        if (fInfo.Dependencies.Count() > 0)
                        {
                            unresolvedFeatures = await this.ResolveFeatureActivation(fInfo, targetPath, reader);
                        }
                        // A hidden dependency is never added, even when every dependency of its
                        // own is satisfied.
                        if (unresolvedFeatures.Count == 0 && !fInfo.IsHiddenFeature)
                        {
                            // This check is case-sensitive, unlike the one above, so it only
                            // filters ids that match exactly.
                            if (!activatedFeatures.Contains(featureId))
                            {
                                result.Add(featureId);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.SPWebSiteFeatureResolution, ex.Message);
                        // Features missing from the feature folder are still reported as unresolved.
                        if (!result.Contains(featureId)) { result.Add(featureId); }
                        continue;
                    }
                }
            }
            // An empty list means that every direct dependency is active, hidden, or blocked by
            // unresolved dependencies of its own.
            return result;
        }

        /// <summary>
        /// Queues a list for the dataflow pipeline. Items wait in bufferBlock until
        /// CompleteEntityPropagationAsync hands them to actionBlock.
        /// </summary>
        public Task CommenceEntityPropagationAsync(SPListCache list)
        {
            // While bufferBlock is unbounded and not completed, SendAsync finishes at once with
            // true; after CompleteEntityPropagationAsync has completed it, the result is false and
            // the list is dropped.
            return bufferBlock.SendAsync(list);

        }

        /// <summary>
        /// Links bufferBlock to actionBlock, so the queued lists drain into it and completion
        /// passes on; actionBlock must be assigned before this is called.
        /// </summary>
        public Task CompleteEntityPropagationAsync()
        {
            // Linking here releases every queued list to actionBlock, and PropagateCompletion
            // makes actionBlock complete once the buffer has emptied.
            bufferBlock.LinkTo(actionBlock, new DataflowLinkOptions { PropagateCompletion = true });
            // After Complete no new lists are accepted, and the buffer's completion waits only
            // until the queued lists have been handed over.
            bufferBlock.Complete();
            // The returned task ends when actionBlock has processed every list, which is later
            // than the buffer's own completion.
            return Task.WhenAll(bufferBlock.Completion, actionBlock.Completion);
        }

        /// <summary>
        /// Writes one site-table row for the web, creating the site table first when it is missing.
        /// A null web writes nothing, and any failure is logged rather than thrown.
        /// </summary>
        public async Task GetWebInfoAsync(SPWebCache web)
        {
            try
            {

                if (web != null)
                {

                    // Checking for the table before creating it keeps a second call from issuing
                    // the create statement again.
                    bool table1Exists = await _registry.CheckIfTableExistsAsync(AppGlobalConstants.SPSiteTable);

                    if (!table1Exists)
                    {
                        var sqlCommand = new SQLiteCommand(string.Format(AppGlobalConstants.SQLiteCreateSiteTable, AppGlobalConstants.SPSiteTable));
                        await _registry.ExecuteNonQueryAsync(sqlCommand);
                        await _registry.CommitAsync(sqlCommand);
                    }

                    // This insert is executed and then committed on its own, so each web's row is
                    // committed as soon as it is written.
                    var insertQuery = string.Format(AppGlobalConstants.SQLiteInsertSiteTable, AppGlobalConstants.SPSiteTable);
                    var webCommand = new SQLiteCommand(insertQuery);
                    webCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteWebIdParameter, web.ID.ToString());
                    webCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteSiteWebUrlParameter, web.Url);
                    webCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteWebTitleParameter, web.Title);
                    webCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteSiteWebPropsTitleParameter, web.Title);
                    webCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteSiteWebServerRelativeUrlParameter, web.ServerRelativeUrl);
                    // The web id is bound under two parameter names, and the source-site url is
                    // always an empty string.
                    webCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteSiteWebIdParameter, web.ID.ToString());
                    webCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteSiteWebSourceSiteUrlParameter, "");

                    Interlocked.Increment(ref _batchCount);

                    await _registry.ExecuteNonQueryAsync(webCommand);
                    await _registry.CommitAsync(webCommand);
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.SPSiteInformationCoomenting, exception.Message);
            }
        }
        /// <summary>
        /// Inventories one list. It writes the list's row, then, for generic lists and document
        /// libraries only, traverses every folder and item, adding to the report counters and
        /// writing one entity-table row per entry, and commits once when the traversal is done.
        /// Errors are logged, and the shared report is returned either way.
        /// </summary>
        public async Task<SharePointStatisticsReport> OnPropagateEntityAsync(SPListCache list, CancellationToken cancelToken, Func<SharePointStatisticsReport, Task> status)
        {
            try
            {
                // The list table is created lazily, like the site table in GetWebInfoAsync.
                bool table1Exists = await _registry.CheckIfTableExistsAsync(AppGlobalConstants.SPListTable);

                if (!table1Exists)
                {
                    var sqlCommand = new SQLiteCommand(string.Format(AppGlobalConstants.SQLiteCreateListTable, AppGlobalConstants.SPListTable));
                    await _registry.ExecuteNonQueryAsync(sqlCommand);
                    await _registry.CommitAsync(sqlCommand);
                }

                // list is dereferenced here, so a null list throws before the null check below and
                // ends up in the catch.
                var insertQuery = string.Format(AppGlobalConstants.SQLiteInsertListTable, AppGlobalConstants.SPListTable);
                var listCommand = new SQLiteCommand(insertQuery);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteWebIdParameter, list.ParentWeb.ID.ToString());
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteSiteWebUrlParameter, list.ParentWeb.Url);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteListListUrlParameter, list.ServerRelativeUrl);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteListListIdParameter, list.ID.ToString());
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteListTitleParameter, list.Title);
                // The base type's name is stored in both template columns.
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteListTempLateParameter, list.BaseType.ToString());
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteListTempLatePropsParameter, list.BaseType.ToString());
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteListSourceListUrlParameter, "");


                Interlocked.Increment(ref _batchCount);

                await _registry.ExecuteNonQueryAsync(listCommand);
                await _registry.CommitAsync(listCommand);

                // The shared field is reset on every call, and it is the same statement
                // PrepareAsync's table expects.
                _insertQueryString = string.Format(AppGlobalConstants.SQLiteCreateItemInsertTable, AppGlobalConstants.SPEntityTable);
                if (list != null)
                {
                    // Other base types get only the list row and no item rows.
                    if (list.BaseType == SPListBase.List || list.BaseType == SPListBase.DocumentLibrary)
                    {
                        // The traversal callback overwrites this with each insert it issues, so
                        // the commit after the traversal passes the last one; if no items are
                        // visited, null is passed.
                        SQLiteCommand lastIssuedCommand = null;
                        // The callback runs once per folder or item visited, receiving its info
                        // and relative url.
                        var traversor = new SharePointTraversor(list, true, list.ServerRelativeUrl, async (SPListItemInfo item, string relativeUrl) =>
                        {
                            // Update the counter.
                            if (item.IsFolder)
                            {
                                Interlocked.Increment(ref _statisticsReport._totalFolders);
                            }
                            else
                            {
                                // Non-folders count as files only in document libraries, and as
                                // list items in any other list.
                                switch (item.ContainingList.BaseType)
                                {
                                    case SPListBase.DocumentLibrary:
                                        Interlocked.Increment(ref _statisticsReport._totalFiles);
                                        break;

                                    default:
                                        Interlocked.Increment(ref _statisticsReport._totalListItems);
                                        break;
                                }
                            }

                            // Every entry's size is added, folders included, so _totalSize counts
                            // the current content here; versions add to it later in
                            // PropagateEntity.
                            Interlocked.Add(ref _statisticsReport._totalSize, item.Size);

                            // The status task is not awaited, so a slow status handler does not
                            // hold up the traversal.
                            status(_statisticsReport);

                            // Row ids come from the same counter as the missing-feature rows, so
                            // the two kinds of row never share an id.
                            var currentId = Interlocked.Increment(ref _contentIndex);
                            var command = new SQLiteCommand(_insertQueryString);
                            // SPSyncList marks these rows as list entries, and
                            // CommenceListItemPropagationAsync's select reads them back by list
                            // id.
                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSourceIndexParameter, AppGlobalConstants.SPSyncList);
                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemIdParameter, currentId);
                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteSiteWebIdParameter, list.ParentWeb.ID.ToString());
                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteListListIdParameter, list.ID.ToString());
                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemTitleParameter, item.Title);
                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemListItemIdParameter, item.ID.ToString());
                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSourceAddressParameter, item.Url);
                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemIsFolderParameter, item.IsFolder);
                            command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSizeParameter, item.Size);

                            Interlocked.Increment(ref _batchCount);

                            await _registry.ExecuteNonQueryAsync(command);

                            lastIssuedCommand = command;

                            await Task.Delay(1);
                        });
                        // The callback runs through the traversal, and cancelToken is passed so
                        // that the traversal can stop part way.
                        await traversor.TraverseAsync(list, false, cancelToken);

                        // This commit covers all the item inserts executed during the traversal.
                        await _registry.CommitAsync(lastIssuedCommand);
                    }
                }

            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.SPListInformationCoomenting, exception.Message);
            }

            // The handler's shared report is returned, not a copy, so callers see the later
            // updates too.
            return _statisticsReport;
        }

        /// <summary>
        /// Reads this list's entity rows back from the registry and passes them one at a time to
        /// PropagateEntity through a dataflow pair. The reader waits on the single-slot action
        /// block, so only one row is in flight while the registry reader runs. It always returns
        /// the shared report, and an outer failure is only logged.
        /// </summary>
        public async Task<SharePointStatisticsReport> CommenceListItemPropagationAsync(SPListCache sourceList, CancellationToken token, Func<SharePointStatisticsReport, Task> status)
        {
            // The list id is formatted straight into the read query, so only the rows written for
            // this list are returned.
            string selectQuery = string.Format((AppGlobalConstants.SQLiteReadEntity), sourceList.ID);
            try
            {
                // An unbounded buffer that feeds the action block below through a link.
                var entities = new BufferBlock<SharePointEntityInfo>();
                // BoundedCapacity and MaxDegreeOfParallelism of 1 make the link hand over one
                // entity at a time, so SendAsync on the buffer waits while PropagateEntity is
                // busy; an entity that arrives while _registry.CanProceed is false is taken and
                // skipped.
                var propagateEntityAction = new ActionBlock<SharePointEntityInfo>(async (entity) =>
                {
                    if (_registry.CanProceed)
                    {
                        try
                        {
                            await PropagateEntity(entity.ImportItemEntity, sourceList, token, status);
                            LogService.Trace(() =>
                            {
                                LogService.ActiveLogWriter.WriteLine(sourceList.ID, AppGlobalConstants.CategoryList, AppGlobalConstants.SPPropgationListOfEntityFinished);
                            });
                        }
                        catch (Exception exception)
                        {
                            LogService.ActiveLogWriter.WriteError(sourceList.ID, AppGlobalConstants.CategoryList, AppGlobalConstants.SPListEntityPropagating, exception.Message);
                        }
                    }
                }, new ExecutionDataflowBlockOptions { BoundedCapacity = 1, MaxDegreeOfParallelism = 1 });

                // PropagateCompletion lets completing the buffer also complete the action block
                // once it has run out of work.
                entities.LinkTo(propagateEntityAction, new DataflowLinkOptions { PropagateCompletion = true });

                // Counts the rows read, for log messages only; a row whose send fails still
                // counts.
                int recordIndex = 0;
                // The callback runs once per row read, with the row already built as an
                // SPItemEntity.
                int itemCount = await _registry.ExecuteReaderAsync<SPItemEntity>(new SQLiteCommand(selectQuery), async (entity) =>
                {
                    try
                    {
                        recordIndex++;
                        // Awaiting SendAsync respects the action block's capacity, and false means
                        // the entity was declined.
                        bool isSuccess = await entities.SendAsync(new SharePointEntityInfo(entity, entity.ItemRelativeUrl));
                        if (isSuccess)
                        {
                            LogService.Trace(() =>
                            {
                                LogService.ActiveLogWriter.WriteLine(sourceList.ID, AppGlobalConstants.CategoryList, AppGlobalConstants.SPCommenceListBufferingOfSourceListItem, recordIndex.ToString(), entity.ItemRelativeUrl);
                            });
                        }
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(sourceList.ID, AppGlobalConstants.CategoryList, AppGlobalConstants.SPBufferingPropagationListEntity, entity.ItemRelativeUrl, recordIndex.ToString(), exception.Message);
                    }
                    // The callback's result is the registry's CanProceed, handed back to
                    // ExecuteReaderAsync after each row.
                    return _registry.CanProceed;
                });
                // Completion is only requested after the reader has finished, so every row sent is
                // still processed.
                entities.Complete();
                // Waits for both blocks, so the method only returns once every entity sent has
                // been propagated or skipped.
                await Task.WhenAll(entities.Completion, propagateEntityAction.Completion);
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.SPTargetedCSOMCallsCompletion, exception.Message);
            }
            return _statisticsReport;
        }

        /// <summary>
        /// Adds version rows or attachment rows for one non-folder entity: versions for document
        /// libraries with versioning enabled, attachments for other list types with attachments
        /// enabled. Every other case writes nothing.
        /// </summary>
        internal async Task PropagateEntity(SPItemEntity entity, SPListCache list, CancellationToken token, Func<SharePointStatisticsReport, Task> status)
        {
            // Folders are skipped entirely, since they have neither versions nor attachments to
            // record.
            if (!entity.IsFolder)
            {
                // The entity table is created here when missing, so this method also works on a
                // store that has not been prepared.
                bool table1Exists = await _registry.CheckIfTableExistsAsync(AppGlobalConstants.SPEntityTable);

                if (!table1Exists)
                {
                    var sqlCommand = new SQLiteCommand(string.Format(AppGlobalConstants.SQLiteCreateItemTable, AppGlobalConstants.SPEntityTable));
                    await _registry.ExecuteNonQueryAsync(sqlCommand);
                    await _registry.CommitAsync(sqlCommand);
                }

                var insertQuery = string.Format(AppGlobalConstants.SQLiteCreateItemInsertTable, AppGlobalConstants.SPEntityTable);
                // Starts as an empty command, so if no version or attachment is found, the commit
                // below is passed this unused command.
                SQLiteCommand latestCommand = new SQLiteCommand();
                // Because the relative part starts with a slash, it replaces the whole path of the
                // web's url, so ItemRelativeUrl must be relative to the server root and not to the
                // web.
                var url = new Uri(new Uri(list.ParentWeb.Url), AppGlobalConstants.ForwardSlash + entity.ItemRelativeUrl);

                // A document library without versioning, or a list without attachments, falls
                // through both branches and writes nothing.
                if (list.BaseType == SPListBase.DocumentLibrary && list.EnableVersioning)
                {
                    // The callback runs once per version returned for the item url, and token is
                    // passed through.
                    await list.GetVersionAsync(list, url.ToString(), async (version) =>
                    {
                        // Only older versions count, because the current version is the item
                        // itself, already counted during the traversal.
                        if (!version.Latest)
                        {
                            Interlocked.Increment(ref _statisticsReport._totalVersions);
                        }

                        // Likewise, only older versions add their size, since
                        // OnPropagateEntityAsync already added item.Size for the current content.
                        if (!version.Latest)
                        {
                            Interlocked.Add(ref _statisticsReport._totalSize, version.Size);
                        }

                        await status(_statisticsReport);

                        // Each blob name combines the web, list, item and version ids, so two
                        // versions of one item never share a name.
                        var blobName = string.Format(AppGlobalConstants.BlobNameFormatWithVersion, entity.WebId, entity.ListId, entity.ItemId, version.VersionId);
                        LogService.Trace(() =>
                        {
                            LogService.ActiveLogWriter.WriteLine(CorrelationID, AppGlobalConstants.CategoryPropagation, AppGlobalConstants.SPVersionDetails, entity.ItemRelativeUrl, version.VersionId, version.Url, version.Size.ToString(), blobName);
                        });

                        var currentId = Interlocked.Increment(ref _contentIndex);
                        var command = new SQLiteCommand(insertQuery);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSourceIndexParameter, entity.SourceIndex);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemIdParameter, currentId);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSourceAddressParameter, entity.ItemRelativeUrl);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSourceVersionAddressParameter, version.Url);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemBlobNameParameter, blobName);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSizeParameter, version.Size);
                        // The latest version is stored with marker 1 and older ones with 0, and
                        // none of these rows is marked as an attachment.
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemIsCurrentMarkerParameter, version.Latest ? 1 : 0);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemIsAttachmentMarkerParameter, 0);

                        Interlocked.Increment(ref _batchCount);

                        await _registry.ExecuteNonQueryAsync(command);
                        latestCommand = command;

                    }, token);
                    // This single commit covers all the version inserts, passing the last command
                    // issued.
                    await _registry.CommitAsync(latestCommand);

                }
                else if (list.BaseType != SPListBase.DocumentLibrary && list.EnableAttachment)
                {
                    // The callback runs once per attachment url of the item, looked up by its id.
                    await list.GetAttachmentAsync(entity.ItemId.ToString(), async (attachment) =>
                    {
                        var dictionary = new Dictionary<string, string>();
                        // The file name is the last non-empty segment of the url:
                        // "Lists/Tasks/Attachments/7/report.pdf" splits into five parts and gives
                        // "report.pdf"; a trailing slash changes nothing, because empty parts are
                        // removed.
                        var fileName = attachment.Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries).LastOrDefault();
                        // The same blob-name format as versions is used, with the file name taking
                        // the version slot.
                        var blobName = string.Format(AppGlobalConstants.BlobNameFormatWithVersion, entity.WebId, entity.ListId, entity.ItemId, fileName);
                        dictionary.Add(blobName, attachment);
                        Interlocked.Increment(ref _statisticsReport._totalAttachments);
                        await status(_statisticsReport);

                        LogService.Trace(() =>
                        {
                            LogService.ActiveLogWriter.WriteLine(CorrelationID, AppGlobalConstants.SPVersionDetails, AppGlobalConstants.SPAttachmentRegistered, attachment, blobName);
                        });

                        var currentId = Interlocked.Increment(ref _contentIndex);
                        var command = new SQLiteCommand(insertQuery);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSourceIndexParameter, entity.SourceIndex);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemIdParameter, currentId);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSourceAddressParameter, entity.ItemRelativeUrl);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSourceVersionAddressParameter, attachment);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemBlobNameParameter, blobName);
                        // Attachments are stored with size 0 and with both the current and the
                        // attachment marker set to 1, and they do not add to _totalSize.
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemSizeParameter, 0);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemIsCurrentMarkerParameter, 1);
                        command.Parameters.AddWithValue(AppGlobalConstants.SQLiteItemIsAttachmentMarkerParameter, 1);
                        await _registry.ExecuteNonQueryAsync(command);
                        latestCommand = command;

                    }, token);

                    // This single commit covers all the attachment inserts.
                    await _registry.CommitAsync(latestCommand);
                }
            }
        }

        /// <summary>
        /// Turns per-version property maps into version infos: the first entry is taken as the
        /// latest and added first, then the remaining entries follow in reverse order. It returns
        /// false only when an exception escapes, and entries whose info cannot be built are left
        /// out.
        /// </summary>
        private bool PopulateVersionStack(SPEntity entity, List<SPListItemVersionInfo> versions, Dictionary<string, Dictionary<string, string>> itemProperties)
        {
            bool success = true;
            try
            {
                // For an empty map this is the default pair with a null key and a null value;
                // CreateListItemVersionInfo then fails internally and returns null, so nothing is
                // added and the result is still true.
                var latestVersion = itemProperties.FirstOrDefault();
                var listItemVersionInfo = this.CreateListItemVersionInfo(entity, latestVersion.Key, true, latestVersion.Value);
                if (listItemVersionInfo != null)
                {
                    versions.Add(listItemVersionInfo);
                }

                // Example: keys in the order 3.0, 1.0, 2.0 give 3.0 first, then 2.0 and 1.0,
                // because the entries left after removing 3.0 are reversed.
                foreach (var version in (from m in itemProperties where m.Key != latestVersion.Key select m).Reverse())
                {
                    // The latest key has been filtered out, so isLatest is always false for these
                    // entries.
                    var listItemVersionInfo2 = this.CreateListItemVersionInfo(entity, version.Key, latestVersion.Key == version.Key, version.Value);
                    if (listItemVersionInfo2 != null)
                    {
                        versions.Add(listItemVersionInfo2);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.SPVersionPooling, ex.Message);
                success = false;
            }
            return success;
        }

        /// <summary>
        /// Builds one version info from a property map, taking the modified time and the editor
        /// from it. It returns null when any exception occurs, for example when properties is null.
        /// </summary>
        private SPListItemVersionInfo CreateListItemVersionInfo(SPEntity entity, string version, bool isLatest, Dictionary<string, string> properties)
        {
            SPListItemVersionInfo spListItemVersionInfo = null;
            try
            {
                string input = string.Empty;
                // Used as the timestamp when the modified property is missing or blank.
                DateTime utcNow = DateTime.UtcNow;
                // A present, non-blank value is parsed with the invariant culture and treated as
                // UTC; only a value that fails to parse reaches the error branch.
                if (properties.TryGetValue(AppGlobalConstants.PropertyModifiedContent, out input) && !string.IsNullOrWhiteSpace(input) && !DateTime.TryParse(input, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out utcNow))
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryPropagation, AppGlobalConstants.SPVersionCreation, AppGlobalConstants.PropertyModifiedContent, version, input);
                    // A failed TryParse has already set utcNow to DateTime.MinValue, so the
                    // current UTC time is assigned again here.
                    utcNow = DateTime.UtcNow;
                }
                string text = string.Empty;
                string value = string.Empty;
                // The editor stays empty when the property is missing or blank.
                if (properties.TryGetValue(AppGlobalConstants.PropertyEditorContentName, out text) && !string.IsNullOrWhiteSpace(text))
                {
                    // Keeps the text after the last '#': "12;#Site Owner" gives "Site Owner", and
                    // a value with no '#' is kept whole.
                    value = text.Split(new char[]
                    {
                '#'
                    }).LastOrDefault<string>();
                }
                // The size is fixed at 0 here; only the version key, url, latest flag, timestamp
                // and editor come from the inputs.
                spListItemVersionInfo = new SPListItemVersionInfo(version, entity.ItemRelativeUrl, 0L, isLatest, utcNow, value);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.SPVersionCreation, ex.Message);
            }
            return spListItemVersionInfo;
        }

        public int VersionCount
        {
            get { return _versionCount; }
            set { _versionCount = value; }
        }

        public long TotalSize
        {
            get { return _totalSize; }
            set { _totalSize = value; }
        }

        public int AttachmentCount
        {
            get { return _attachmentCount; }
            set { _attachmentCount = value; }
        }


        public int TotalFolders
        {
            get { return _totalFolders; }
            set { _totalFolders = value; }
        }

        public int TotalFiles
        {
            get { return _totalFiles; }
            set { _totalFiles = value; }
        }

        public int TotalListItems
        {
            get { return _totalListItems; }
            set { _totalListItems = value; }
        }

        /// <summary>
        /// Reads the validator rows back as ValidationReport objects, optionally filtered by value.
        /// It returns an empty list when the validator table does not exist, and the rows gathered
        /// so far if reading fails, since failures are only logged.
        /// </summary>
        public async Task<List<ValidationReport>> GetPreValidationResultsAsync(CancellationToken cancelToken, string value)
        {
            // A registry is created here only when none exists yet, so this method also works on a
            // handler whose preparation did not assign one.
            if (_registry == null)
            {
                _registry = new SQLiteRegistryService(_folderPath + AppGlobalConstants.RegistryStorageSQLiteFileName, cancelToken);
            }

            await _registry.CreateOrOpenRegistryStoreAsync();

            string strQuery = string.Empty;
            bool table1Exists = await _registry.CheckIfTableExistsAsync(AppGlobalConstants.ValidatorTable);
            // This local shadows the field, so the results are built in a fresh report, and the
            // handler's own report is left untouched.
            var _statisticsReport = new SharePointStatisticsReport();
            _statisticsReport._preValidationResults = new List<ValidationReport>();

            List<AuditInformation> _prevalidationresults = new List<AuditInformation>();


            // A missing table is not an error, and an empty list is returned without reading
            // anything.
            if (!table1Exists)
            {
                return _statisticsReport._preValidationResults;
            }

            // With no filter, the base read query is simply closed by the filter ending.
            if (string.IsNullOrEmpty(value))
            {
                strQuery = AppGlobalConstants.SQLiteReadValidatorTable + AppGlobalConstants.SQLFilterClauseEnding;
            }
            else
            {
                // The value is placed between the read query and its ending, with each single
                // quote doubled, so "Team's Site" becomes "Team''s Site" and stays inside a quoted
                // literal.
                strQuery = AppGlobalConstants.SQLiteReadValidatorTable + value.Replace("'", "''") + AppGlobalConstants.SQLFilterClauseEnding;
            }
            try
            {
                // Each row is copied into a new AuditInformation, and a failure on one row is
                // logged without stopping the others.
                await this._registry.ExecuteReaderAsync<AuditInformation>(new SQLiteCommand(strQuery), (entity) =>
                {
                    try
                    {
                        _prevalidationresults.Add(new AuditInformation()
                        {
                            WebTitle = entity.WebTitle,
                            ListTitle = entity.ListTitle,
                            SourceUrl = entity.SourceUrl,
                            TargetUrl = entity.TargetUrl,
                            Action = entity.Action,
                            Object = entity.Object,
                            Status = entity.Status,
                            Remarks = entity.Remarks,
                            Category = entity.Category
                        });
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.LogValidatorTable, exception.Message);
                    }
                });
                // The copied rows are converted only after the reader has finished, keeping their
                // read order.
                foreach (var item in _prevalidationresults)
                {
                    ValidationReport _valid = new ValidationReport();
                    _valid._webTitle = item.WebTitle;
                    _valid._listTitle = item.ListTitle;
                    _valid._sourceUrl = item.SourceUrl;
                    _valid._targetUrl = item.TargetUrl;
                    _valid._action = item.Action;
                    _valid._object = item.Object;
                    _valid._status = item.Status;
                    _valid._remarks = item.Remarks;
                    _valid._category = item.Category;
                    _statisticsReport.PreValidationResults.Add(_valid);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.LogValidatorTable, ex.Message);
            }
            // Returns the local report's list, which is never null because it was created above.
            return _statisticsReport.PreValidationResults;
        }

        /// <summary>
        /// Reads every task-history row into TaskHistoryReport objects through a registry service
        /// of its own, separate from _registry. It returns an empty list when the table is missing,
        /// and the rows converted so far when reading fails.
        /// </summary>
        public async Task<List<TaskHistoryReport>> GetTaskHistoryResultsAsync(CancellationToken cancelToken)
        {
            // A new service at _folderPath plus the file name is opened on each call, and it is
            // not assigned to _registry.
            var _registryResult = new SQLiteRegistryService(_folderPath + AppGlobalConstants.RegistryStorageSQLiteFileName, cancelToken);

            await _registryResult.CreateOrOpenRegistryStoreAsync();

            string strQuery = string.Empty;
            // The existence check runs on the same store that the read below uses.
            bool taskHistoryTableExists = await _registryResult.CheckIfTableExistsAsync(AppGlobalConstants.TaskHistoryTable);
            var _statisticsReport = new SharePointStatisticsReport();
            _statisticsReport._taskHistoryResults = new List<TaskHistoryReport>();

            List<TaskHistoryInformation> _prevalidationresults = new List<TaskHistoryInformation>();

            // Returns before any query when no history has been saved yet.
            if (!taskHistoryTableExists)
            {
                return _statisticsReport._taskHistoryResults;
            }

            // The query has no filter, so every saved task row is returned.
            strQuery = AppGlobalConstants.SQLiteReadTaskHistoryTable;

            try
            {
                await _registryResult.ExecuteReaderAsync<TaskHistoryInformation>(new SQLiteCommand(strQuery), (entity) =>
                {
                    try
                    {
                        _prevalidationresults.Add(new TaskHistoryInformation()
                        {
                            TaskName = entity.TaskName,
                            Source = entity.Source,
                            Target = entity.Target,
                            StartTime = entity.StartTime,
                            EndTime = entity.EndTime,
                            TotalSize = entity.TotalSize,
                            TotalSites = entity.TotalSites,
                            TotalLists = entity.TotalLists,
                            TotalItems = entity.TotalItems,
                            TotalErrors = entity.TotalErrors
                        });
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.LogValidatorTable, exception.Message);
                    }
                });
                // Each row is converted after reading, and the totals are copied as the strings
                // that the reader produced.
                foreach (var item in _prevalidationresults)
                {
                    TaskHistoryReport _valid = new TaskHistoryReport();
                    _valid._taskName = item.TaskName;
                    _valid.Source = item.Source;
                    _valid.target = item.Target;
                    _valid.StartTime = item.StartTime;
                    _valid.EndTime = item.EndTime;
                    _valid.TotalSize = item.TotalSize;
                    _valid.TotalSite = item.TotalSites;
                    _valid.TotalLists = item.TotalLists;
                    _valid.TotalItems = item.TotalItems;
                    _valid.TotalErrors = item.TotalErrors;
                    _statisticsReport.TaskHistoryResults.Add(_valid);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.LogValidatorTable, ex.Message);
            }
            // Returns the same list that TaskHistoryResults was filled through above.
            return _statisticsReport._taskHistoryResults;
        }

        /// <summary>
        /// Writes one task-history row from the shared statistics report, creating the table first
        /// when it is missing. Nothing is thrown, since any failure is only logged.
        /// </summary>
        public async Task SaveTaskHistoryAsync()
        {
            try
            {
                // Lazy creation lets the first saved task create the table that
                // GetTaskHistoryResultsAsync later checks for.
                bool table1Exists = await _registry.CheckIfTableExistsAsync(AppGlobalConstants.TaskHistoryTable);

                if (!table1Exists)
                {
                    var sqlCommand = new SQLiteCommand(string.Format(AppGlobalConstants.SQLiteCreateTaskHistoryTable, AppGlobalConstants.TaskHistoryTable));
                    await _registry.ExecuteNonQueryAsync(sqlCommand);
                    await _registry.CommitAsync(sqlCommand);
                }

                // The insert is committed straight away, so each task's row stands on its own.
                var insertQuery = string.Format(AppGlobalConstants.SQLiteInsertTaskHistoryTable, AppGlobalConstants.TaskHistoryTable);
                var listCommand = new SQLiteCommand(insertQuery);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteTaskHistoryTaskName, _statisticsReport.TaskName);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteTaskHistorySource, _statisticsReport.SourceSharePoint);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteTaskHistoryTarget, _statisticsReport.TargetSharePoint);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteTaskHistoryStartTime, _statisticsReport.StartTime);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteTaskHistoryEndTime, _statisticsReport.EndTime);
                // The report's total figures are bound as they are, while
                // GetTaskHistoryResultsAsync later reads these columns back as strings.
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteTaskHistoryTotalSize, _statisticsReport.TotalSize);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteTaskHistoryTotalSites, _statisticsReport.TotalSites);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteTaskHistoryTotalLists, _statisticsReport.TotalLists);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteTaskHistoryTotalItems, _statisticsReport.TotalListItems);
                listCommand.Parameters.AddWithValue(AppGlobalConstants.SQLiteTaskHistoryTotalErrors, _statisticsReport.TotalErrors);
                await _registry.ExecuteNonQueryAsync(listCommand);
                await _registry.CommitAsync(listCommand);

            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, AppGlobalConstants.SPSiteInformationCoomenting, exception.Message);
            }
        }
    }
}
