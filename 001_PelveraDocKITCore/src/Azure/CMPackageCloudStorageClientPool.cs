/*
 * Migrates many OneDrive personal sites, one storage client per user. ExecuteAsync finds each
 * user's site, grants site admin rights when needed, loads and runs a client, and posts it to a
 * dataflow buffer. An action block then finishes up to one client per processor at a time: it
 * saves the result, revokes granted rights and disposes the client. CompleteExecutionAsync closes
 * the buffer, waits for the block and saves the combined statistics. Each user's report is kept in
 * a dictionary and summed into one global report, which a timer and the statistics reporter
 * publish. ValidateAsync goes through the same users but only validates them.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Pelvera.DocKIT.Stats;
using System.Threading;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using Pelvera.DocKIT.Core.Azure.Validation;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.Azure
{
    public sealed partial class CMPackageCloudStorageClientPool : ICancellable, IDisposable , Pelvera.DocKIT.Core.Azure.Validation.IValidator
    {
        #region Private Member DataOneDriveUserSettings
        /// <summary>
        /// Set to the UTC time at the start of ExecuteAsync.
        /// </summary>
        private DateTime m_executionStartTime = DateTime.MinValue;
        /// <summary>
        /// Created stopped. TryActivateStatisticsReportBroadcaster starts it and
        /// DeactivateStatisticsReportBroadcaster stops it. Each tick sends m_GlobalStatistics
        /// through Executive.Current.SendReport.
        /// </summary>
        private Timer m_Timer;
        /// <summary>
        /// Seconds between timer sends once the broadcaster is running.
        /// </summary>
        private const int timerinterval = 2;
        /// <summary>
        /// Seconds before the first timer send after activation.
        /// </summary>
        private const int timerdue = 1;
        /// <summary>
        /// Zero until the broadcaster is first activated. It is read and incremented with
        /// Interlocked, so at most one caller starts the timer.
        /// </summary>
        private long m_OneTimeFlag;
        /// <summary>
        /// Number of Cancel calls. Any value other than zero makes CanProceed false.
        /// </summary>
        private int m_Cancelled;
        /// <summary>
        /// Filled by LoadOneDriveUsersAsync. It starts empty, so a failed load leaves every user
        /// loop with nothing to do.
        /// </summary>
        private List<OneDriveUserDetail> m_OneDriveUsers = new List<OneDriveUserDetail>();
        /// <summary>
        /// ExecuteAsync resets it to Incomplete. After that, UpdateExecutionResult only ever raises
        /// it.
        /// </summary>
        private ExecutionResult m_ExecutionResult;
        /// <summary>
        /// Entry point for clients that have run. ExecuteAsync posts to it, and it forwards to
        /// m_TargetBlocks through the link made in the constructor.
        /// </summary>
        readonly BufferBlock<StorageClientSubmissionInformation> m_SourceBlock;
        /// <summary>
        /// Runs SubmitForExecutionAsync for each posted client, several at a time.
        /// </summary>
        readonly ActionBlock<StorageClientSubmissionInformation> m_TargetBlocks;
        /// <summary>
        /// Its Load result gates PrepareAsync, and its CanProceed also stops FolderTraverser walks.
        /// </summary>
        readonly ProductStatisticsManager m_ProductStatistics;
        /// <summary>
        /// Per-user reports keyed by PersonalSiteUserID. AggregateGlobalCounters and
        /// SaveFinalStatistics sum over every value in it.
        /// </summary>
        readonly ConcurrentDictionary<string, CMPackageCloudUploadStatisticsReport> m_StatisticsCollection;
        /// <summary>
        /// One report for the whole pool. Traversal adds counts to it, aggregation overwrites its
        /// totals, and the timer and UniversalStatisticsReporter publish it.
        /// </summary>
        CMPackageCloudUploadStatisticsReport m_GlobalStatistics;
        readonly CancellationTokenSource m_CancellationTokenSource;
        /// <summary>
        /// Tags every log entry this pool writes, so a run's entries can be grouped.
        /// </summary>
        readonly Guid m_CorrelationID;
        readonly ProjectSettings m_Settings;
        /// <summary>
        /// Used to look up personal site URLs, to open personal site contexts, and to grant and
        /// revoke site admin rights.
        /// </summary>
        readonly SPOnlineClaimsContext m_AdminContext;
        IValidator m_identifier;
        Settings.ValidatorType m_ValidateType = Settings.ValidatorType.ValidNames;
        public  Validation.ValidatorActivityTracker _Validationtracker;
        bool m_isFixRun = false;
        #endregion

        #region Constructors
        /// <summary>
        /// Builds the pipeline but starts nothing. The timer gets infinite due time and period, and
        /// the blocks wait for input. m_Settings is assigned before the report is built because
        /// Project, read for the report's name, returns m_Settings.
        /// </summary>
        public CMPackageCloudStorageClientPool(SPOnlineClaimsContext context, ProjectSettings settings)
        {
            m_AdminContext = context;
            m_Settings = settings;
            m_CorrelationID = Guid.NewGuid();
            m_CancellationTokenSource = new CancellationTokenSource();
            m_GlobalStatistics = new CMPackageCloudUploadStatisticsReport()
            {
                ProjectName = Project.Name,
                CurrentStage = CMPackageCloudUploadStages.PreparationStage
            };

            //Create a Timer object that knows to call our TimerCallback 
            m_Timer = new System.Threading.Timer(new TimerCallback(async (state) => await Executive.Current.SendReport(m_GlobalStatistics)),
                null, Timeout.Infinite, Timeout.Infinite);

            m_ProductStatistics = new ProductStatisticsManager();
            m_StatisticsCollection = new ConcurrentDictionary<string, CMPackageCloudUploadStatisticsReport>();

            m_SourceBlock = new BufferBlock<StorageClientSubmissionInformation>();

            // BoundedCapacity -1 means unbounded, so posting never waits for room.
            // MaxDegreeOfParallelism lets up to ProcessorCount clients be finished at once.
            m_TargetBlocks = new ActionBlock<StorageClientSubmissionInformation>
                (
                    async (info) => await SubmitForExecutionAsync(info),
                    new ExecutionDataflowBlockOptions
                    {
                        BoundedCapacity = -1,
                        MaxDegreeOfParallelism = Environment.ProcessorCount
                    }
                );

            //Attach a continuation routine on the source buffer block
            //so that when completed it propagates to the target block --> completion
            //to allow the target block to wrap update.
            m_SourceBlock.LinkTo(m_TargetBlocks, new DataflowLinkOptions { PropagateCompletion = true });
        }
        #endregion Constructors

        #region Public Interfaces
        /// <summary>
        /// Handles users one after another. Each client is loaded and run here in turn, and only
        /// its completion step runs in parallel inside the action block. The buffer is left open,
        /// so the outcome and the wait for those completions come from CompleteExecutionAsync.
        /// </summary>
        public async Task ExecuteAsync()
        {
            m_executionStartTime = DateTime.UtcNow;
            m_ExecutionResult = ExecutionResult.Incomplete;
            m_GlobalStatistics.StartTime = DateTime.UtcNow;

            //Check & bail out if reporter is null. This may happen if there were issues while calling the
            //API to spawn.
            if (UniversalStatisticsReporter == null)
            {
                // Without a reporter the run is marked Faulted and stops here. The later Report
                // calls in this class would otherwise fail on the missing reporter.
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, 
                    Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodExecute,
                    Strings.StatisticsReporterMissing);
                UpdateExecutionResult(ExecutionResult.Faulted);
                return;
            }

            // If the pool is already cancelled, nothing runs and no stage report is sent.
            if (CanProceed)
            {
                try
                {
                    //Prepare for using a bunch of storage clients
                    if (!await PrepareAsync().ConfigureAwait(false))
                    {
                        LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                            Strings.CMPackageCloudStorageClientPoolMethodExecute,
                            Strings.CMPackageCloudStorageClientPoolUserClientLoadError,
                            m_AdminContext.Web.Url);
                        UpdateExecutionResult(ExecutionResult.Faulted);
                        return;
                    }

                    if (!CanProceed)
                        return;

                    //for each of the user entries in the list, setup a storage client & add it for processing
                    foreach (var candidateUser in m_OneDriveUsers)
                    {
                        // These are declared outside the try so the finally can release whatever
                        // was acquired before an error, a continue or a break.
                        string personalSiteUrl = null;
                        bool performOperationAsSiteAdmin = false;
                        SPOnlineClaimsContext personalSiteContext = null;
                        CMPackageCloudStorageClient client = null;
                        bool submitted = false;
                        try
                        {
                            // break leaves the user loop, but the stage report after the loop is
                            // still sent.
                            if (!CanProceed)
                                break;

                            //Retrieve the Personal site URL from his login name
                            personalSiteUrl = candidateUser.PersonalUrl;

                            // A PersonalUrl from the settings file is used as given. Only a blank
                            // one causes a lookup by login name through the admin context.
                            if (string.IsNullOrWhiteSpace(personalSiteUrl))
                                personalSiteUrl = await m_AdminContext.GetPersonalSiteUrl(candidateUser.LoginName);

                            if (string.IsNullOrWhiteSpace(personalSiteUrl))
                            {
                                LogService.ActiveLogWriter.WriteError(m_CorrelationID,
                                    Strings.CMPackageCloudStorageClientPoolClassName,
                                    Strings.CMPackageCloudStorageClientPoolMethodExecute,
                                    Strings.PersonalSiteRetrievalFailed, candidateUser.LoginName);
                                continue;
                            }

                            if (!CanProceed)
                                break;

                            //Check whether the batch file holds entries for this personal site
                            int entitiesFiltered = await FilterEntitiesAsync(personalSiteUrl);

                            // A count of 0 (no matching entries, or the file could not be read)
                            // and -1 (an exception) both skip the user with a warning.
                            if (entitiesFiltered <= 0)
                            {
                                LogService.ActiveLogWriter.WriteWarning(m_CorrelationID, Strings.CMPackageCloudMigratorClassName,
                                    Strings.CMPackageCloudMigratorMethodExecute,
                                    Strings.UserDrivesOneDriveNotAccessible,
                                        personalSiteUrl, candidateUser.UserID, candidateUser.LoginName);
                                continue;
                            }

                            performOperationAsSiteAdmin = false;
                            // Opened from the admin context on the personal site. IsSiteAdmin
                            // tells whether rights have to be granted before the site can be used.
                            personalSiteContext = await SPOnlineClaimsContext.CreateContextAsync(personalSiteUrl, m_AdminContext, true);
                            if (!personalSiteContext.IsSiteAdmin)
                            {
                                LogService.Trace(() =>
                                {
                                    LogService.ActiveLogWriter.WriteLine(m_CorrelationID, Strings.CMPackageCloudMigratorClassName,
                                    Strings.CMPackageCloudMigratorMethodExecute,
                                    Strings.CheckingAndClaimingAccessFromUser, personalSiteContext.LoginName,
                                        personalSiteUrl);
                                });

                                string errorMessage = string.Empty;

                                //Since user does not have admin privilege to personal site, grant
                                if (m_AdminContext.Site.GrantSiteAdminAccess(personalSiteUrl, out errorMessage))
                                {
                                    LogService.ActiveLogWriter.WriteLine(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                                      Strings.CMPackageCloudStorageClientPoolMethodManageAccess,
                                      Strings.AccessUpdatedDuringMigrationJobExecution,
                                          personalSiteUrl, personalSiteContext.LoginName);

                                    // Set before the context is reopened. If reopening throws, the
                                    // finally still revokes the rights that were just granted.
                                    performOperationAsSiteAdmin = true;

                                    //Close this context & re-open personalsite context
                                    personalSiteContext.Dispose();
                                    personalSiteContext = null;
                                    // Reopened so that the context works with the rights just
                                    // granted.
                                    personalSiteContext = await SPOnlineClaimsContext.CreateContextAsync(personalSiteUrl, m_AdminContext, true);

                                }
                                else
                                {
                                    LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudMigratorClassName,
                                        Strings.CMPackageCloudMigratorMethodExecute,
                                        Strings.UnableToAccessUserPersonalSite,
                                        personalSiteContext.LoginName, personalSiteUrl, errorMessage);

                                    // A failed grant is saved as Faulted in the global job scope,
                                    // not in this pool's own result, and only this user is
                                    // skipped.
                                    JobExecution.GlobalScope.Persist(ExecutionResult.Faulted);
                                    continue;
                                }

                                errorMessage = null;
                            }

                            // Each user's settings are loaded from the product's project name and
                            // then pointed at this personal site as a personal-site job before the
                            // client is built.
                            ProjectSettings project = await ProjectSettings.LoadProjectAsync(Product.ProjectName);
                            project.Url = personalSiteContext.Web.Url;
                            project.PersonalSiteUserID = candidateUser.UserID;
                            project.MigrationJobType = Pelvera.DocKIT.Core.Settings.JobType.PersonalSite;

                            //Provision a new storage client
                            client = new CMPackageCloudStorageClient(personalSiteContext, project, this);

                            //Associate the client for global reporting, cancellation etc.
                            //This doesn't necesssarily block.
                            Executive.Current.Associate(client);

                            //Begin the preparation. Load entitites etc.
                            await client.LoadEntitiesAsync();

                            //Check for eligibility
                            if (client.Entities.Count == 0)
                            {
                                // When a user is skipped here, the finally block below disposes the
                                // context and client and revokes rights granted above.
                                LogService.ActiveLogWriter.WriteWarning(client.CorrelationID, Strings.CMPackageCloudMigratorClassName,
                                    Strings.CMPackageCloudMigratorMethodExecute,
                                    Strings.UserDrivesOneDriveNotAccessible, project.Url, project.PersonalSiteUserID, candidateUser.LoginName);
                                continue;
                            }

                            if (!CanProceed)
                                break;

                            // Creates the folder for this user's JobExecution scope if it does not
                            // exist yet.
                            if (!System.IO.Directory.Exists(project.TimestampLogsFolder))
                                System.IO.Directory.CreateDirectory(project.TimestampLogsFolder);

                            //Setup a new Execution Scope
                            JobExecution clientJobExecution = new JobExecution(project.TimestampLogsFolder);
                            // The scope is entered before the client runs. SubmitForExecutionAsync
                            // later saves the client's result into it.
                            clientJobExecution.Enter();

                            // Every progress report from the client runs AggregateGlobalCounters.
                            // Progress<T> calls its handler asynchronously, so aggregation runs
                            // apart from this loop.
                            client.StatisticsReporter = new Progress<CMPackageCloudUploadStatisticsReport>(AssociateGlobalCounters);

                            // Awaited fully before the next user starts. The client's
                            // CompleteExecutionAsync is left to the action block.
                            await client.ExecuteAsync();

                            // Once the buffer accepts the item, the client, its context and any
                            // granted rights belong to SubmitForExecutionAsync. If it is not
                            // accepted, submitted stays false and the finally releases them.
                            submitted = await TryAddAsync(new StorageClientSubmissionInformation()
                            {
                                ClientID = client.CorrelationID.ToString(),
                                StorageClient = client,
                                Context = personalSiteContext,
                                TemporaryAccessGranted = performOperationAsSiteAdmin,
                                ClientJobExecution = clientJobExecution
                            }).ConfigureAwait(false);
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                                     Strings.CMPackageCloudStorageClientPoolMethodExecute, ex.Message);
                        }
                        finally
                        {
                            // A client that was not handed over is released here, and rights
                            // granted for it are revoked.
                            if (!submitted && (personalSiteContext != null || performOperationAsSiteAdmin))
                                ReleaseClientAccess(performOperationAsSiteAdmin, personalSiteUrl, candidateUser.LoginName, personalSiteContext, client);
                        }
                    }

                    //If there was a cancellation, then reflect it in the final statistics
                    if (m_StatisticsCollection.Values.Any(c => c.CurrentStage == CMPackageCloudUploadStages.CancellationStage))
                        m_GlobalStatistics._currentStage = CMPackageCloudUploadStages.CancellationStage;
                    else
                        m_GlobalStatistics._currentStage = CMPackageCloudUploadStages.MigrationStage;

                    // The stage here is Migration, or Cancellation if any user's report is in that
                    // stage. CompleteExecutionAsync later moves it on.
                    UniversalStatisticsReporter.Report(m_GlobalStatistics);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                        Strings.CMPackageCloudStorageClientPoolMethodExecute, ex.Message);
                }
            }
        }

        /// <summary>
        /// Posts one finished client to the buffer. The returned task gives true when the buffer
        /// takes it.
        /// </summary>
        public Task<bool> TryAddAsync(StorageClientSubmissionInformation information)
        {
            try
            {
                // Only exceptions thrown while starting the send are caught below. In that case a
                // completed task with false is returned.
                return m_SourceBlock.SendAsync(information);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                 Strings.CMPackageCloudStorageClientPoolMethodTryAdd,
                 Strings.StorageClientSubmissionMessage, information.ClientID, ex.Message);
            }

            return Task.FromResult(false);
        }

        /// <summary>
        /// Associates the user settings & the reporter
        /// </summary>
        public void AssociateStatistics(ProjectSettings settings, CMPackageCloudUploadStatisticsReport report)
        {
            // The first report stored for a user wins, and later calls with the same
            // PersonalSiteUserID are ignored. Aggregation reads the stored object, so updates
            // count only when made on that same object.
            if (!m_StatisticsCollection.ContainsKey(settings.PersonalSiteUserID))
            {
                m_StatisticsCollection[settings.PersonalSiteUserID] = report;
            }
        }

        /// <summary>
        /// Action-block body: finishes one client, records its result in its own scope and the
        /// global scope, revokes temporary rights, then disposes the client and context. If an
        /// earlier step throws, the error is logged and the rights are still revoked and the
        /// client and context disposed.
        /// </summary>
        private async Task SubmitForExecutionAsync(StorageClientSubmissionInformation information)
        {
            // Set once the result is saved. If revoking or disposing then throws, the catch does
            // not revoke or dispose a second time.
            bool released = false;
            try
            {
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                        Strings.CMPackageCloudStorageClientPoolMethodSubmitForExecution,
                        Strings.StorageClientSubmissionMessage, information.ClientID, information.Context.Web.Url, Strings.Started);
                });

                // Waits for the client's remaining work. The result is saved both to the client's
                // own scope and to the global scope.
                var result = await information.StorageClient.CompleteExecutionAsync().ConfigureAwait(false);
                LogService.ActiveLogWriter.WriteLine(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodSubmitForExecution,
                    Strings.StorageClientSubmissionMessage, information.ClientID, Strings.ResultName, result.ToString());
                information.ClientJobExecution.Persist(result);
                JobExecution.GlobalScope.Persist(result);

                released = true;
                if (information.TemporaryAccessGranted)
                {
                    string personalSiteUrl = information.Context.Web.Url;
                    string loginName = information.Context.LoginName;
                    string errorMessage = string.Empty;
                    if (m_AdminContext.Site.RevokeSiteAdminAccess(personalSiteUrl, out errorMessage))
                    {
                        LogService.ActiveLogWriter.WriteLine(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                            Strings.CMPackageCloudStorageClientPoolMethodManageAccess,
                            Strings.UserAccessReverted,
                                personalSiteUrl, loginName);
                    }
                    else
                    {
                        LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                            Strings.CMPackageCloudStorageClientPoolMethodManageAccess,
                            Strings.FailedToRevokeUserAccess,
                                personalSiteUrl, loginName, errorMessage);
                    }
                }
                // The client is disposed before its context.
                information.StorageClient.Dispose();
                information.Context.Dispose();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodSubmitForExecution,
                    Strings.StorageClientSubmissionMessage, information.ClientID, ex.Message);
                if (!released)
                    ReleaseClientAccess(information.TemporaryAccessGranted, null, null, information.Context, information.StorageClient);
            }
        }

        /// <summary>
        /// Call after ExecuteAsync. Completing the buffer passes completion on to the action block,
        /// so the wait ends only after every submitted client has been finished and released. The
        /// stage is then reported, the statistics are saved, and the timer is stopped even if an
        /// earlier step threw.
        /// </summary>
        public async Task<ExecutionResult> CompleteExecutionAsync()
        {
            try
            {
                // Must come before the wait. Without it the buffer never completes and the await
                // below never returns.
                m_SourceBlock.Complete();

                // Completion was propagated through the link, so the action block finishes only
                // after it has handled every item already in the buffer.
                await Task.WhenAll(m_SourceBlock.Completion, m_TargetBlocks.Completion).ConfigureAwait(false);

                if (m_StatisticsCollection.Values.Any(c => c.CurrentStage == CMPackageCloudUploadStages.CancellationStage))
                    m_GlobalStatistics._currentStage = CMPackageCloudUploadStages.CancellationStage;
                else
                    m_GlobalStatistics._currentStage = CMPackageCloudUploadStages.CompletedStage;

                // Cancellation wins if any user's report shows it, otherwise the stage becomes
                // Completed.
                UniversalStatisticsReporter.Report(m_GlobalStatistics);

                // Runs after the final report, and recomputes the global totals from each user's
                // counters.
                await SaveFinalStatistics().ConfigureAwait(false);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodExecute, ex.Message);
            }
            finally
            {
                DeactivateStatisticsReportBroadcaster();
            }

            return m_ExecutionResult;
        }

        /// <summary>
        /// The Progress handler given to each client in ExecuteAsync. It just forwards to
        /// AggregateGlobalCounters.
        /// </summary>
        private void AssociateGlobalCounters(CMPackageCloudUploadStatisticsReport report)
        {
            AggregateGlobalCounters(report);
        }

        /// <summary>
        /// Accumulates the reports as they get updated
        /// </summary>
        private void AggregateGlobalCounters(CMPackageCloudUploadStatisticsReport report)
        {
            // Every total is recomputed as a sum over all stored user reports, not by adding the
            // incoming report's change, so repeated reports give the same totals. The incoming
            // report is used only in the error log. Interlocked.Exchange writes each field
            // atomically, but the sums are not read under any lock.
            try
            {
                //Operations Summary
                Interlocked.Exchange(ref m_GlobalStatistics._totalFoldersUploaded, m_StatisticsCollection.Values.Sum(r => r.TotalFoldersUploaded));
                Interlocked.Exchange(ref m_GlobalStatistics._totalFilesUploaded, m_StatisticsCollection.Values.Sum(r => r.TotalFilesUploaded));
                Interlocked.Exchange(ref m_GlobalStatistics._totalSizeUploaded, m_StatisticsCollection.Values.Sum(r => r.TotalSizeUploaded));

                Interlocked.Exchange(ref m_GlobalStatistics._totalFoldersMigrated, m_StatisticsCollection.Values.Sum(r => r.TotalFoldersMigrated));
                Interlocked.Exchange(ref m_GlobalStatistics._totalFilesMigrated, m_StatisticsCollection.Values.Sum(r => r.TotalFilesMigrated));
                Interlocked.Exchange(ref m_GlobalStatistics._totalItemsMigrated, m_StatisticsCollection.Values.Sum(r => r.TotalItemsMigrated));

                Interlocked.Exchange(ref m_GlobalStatistics._totalFilesProcessed, m_StatisticsCollection.Values.Sum(r => r.TotalFilesProcessed));
                Interlocked.Exchange(ref m_GlobalStatistics._totalFilesIgnored, m_StatisticsCollection.Values.Sum(r => r.TotalFilesIgnored));
                Interlocked.Exchange(ref m_GlobalStatistics._totalFilesManifestFailed, m_StatisticsCollection.Values.Sum(r => r.TotalFilesManifestFailed));
                Interlocked.Exchange(ref m_GlobalStatistics._totalFilesManifestSucceeded, m_StatisticsCollection.Values.Sum(r => r.TotalFilesManifestSucceeded));
                Interlocked.Exchange(ref m_GlobalStatistics._totalFilesManifestQualified, m_StatisticsCollection.Values.Sum(r => r.TotalFilesManifestQualified));
                Interlocked.Exchange(ref m_GlobalStatistics._totalFilesManifestDisqualified, m_StatisticsCollection.Values.Sum(r => r.TotalFilesManifestDisqualified));

                Interlocked.Exchange(ref m_GlobalStatistics._totalListItemsProcessed, m_StatisticsCollection.Values.Sum(r => r.TotalListItemsProcessed));
                Interlocked.Exchange(ref m_GlobalStatistics._totalListItemsIgnored, m_StatisticsCollection.Values.Sum(r => r.TotalListItemsIgnored));
                Interlocked.Exchange(ref m_GlobalStatistics._totalListItemsManifestFailed, m_StatisticsCollection.Values.Sum(r => r.TotalListItemsManifestFailed));
                Interlocked.Exchange(ref m_GlobalStatistics._totalListItemsManifestSucceeded, m_StatisticsCollection.Values.Sum(r => r.TotalListItemsManifestSucceeded));
                Interlocked.Exchange(ref m_GlobalStatistics._totalListItemsManifestQualified, m_StatisticsCollection.Values.Sum(r => r.TotalListItemsManifestQualified));
                Interlocked.Exchange(ref m_GlobalStatistics._totalListItemsManifestDisqualified, m_StatisticsCollection.Values.Sum(r => r.TotalListItemsManifestDisqualified));

                Interlocked.Exchange(ref m_GlobalStatistics._totalFoldersProcessed, m_StatisticsCollection.Values.Sum(r => r.TotalFoldersProcessed));
                Interlocked.Exchange(ref m_GlobalStatistics._totalFoldersIgnored, m_StatisticsCollection.Values.Sum(r => r.TotalFoldersIgnored));
                Interlocked.Exchange(ref m_GlobalStatistics._totalFoldersManifestFailed, m_StatisticsCollection.Values.Sum(r => r.TotalFoldersManifestFailed));
                Interlocked.Exchange(ref m_GlobalStatistics._totalFoldersManifestSucceeded, m_StatisticsCollection.Values.Sum(r => r.TotalFolderManifestSucceeded));

                Interlocked.Exchange(ref m_GlobalStatistics._totalSizeProcessed, m_StatisticsCollection.Values.Sum(r => r.TotalSizeProcessed));

                //Create Statistics
                Interlocked.Exchange(ref m_GlobalStatistics._migrationPackagesCreated, m_StatisticsCollection.Values.Sum(r => r.MigrationPackagesCreated));
                Interlocked.Exchange(ref m_GlobalStatistics._migrationPackagesUploaded, m_StatisticsCollection.Values.Sum(r => r.MigrationPackagesUploaded));
                Interlocked.Exchange(ref m_GlobalStatistics._migrationPackagesSubmitted, m_StatisticsCollection.Values.Sum(r => r.MigrationPackagesSubmitted));
                Interlocked.Exchange(ref m_GlobalStatistics._migrationPackagesCompleted, m_StatisticsCollection.Values.Sum(r => r.MigrationPackagesCompleted));

                //Migration Specific

                Interlocked.Exchange(ref m_GlobalStatistics._totalBytesProcessedDuringMigration, m_StatisticsCollection.Values.Sum(r => r.TotalBytesProcessedDuringMigration));
                // Takes the latest message time among all users.
                m_GlobalStatistics.LastMessageReceived = m_StatisticsCollection.Values.Max(r => r.LastMessageReceived);

                //Eval Limit
                m_GlobalStatistics.IsEvalLimitReached = m_StatisticsCollection.Values.Any(c => c.IsEvalLimitReached);

                //Check cancellation & faults as the last thing else, cancellation stage would be overwritten
                m_GlobalStatistics.IsJobCancelled = m_StatisticsCollection.Values.Any(c => c.IsJobCancelled);
                // Cancellation, or a user flagged as cancelled, outranks an upload in progress. If
                // neither applies, the stage keeps its earlier value.
                if (m_StatisticsCollection.Values.Any(c => c.CurrentStage == CMPackageCloudUploadStages.CancellationStage || c._isJobCancelled))
                    m_GlobalStatistics._currentStage = CMPackageCloudUploadStages.CancellationStage;
                else if (m_StatisticsCollection.Values.Any(c => c.CurrentStage == CMPackageCloudUploadStages.UploadFilesStage))
                    m_GlobalStatistics._currentStage = CMPackageCloudUploadStages.UploadFilesStage;

                // Each stage state combines the per-user states through CalculateAggregateState.
                m_GlobalStatistics.ScanStageState = CalculateAggregateState(
                    m_StatisticsCollection.Values.Select(r => r.ScanStageState));
                m_GlobalStatistics.PrepareStageState = CalculateAggregateState(
                    m_StatisticsCollection.Values.Select(r => r.PrepareStageState));
                m_GlobalStatistics.UploadStageState = CalculateAggregateState(
                    m_StatisticsCollection.Values.Select(r => r.UploadStageState));
                m_GlobalStatistics.MigrateStageState = CalculateAggregateState(
                    m_StatisticsCollection.Values.Select(r => r.MigrateStageState));
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodAggregateCounters, report.PersonalSiteUserID, ex.Message);
            }
            finally
            {
                // Reported even when aggregation throws, so the display gets whatever was updated
                // before the error.
                UniversalStatisticsReporter.Report(m_GlobalStatistics);
            }
        }

        /// <summary>
        /// Checks in order: any Running gives Running, all Waiting gives Waiting, all Completed
        /// gives Completed, and anything else gives NotStarted. Example: {Running, Completed} is
        /// Running, while {Completed, Waiting} is NotStarted. An empty set has no Running and
        /// passes every All test, so it returns Waiting.
        /// </summary>
        JobStageState CalculateAggregateState(IEnumerable<JobStageState> states)
        {
            try
            {
                // Return Running if any of them are running
                if (states.Any(c => c == JobStageState.Running))
                {
                    return JobStageState.Running;
                }

                // Return Waiting if all are waiting
                if (states.All(c => c == JobStageState.Waiting))
                {
                    return JobStageState.Waiting;
                }

                // Return Completed if all are completed
                if (states.All(c => c == JobStageState.Completed))
                {
                    return JobStageState.Completed;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CalculateAggregateStateMethod, ex.Message);
            }

            // Return Not Started otherwise
            return JobStageState.NotStarted;
        }

        /// <summary>
        /// Adds every user's counters into the global report and saves it to the pool's timestamp
        /// logs folder. The totals already filled in by AggregateGlobalCounters are reset first,
        /// so they are not added on top of their current values.
        /// </summary>
        private Task SaveFinalStatistics()
        {
            //Reset the totals, as they will be re-incremented in the loop
            m_GlobalStatistics._totalFilesUploaded = 0;
            m_GlobalStatistics._totalSizeUploaded = 0;
            m_GlobalStatistics._totalFilesMigrated = 0;
            m_GlobalStatistics._totalBytesProcessedDuringMigration = 0;
            m_GlobalStatistics._totalFilesIgnored = 0;
            m_GlobalStatistics._totalFilesProcessed = 0;
            m_GlobalStatistics._totalFilesManifestSucceeded = 0;
            m_GlobalStatistics._totalFilesManifestFailed = 0;
            m_GlobalStatistics._totalFilesManifestQualified = 0;
            m_GlobalStatistics._totalFilesManifestDisqualified = 0;
            m_GlobalStatistics._totalFoldersUploaded = 0;
            m_GlobalStatistics._totalFoldersIgnored = 0;
            m_GlobalStatistics._totalFoldersProcessed = 0;
            m_GlobalStatistics._totalFoldersManifestSucceeded = 0;
            m_GlobalStatistics._totalFoldersManifestFailed = 0;
            m_GlobalStatistics._totalSizeProcessed = 0;
            m_GlobalStatistics._migrationPackagesCreated = 0;
            m_GlobalStatistics._migrationPackagesUploaded = 0;
            m_GlobalStatistics._migrationPackagesSubmitted = 0;
            m_GlobalStatistics._migrationPackagesCompleted = 0;

            //Find the largest end & include it as the head of the report
            foreach (var report in m_StatisticsCollection.Values)
            {
                // Each report has its own try, so a report that throws is logged and skipped while
                // the others are still added.
                try
                {
                    //Upload Statistics
                    m_GlobalStatistics._totalFilesUploaded += report._totalFilesUploaded;
                    m_GlobalStatistics._totalFilesIgnored += report._totalFilesIgnored;
                    m_GlobalStatistics._totalFilesProcessed += report._totalFilesProcessed;
                    m_GlobalStatistics._totalFilesManifestSucceeded += report._totalFilesManifestSucceeded;
                    m_GlobalStatistics._totalFilesManifestFailed += report._totalFilesManifestFailed;
                    m_GlobalStatistics._totalFilesManifestQualified += report._totalFilesManifestQualified;
                    m_GlobalStatistics._totalFilesManifestDisqualified += report._totalFilesManifestDisqualified;

                    m_GlobalStatistics._totalFoldersUploaded += report._totalFoldersUploaded;
                    m_GlobalStatistics._totalFoldersIgnored += report._totalFoldersIgnored;
                    m_GlobalStatistics._totalFoldersProcessed += report._totalFoldersProcessed;
                    m_GlobalStatistics._totalFoldersManifestSucceeded += report._totalFoldersManifestSucceeded;
                    m_GlobalStatistics._totalFoldersManifestFailed += report._totalFoldersManifestFailed;

                    m_GlobalStatistics._totalSizeProcessed += report._totalSizeProcessed;
                    m_GlobalStatistics._totalSizeUploaded += report._totalSizeUploaded;
                    // _totalBytesUploaded, _totalErrors and _totalFilesUploadFailed are not in the
                    // reset list above, so they are added on top of the values the global report
                    // already holds.
                    m_GlobalStatistics._totalBytesUploaded += report._totalBytesUploaded;

                    m_GlobalStatistics._totalErrors += report._totalErrors;
                    m_GlobalStatistics._totalFilesUploadFailed += report._totalFilesUploadFailed;

                    //Create Statistics
                    m_GlobalStatistics._migrationPackagesCreated += report._migrationPackagesCreated;
                    m_GlobalStatistics._migrationPackagesUploaded += report._migrationPackagesUploaded;
                    m_GlobalStatistics._migrationPackagesSubmitted += report._migrationPackagesSubmitted;
                    m_GlobalStatistics._migrationPackagesCompleted += report._migrationPackagesCompleted;

                    //Migrate Statistics
                    m_GlobalStatistics._totalFilesMigrated += report._totalFilesMigrated;
                    m_GlobalStatistics._totalBytesProcessedDuringMigration += report._totalBytesProcessedDuringMigration;

                    //Timer information
                    if (report.EndTime > m_GlobalStatistics.EndTime)
                        m_GlobalStatistics.EndTime = report.EndTime;

                    // The first report replaces the Initializing status. Any later report with a
                    // different status turns it into PartiallyCompleted. Example: statuses A, A, B
                    // give A after two reports and PartiallyCompleted after the third.
                    if (m_GlobalStatistics.MigrationJobStatus == Strings.Initializing)
                        m_GlobalStatistics._migrationJobStatus = report._migrationJobStatus;
                    else
                        if (m_GlobalStatistics._migrationJobStatus != report._migrationJobStatus)
                        m_GlobalStatistics._migrationJobStatus = Strings.PartiallyCompleted;
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                     Strings.CMPackageCloudStorageClientPoolMethodSaveFinalStatistics, report.ProjectName,
                     report.PersonalSiteUserID, ex.Message);
                }
            }

            // Saves to the timestamp logs folder of the pool's own project. The returned task lets
            // CompleteExecutionAsync wait for the write.
            return m_GlobalStatistics.SaveAsync(Project.TimestampLogsFolder);
        }

        public bool TryActivateStatisticsReportBroadcaster()
        {
            // The read skips the increment once the flag is set, and only the caller whose
            // increment returns 1 starts the timer. Sends begin 1 s later and repeat every 2 s.
            // The flag is never cleared, so after deactivation later calls return false.
            if (Interlocked.Read(ref m_OneTimeFlag) == 0 && Interlocked.Increment(ref m_OneTimeFlag) == 1)
            {
                m_Timer.Change(TimeSpan.FromSeconds(timerdue), TimeSpan.FromSeconds(timerinterval));
                LogService.ActiveLogWriter.WriteLine(m_CorrelationID, Strings.HelperClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodActivateBroadcaster,
                    Strings.StatisticsReportBroadcasterActivated);
                return true;
            }

            return false;
        }

        private void DeactivateStatisticsReportBroadcaster()
        {
            // Stops further sends, but m_OneTimeFlag stays set.
            m_Timer.Change(Timeout.Infinite, Timeout.Infinite);
        }

        /// <summary>
        /// Revokes rights this job granted for a personal site, then disposes the client and
        /// context when given.
        /// </summary>
        private void ReleaseClientAccess(bool accessGranted, string personalSiteUrl, string loginName,
            SPOnlineClaimsContext context, CMPackageCloudStorageClient client)
        {
            // Used by ExecuteAsync, SubmitForExecutionAsync and ValidateAsync. A missing URL or
            // login name is taken from the context when one is given. Revoking and disposing sit
            // in separate try blocks, so a failed revoke does not stop disposal. Null client and
            // context are allowed.
            try
            {
                if (accessGranted)
                {
                    if (string.IsNullOrWhiteSpace(personalSiteUrl) && context != null)
                        personalSiteUrl = context.Web.Url;
                    if (loginName == null && context != null)
                        loginName = context.LoginName;
                    string errorMessage = string.Empty;
                    if (m_AdminContext.Site.RevokeSiteAdminAccess(personalSiteUrl, out errorMessage))
                        LogService.ActiveLogWriter.WriteLine(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                            Strings.CMPackageCloudStorageClientPoolMethodManageAccess,
                            Strings.UserAccessReverted, personalSiteUrl, loginName);
                    else
                        LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                            Strings.CMPackageCloudStorageClientPoolMethodManageAccess,
                            Strings.FailedToRevokeUserAccess, personalSiteUrl, loginName, errorMessage);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodManageAccess,
                    Strings.FailedToRevokeUserAccess, personalSiteUrl, loginName, ex.Message);
            }

            // The client is disposed before its context, as in SubmitForExecutionAsync.
            try
            {
                if (client != null)
                    client.Dispose();
                if (context != null)
                    context.Dispose();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodManageAccess, ex.Message);
            }
        }

        /// <summary>
        /// Moves the result only upward in the enum's order, so a lower value never overwrites a
        /// higher one. Returns true when the stored result equals the one requested, including when
        /// it already did. Reaching EvalLimitReached also sets the flag in the global report.
        /// </summary>
        private bool UpdateExecutionResult(ExecutionResult result)
        {
            if (m_ExecutionResult < result)
            {
                m_ExecutionResult = result;
                if (result == ExecutionResult.EvalLimitReached)
                    m_GlobalStatistics._isEvalLimitReached = true;
            }

            return m_ExecutionResult == result;
        }
        #endregion Public Interfaces

        #region IDisposable

        /// <summary>
        /// Disposes the cancellation token source and the product statistics manager.
        /// </summary>
        public void Dispose()
        {
            if (m_CancellationTokenSource != null)
                m_CancellationTokenSource.Dispose();

            if (m_ProductStatistics != null)
                m_ProductStatistics.Dispose();
        }

        #endregion IDisposable

        #region ICancellable
        /// <summary>
        /// False after any Cancel call, or once the token source is cancelled by anyone holding
        /// TokenSource. Checked by the pool and by every FolderTraverser.
        /// </summary>
        public bool CanProceed
        {
            get { return ((m_Cancelled == 0) && (!m_CancellationTokenSource.IsCancellationRequested)); }
        }

        public CancellationToken Token
        {
            get { return m_CancellationTokenSource.Token; }
        }

        public Guid CorrelationID
        {
            get { return m_CorrelationID; }
        }

        /// <summary>
        /// Cancelling through this source makes CanProceed false without going through Cancel, so
        /// neither the result nor the report flags change.
        /// </summary>
        public CancellationTokenSource TokenSource
        {
            get { return m_CancellationTokenSource; }
        }

        public IProgress<CMPackageCloudUploadProgressReport> UniversalProgressReporter { get; set; }

        /// <summary>
        /// Must be set before ExecuteAsync, which stops as Faulted when it is null. The other
        /// methods here call Report without checking it.
        /// </summary>
        public IProgress<CMPackageCloudUploadStatisticsReport> UniversalStatisticsReporter { get; set; }

        public ProjectSettings Project
        {
            get
            {
                return m_Settings;
            }
        }

        public ValidatorActivityTracker Activitytracker
        {
            get { return _Validationtracker; }
        }

        /// <summary>
        /// Setting it copies the activity tracker and validator type from the given validator, so
        /// both reflect that validator as it was when set.
        /// </summary>
        public IValidator ValidationID { get { return m_identifier; }

            set {
                m_identifier = value;
                _Validationtracker = m_identifier.Activitytracker;
                m_ValidateType = m_identifier.ValidatorType;
               
            } }

        public ValidatorType ValidatorType { get { return m_ValidateType;} }

        public IProgress<double> ValidationReport { get; set; }

        public bool IsFixRun
        {
            get { return m_isFixRun; }
            set { m_isFixRun = value; }
        }

        /// <summary>
        /// Loads only the user list, without the batch-file walk. For each user it finds the site,
        /// grants rights if needed, builds a client and runs the client's ValidateAsync with this
        /// pool as validator. Returns false only when some client's validation returns false or the
        /// whole method throws. Skipped users and per-user exceptions are logged and leave the
        /// result unchanged.
        /// </summary>
        public async Task<bool> ValidateAsync()
        {
            try
            {
                // WhenAll over a single task just awaits the user load.
                await Task.WhenAll(LoadOneDriveUsersAsync()).ConfigureAwait(false);

                bool validationFailed = false;
                int usersProcessed = 0;

                foreach (var candidateUser in m_OneDriveUsers)
                {
                    usersProcessed++;
                    // Reports the running count of users, not a fraction. The third user reports
                    // 3.
                    ValidationReport.Report(usersProcessed);
                    IProgress<double> userReporter = new Progress<double>();
                    string personalSiteUrl = null;
                    bool performOperationAsSiteAdmin = false;

                    try
                    {
                        personalSiteUrl = candidateUser.PersonalUrl;

                        if (string.IsNullOrWhiteSpace(personalSiteUrl))
                            personalSiteUrl = await m_AdminContext.GetPersonalSiteUrl(candidateUser.LoginName);

                        if (string.IsNullOrWhiteSpace(personalSiteUrl))
                        {
                            LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                                Strings.CMPackageCloudStorageClientPoolMethodValidate,
                                Strings.PersonalSiteRetrievalFailed, candidateUser.LoginName);
                            continue;
                        }

                        // As in ExecuteAsync, 0 and -1 both skip the user without marking
                        // validation as failed.
                        int entitiesFiltered = await FilterEntitiesAsync(personalSiteUrl);

                        if (entitiesFiltered <= 0)
                        {
                            LogService.ActiveLogWriter.WriteWarning(m_CorrelationID, Strings.CMPackageCloudMigratorClassName,
                                Strings.CMPackageCloudStorageClientPoolMethodValidate,
                                Strings.UserDrivesOneDriveNotAccessible,
                                personalSiteUrl, candidateUser.UserID, candidateUser.LoginName);
                            continue;
                        }

                        performOperationAsSiteAdmin = false;
                        // A failed grant below skips the user without marking validation as
                        // failed.
                        SPOnlineClaimsContext personalSiteContext = await SPOnlineClaimsContext.CreateContextAsync(personalSiteUrl, m_AdminContext, true);
                        if (!personalSiteContext.IsSiteAdmin)
                        {
                            LogService.Trace(() =>
                            {
                                LogService.ActiveLogWriter.WriteLine(m_CorrelationID, Strings.CMPackageCloudMigratorClassName,
                                    Strings.CMPackageCloudStorageClientPoolMethodValidate,
                                    Strings.CheckingAndClaimingAccessFromUser, personalSiteContext.LoginName,
                                    personalSiteUrl);
                            });

                            string errorMessage = string.Empty;

                            //Since user does not have admin privilege to personal site, grant
                            if (m_AdminContext.Site.GrantSiteAdminAccess(personalSiteUrl, out errorMessage))
                            {
                                LogService.ActiveLogWriter.WriteLine(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                                    Strings.CMPackageCloudStorageClientPoolMethodValidate,
                                    Strings.AccessUpdatedDuringMigrationJobExecution,
                                    personalSiteUrl, personalSiteContext.LoginName);

                                performOperationAsSiteAdmin = true;

                                //Close this context & re-open personalsite context
                                personalSiteContext.Dispose();
                                personalSiteContext = null;
                                personalSiteContext = await SPOnlineClaimsContext.CreateContextAsync(personalSiteUrl, m_AdminContext, true);
                            }
                            else
                            {
                                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudMigratorClassName,
                                    Strings.CMPackageCloudStorageClientPoolMethodValidate,
                                    Strings.UnableToAccessUserPersonalSite,
                                    personalSiteContext.LoginName, personalSiteUrl, errorMessage);
                                continue;
                            }

                            errorMessage = null;
                        }

                        // Each user's settings are loaded by the pool's own project name before
                        // being pointed at the personal site.
                        ProjectSettings project = await ProjectSettings.LoadProjectAsync(m_Settings.Name);
                        project.Url = personalSiteContext.Web.Url;
                        project.PersonalSiteUserID = candidateUser.UserID;
                        project.MigrationJobType = Pelvera.DocKIT.Core.Settings.JobType.PersonalSite;

                        CMPackageCloudStorageClient client = new CMPackageCloudStorageClient(personalSiteContext, project, this);

                        await client.LoadEntitiesAsync();

                        if (client.Entities.Count == 0)
                        {
                            LogService.ActiveLogWriter.WriteWarning(client.CorrelationID, Strings.CMPackageCloudMigratorClassName,
                                Strings.CMPackageCloudMigratorMethodExecute,
                                Strings.UserDrivesOneDriveNotAccessible, project.Url, project.PersonalSiteUserID, candidateUser.LoginName);
                            continue;
                        }

                        // The pool acts as the client's validator, so the client shares the pool's
                        // tracker, validator type and fix-run flag.
                        client.ValidationID = this;
                        client.IsFixRun = IsFixRun;
                        client._Validationtracker = m_identifier.Activitytracker;
                        // The client's progress goes to a fresh per-user reporter, not to the
                        // pool's ValidationReport.
                        client.ValidationReport = new Progress<double>(value => userReporter.Report(value));

                        // Rights are revoked here after a successful validation; otherwise the
                        // finally block below revokes them. Clients and contexts made here are
                        // never disposed.
                        if (await client.ValidateAsync().ConfigureAwait(false))
                        {
                            if (performOperationAsSiteAdmin)
                            {
                                string revokeMessage = string.Empty;
                                if (m_AdminContext.Site.RevokeSiteAdminAccess(personalSiteUrl, out revokeMessage))
                                {
                                    LogService.ActiveLogWriter.WriteLine(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                                        Strings.CMPackageCloudStorageClientPoolMethodManageAccess,
                                        Strings.UserAccessReverted, personalSiteUrl, "");
                                }
                                else
                                {
                                    LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                                        Strings.CMPackageCloudStorageClientPoolMethodManageAccess,
                                        Strings.FailedToRevokeUserAccess, personalSiteUrl, "", revokeMessage);
                                }
                                // Cleared so the finally below does not revoke a second time.
                                performOperationAsSiteAdmin = false;
                            }
                        }
                        else
                        {
                            validationFailed = true;
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                            Strings.CMPackageCloudStorageClientPoolMethodExecute, ex.Message);
                    }
                    finally
                    {
                        // Revokes rights left over from a failed validation, an exception, or a
                        // skip made after a grant. Null context and client mean nothing is
                        // disposed.
                        if (performOperationAsSiteAdmin)
                            ReleaseClientAccess(true, personalSiteUrl, candidateUser.LoginName, null, null);
                    }
                }

                // Users skipped before validation count as passing.
                return !validationFailed;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                    Strings.CMPackageCloudStorageClientPoolMethodExecute, ex.Message);
                return false;
            }
        }

        /// <returns>Number of cancellations (>1 incase cancel is recieved multiple time)</returns>
        public int Cancel()
        {
            // The Interlocked increment gives each call its own count, and the first call returns
            // 1. Every call raises the result to Cancelled, marks the global report as cancelled
            // and reports it.
            int iRetValue = Interlocked.Increment(ref m_Cancelled);
            LogService.ActiveLogWriter.WriteWarning(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                Strings.CMPackageCloudStorageClientPoolMethodCancel,
                string.Format(Strings.CancellationRequestedActualRequestsProcessed, iRetValue));
            UpdateExecutionResult(ExecutionResult.Cancelled);
            m_GlobalStatistics._isJobCancelled = true;
            m_GlobalStatistics.CurrentStage = CMPackageCloudUploadStages.CancellationStage;
            UniversalStatisticsReporter.Report(m_GlobalStatistics);
            // The token source is cancelled only when it is not already, so FolderTraversers and
            // anyone holding Token see the stop.
            if (!m_CancellationTokenSource.IsCancellationRequested)
                m_CancellationTokenSource.Cancel();
            return iRetValue;
        }

        /// <summary>
        /// Writes two warnings for the given file and ID and changes no counter, flag or token.
        /// </summary>
        public void Cancel(Guid uniqueID, string sourceFilePath)
        {
            LogService.ActiveLogWriter.WriteWarning(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                Strings.CMPackageCloudStorageClientPoolMethodCancel,
                string.Format(Strings.CancellationRequestedForSourceFilePath, sourceFilePath, uniqueID));

            LogService.ActiveLogWriter.WriteWarning(m_CorrelationID, Strings.CMPackageCloudStorageClientPoolClassName,
                Strings.CMPackageCloudStorageClientPoolMethodCancel,
                string.Format(Strings.CancellationRequestSucceeded, sourceFilePath, uniqueID));
        }
        #endregion ICancellable
    }
}
