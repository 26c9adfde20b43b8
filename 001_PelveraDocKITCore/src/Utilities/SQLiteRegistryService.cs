/*
 * Queues SQLite write commands through a TPL Dataflow BatchBlock, which groups them into batches
 * of up to 50. Each batch goes to a single-threaded ActionBlock that runs it in one transaction on
 * a shared connection. A counter of pending commands and a queue of TaskCompletionSources let
 * CommitAsync return a task that finishes once the queued writes have run, so a later read sees
 * them. One of the two open methods must succeed before any other call, because every command uses
 * the connection they set. CloseAsync drains the pipeline and CloseStore then releases the
 * connection.
 */
using System;
using System.Collections.Concurrent;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;

namespace Pelvera.DocKIT.Core.Utilities
{
    /// <summary>
    /// Readers and table checks run straight on the connection, while writes go through the
    /// batching pipeline, so a read only sees queued writes after CommitAsync's task has finished.
    /// </summary>
    public sealed class SQLiteRegistryService
    {
        #region <<  Variables and Members  >>

        
        /// <summary>
        /// Built from a resource format with the store path as its argument, and set by whichever
        /// open method runs.
        /// </summary>
        private string connectionString;

        /// <summary>
        /// Null until an open method succeeds; batches, readers and table checks all use this one
        /// connection.
        /// </summary>
        private SQLiteConnection sqlConnect;

        /// <summary>
        /// A fresh id per instance, passed to most log writes so this instance's entries can be
        /// told apart.
        /// </summary>
        private readonly Guid uniqueId;

        private readonly string registryStore;
        /// <summary>
        /// Collects commands into arrays of BLOCK_COUNT; its bounded capacity makes SendAsync wait
        /// while the block is full.
        /// </summary>
        private readonly BatchBlock<SQLiteCommand> dataFlow;
        /// <summary>
        /// Runs one batch at a time, so transactions on the shared connection never overlap.
        /// </summary>
        private readonly ActionBlock<SQLiteCommand[]> actionFlow;

        /// <summary>
        /// This is a CancellationTokenSource which will be coming from the calling application
        /// The Callee must be always take the cognizance of this CancellationTokenSource externally
        /// It doesn't matter whether this service depends on it or not
        /// </summary>
        private readonly CancellationToken cancellationToken;

        #endregion

        #region <<  Construtors  >>
        
        /// <summary>
        /// The constructor accepts the below parameters to start with
        /// </summary>
        /// <param name="registryStoreFullName">Full Name of the Registry Store (Typically with .db extension)</param>
        public SQLiteRegistryService(string registryStoreFullName, CancellationToken token)
        {
            this.registryStore = registryStoreFullName;
            this.cancellationToken = token;
           
            this.uniqueId = Guid.NewGuid();
            // Batch size and bounded capacity are both BLOCK_COUNT, so at most one full batch is
            // buffered ahead of the executor.
            this.dataFlow = new BatchBlock<SQLiteCommand>(BLOCK_COUNT, new GroupingDataflowBlockOptions { BoundedCapacity = BLOCK_COUNT });
            this.actionFlow = new ActionBlock<SQLiteCommand[]>((entities) => this.Execute(entities), new ExecutionDataflowBlockOptions { BoundedCapacity = 1, MaxDegreeOfParallelism = 1 });
            // Propagating completion lets CloseAsync complete only dataFlow; actionFlow then
            // completes after its last batch has run.
            this.dataFlow.LinkTo(this.actionFlow, new DataflowLinkOptions { PropagateCompletion = true });
            this.awaitingCommit = new ConcurrentQueue<TaskCompletionSource<SQLiteCommand>>();
        }


        #endregion

        #region <<  Public Properties  >>

        /// <summary>
        /// Turns false once the token is cancelled; batches then skip their remaining commands,
        /// readers stop, and every waiter is released.
        /// </summary>
        public bool CanProceed
        {
            get
            {
                return !this.cancellationToken.IsCancellationRequested;
            }
        }

        #endregion

        #region <<  Private Methods  >>
    private const int BLOCK_COUNT = 50;
        /// <summary>
        /// Commands sent but not yet run: raised by one in ExecuteNonQueryAsync and lowered by a
        /// whole batch length in Execute.
        /// </summary>
        long pendingBlocks = 0L;

        /// <summary>
        /// Runs one batch in a single transaction, then lowers the pending count and releases
        /// waiters whose writes are now saved.
        /// </summary>
        private async Task Execute(params SQLiteCommand[] commands)
        {
            var releaseTask = false;

            try
            {
                // The head waiter is only peeked here; it is dequeued in the finally block, and
                // only once this batch is known to release it.
                SQLiteCommand releaseCommand = null;
                TaskCompletionSource<SQLiteCommand> tcs;
                if (this.awaitingCommit.TryPeek(out tcs) && tcs != null)
                {
                    releaseCommand = tcs.Task.AsyncState as SQLiteCommand;
                }

                if (commands.Length > 0)
                {
                    try
                    {
                        // If any command throws, the uncommitted transaction is disposed, which
                        // rolls back the whole batch, and the error is only logged.
                        using (var trans = this.sqlConnect.BeginTransaction())
                        {
                            foreach (var command in commands)
                            {
                                // A cancelled run skips the commands after this point, but the
                                // transaction is still committed with the ones already executed.
                                if (!this.CanProceed)
                                    break;

                                // Each command is disposed after it runs, so a command handed to
                                // ExecuteNonQueryAsync must not be reused.
                                using (command)
                                {
                                    // Reference comparison: only the exact instance given to
                                    // CommitAsync marks this batch as the one that releases the
                                    // head waiter.
                                    if (command == releaseCommand)
                                        releaseTask = true;

                                    await PerformTransaction(trans, command);
                                    Core.Logging.LogService.Trace(() => Core.Logging.LogService.ActiveLogWriter.WriteLine(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("ItemHydrateCount"), new string[] { releaseTask ? string.Format(Resources.View.GetString("CommandHasBeenPerformedForFile"), command.CommandText) : command.CommandText }));
                                }
                            }
                            trans.Commit();
                            Core.Logging.LogService.Trace(() => Core.Logging.LogService.ActiveLogWriter.WriteLine(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("ItemHydrateCount"), new string[] { Resources.View.GetString("ItemHydrationHasBeenCompletted") }));
                        }
                    }
                    catch (Exception transactionException)
                    {
                        Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.View.GetString("ApplicationName"), Resources.View.GetString("ItemHydrateCount"), new string[] { transactionException.Message });
                    }
                }

                // A waiter created by CommitAsync(null) carries no command, so the next batch to
                // finish releases it; a waiter whose command was not in this batch stays queued.
                if (!releaseTask)
                {
                    releaseTask = (tcs != null) && (releaseCommand == null);
                }
                releaseCommand = null;
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("ItemHydrateCount"), new string[] { ex.Message });
            }
            finally
            {
                // The counter is raised once per queued command and lowered here by a whole batch
                // once it has run, so a caller of CommitAsync waits while its batch is saving; a
                // negative result means more commands ran than were counted; that is logged as a
                // warning and execution carries on.
                if (Interlocked.Add(ref this.pendingBlocks, -1 * commands.Length) < 0L)
                {
                    Core.Logging.LogService.ActiveLogWriter.WriteWarning(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("ItemHydrateCount"), new string[] { Resources.View.GetString("InvalidBlocksScenarioEncountered") });
                }

                // Only the head waiter is released here; any others are released by
                // ReleaseAllTriggersIfRequired once the count reaches zero.
                if (releaseTask)
                {
                    TaskCompletionSource<SQLiteCommand> releaseTaskCompletion;
                    if (this.awaitingCommit.TryDequeue(out releaseTaskCompletion) && releaseTaskCompletion != null)
                    {
                        releaseTaskCompletion.TrySetResult(null);
                    }
                }
                // Example: 50 commands are sent, a batch of 50 runs, and the count falls from 50
                // to 0, so every queued waiter is released.
                this.ReleaseAllTriggersIfRequired();
            }
        }

        /// <summary>
        /// Binds the shared connection and the batch transaction to the command; the task yields
        /// the affected row count.
        /// </summary>
        private Task<int> PerformTransaction(SQLiteTransaction trans, SQLiteCommand command)
        {
            command.Connection = this.sqlConnect;
            command.Transaction = trans;
            return command.ExecuteNonQueryAsync();
        }


        #endregion
        #region <<  Registry Store Creation and Opening  >>

        /// <summary>
        /// Creates an empty database file if none exists, then opens it. Any exception is logged
        /// and turned into a false result rather than thrown.
        /// </summary>
        public async Task<bool> CreateOrOpenRegistryStoreAsync()
        {
            var isSuccess = false;
            try
            {
                if (!File.Exists(this.registryStore))
                {
                    SQLiteConnection.CreateFile(this.registryStore);

                    Core.Logging.LogService.Trace(() =>
                        Core.Logging.LogService.ActiveLogWriter.WriteLine(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("ItemHydrateCount"), new string[] { Resources.View.GetString("RegistrySqliteStoreCreationHasBeenCompleted"), this.registryStore }));
                }

                this.connectionString = string.Format(Resources.View.GetString("SqliteConnectionStringFormat"), this.registryStore);
                this.sqlConnect = new SQLiteConnection(this.connectionString);

                await this.sqlConnect.OpenAsync();
                // Subscribing to Update logs the table, row id and kind of change for every row
                // the connection modifies.
                this.sqlConnect.Update += SQLiteConnection_Update;

                Core.Logging.LogService.Trace(() =>
                    Core.Logging.LogService.ActiveLogWriter.WriteLine(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("ItemHydrateCount"), new string[] { this.connectionString, Resources.View.GetString("RegistrySqliteStoreConnectionObjectPreparationHasBeenCompleted") }));

                isSuccess = true;
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("ItemHydrateCount"), new string[] { ex.Message });
            }

            return isSuccess;

        }

        /// <summary>
        /// Trace-only handler for the connection's row-change event.
        /// </summary>
        void SQLiteConnection_Update(object sender, UpdateEventArgs e)
        {
            Core.Logging.LogService.Trace(() =>
                Core.Logging.LogService.ActiveLogWriter.WriteLine(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("ItemExecuteCount"), new string[] { e.Table, e.RowId.ToString(), e.Event.ToString() }));
        }

        #endregion
        #region <<  Opening Existing Registry Store  >>
        /// <summary>
        /// Unlike CreateOrOpenRegistryStoreAsync, a missing file is not created: an error is
        /// logged, no connection is made, and the result is false.
        /// </summary>
        public async Task<bool> OpenRegistryStoreAsync()
        {
            var isSuccess = false;
            try
            {
                if (!File.Exists(this.registryStore))
                {
                    Core.Logging.LogService.ActiveLogWriter.WriteError(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("RegistryOperationTitle"), new[] { Resources.View.GetString("RegistryStoreDoesntAlreadyExist"), this.registryStore });
                }
                else
                {
                    this.connectionString = string.Format(Resources.View.GetString("SqliteConnectionStringFormat"), this.registryStore);

                    this.sqlConnect = new SQLiteConnection(this.connectionString);

                    await this.sqlConnect.OpenAsync();

                    this.sqlConnect.Update += SQLiteConnection_Update;

                    Core.Logging.LogService.Trace(() =>
                        Core.Logging.LogService.ActiveLogWriter.WriteLine(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("RegistryOperationTitle"), new string[] { this.connectionString, Resources.View.GetString("RegistrySqliteStoreConnectionObjectPreparationHasBeenCompleted") }));

                    isSuccess = true;
                }

            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("RegistryOperationTitle"), new string[] { ex.Message });
            }
            return isSuccess;
        }
        #endregion


        #region <<  Check if the table exists  >>
        /// <summary>
        /// Runs the resource query with the table name bound as a parameter and reports true when
        /// the scalar result is non-null. There is no catch, so exceptions reach the caller.
        /// </summary>
        public async Task<bool> CheckIfTableExistsAsync(string table)
        {
            var status = false;
            using (var command = new SQLiteCommand(Resources.View.GetString("CheckIfTableExistsQueryFormat"), this.sqlConnect))
            {
                command.Parameters.AddWithValue(Resources.View.GetString("CheckIfTableExistsQueryTableNameParameter"), table);
                var obj = await command.ExecuteScalarAsync();
                status = (obj != null);
            }
            return status;
        }

        #endregion


        #region <<  ExecuteNonQueryAsync Call for a batch  >>

        /// <summary>
        /// The count is raised before sending so it already covers this command when a batch could
        /// run it. The returned task finishes when the block takes the command, not when it
        /// executes; await CommitAsync to wait for execution.
        /// </summary>
        public Task ExecuteNonQueryAsync(SQLiteCommand command)
        {
           
                    Interlocked.Increment(ref this.pendingBlocks);
                    return this.dataFlow.SendAsync(command);
               
        }

        #endregion

        /// <summary>
        /// Releases every waiter when nothing is pending or the token is cancelled. It runs after
        /// each batch and inside CommitAsync, and any exception is logged.
        /// </summary>
        public void ReleaseAllTriggersIfRequired()
        {
            try
            {
                if (Interlocked.Read(ref this.pendingBlocks) <= 0L || this.CanProceed == false)
                {
                    TaskCompletionSource<SQLiteCommand> releaseTaskCompletion;
                    while (awaitingCommit.TryDequeue(out releaseTaskCompletion))
                    {
                        if (releaseTaskCompletion != null)
                        {
                            releaseTaskCompletion.SetResult(null);
                        }
                    };
                }
            }
            catch(Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("RegistryOperationTitle"), new string[] { ex.Message });

            }
           
        }

      
        #region <<  ExecuteReader for performing SELECT from the table  >>

        /// <summary>
        /// Builds one TEntity per row through ReadEntity and passes it to the action. It returns
        /// how many rows were handled, and on an exception it logs and returns the count so far.
        /// </summary>
        public async Task<int> ExecuteReaderAsync<TEntity>(SQLiteCommand command, Action<TEntity> action)
            where TEntity : class, ISQLiteEntityReadable, new()
        {
            var readCount = 0;

            try
            {
                command.Connection = this.sqlConnect;

                // Queued writes are not waited for here, so await CommitAsync first to read them.
                var reader = await command.ExecuteReaderAsync();

                using (reader)
                {
                    while (this.CanProceed && (await reader.ReadAsync()))
                    {
                        var entity = new TEntity();
                        entity.ReadEntity(reader);
                        action(entity);
                        readCount++;
                    }
                }
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.View.GetString("ApplicationName"), Resources.View.GetString("RegistryReadOperationTitle"), new string[] { Resources.View.GetString("RegistryReadOperationErrorMessage"), ex.Message });
            }


            return readCount;
        }

        /// <summary>
        /// The callback returns false to stop early, and that row is not counted; on an exception
        /// the result is -1. Example: three true results then a false give 3.
        /// </summary>
        public async Task<int> ExecuteReaderAsync<TEntity>(SQLiteCommand command, Func<TEntity, Task<bool>> action)
           where TEntity : class, ISQLiteEntityReadable, new()
        {
            int readCount = 0;

            try
            {
                command.Connection = this.sqlConnect;

                var reader = await command.ExecuteReaderAsync();

                using (reader)
                {
                    while (this.CanProceed && (await reader.ReadAsync()))
                    {
                        var entity = new TEntity();
                        entity.ReadEntity(reader);

                        if (!(await action(entity)))
                        {
                            break;
                        }
                        readCount++;
                    }
                }
            }
            catch (Exception ex)
            {
                readCount = -1;
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.View.GetString("ApplicationName"), Resources.View.GetString("RegistryReadOperationTitle"), new string[] { Resources.View.GetString("RegistryReadOperationRaceConditionMessage"), ex.Message });
            }

            return readCount;

        }
        #endregion

        /// <summary>
        /// FIFO of waiters whose AsyncState holds the command passed to CommitAsync; it is read by
        /// Execute and emptied by the release paths.
        /// </summary>
        private readonly ConcurrentQueue<TaskCompletionSource<SQLiteCommand>> awaitingCommit;

        #region <<  Commit to Move Any Pending ExecuteNonQuery operations and do ExecuteReader afterwards  >>
        /// <summary>
        /// The given command is only stored with the waiter and logged, never executed here. The
        /// caller runs it once the returned task finishes.
        /// </summary>
        public Task CommitAsync(SQLiteCommand command)
        {

            TaskCompletionSource<SQLiteCommand> releaseTaskCompletion;
            // The pending check and the enqueue are not atomic, so the pending count is checked
            // again after the enqueue in case a batch finished in between.
            if (Interlocked.Read(ref this.pendingBlocks) > 0L)
            {
                releaseTaskCompletion = new TaskCompletionSource<SQLiteCommand>(command);
                this.awaitingCommit.Enqueue(releaseTaskCompletion);
                this.ReleaseAllTriggersIfRequired();
                // Pushes out a partial batch so fewer than BLOCK_COUNT pending commands don't sit
                // unexecuted. Example: 7 pending give a batch of 7, the count goes 7 to 0, and the
                // waiter is released.
                this.dataFlow.TriggerBatch();
                if (command != null)
                {
                    Core.Logging.LogService.Trace(() =>
                        Core.Logging.LogService.ActiveLogWriter.WriteLine(this.uniqueId, Resources.View.GetString("ApplicationName"), Resources.View.GetString("ItemHydrateCount"), new string[] {
                    Resources.View.GetString("ReadQueryExecutionRequest") ,command.CommandText }));
                }

                return  releaseTaskCompletion.Task;
            }
            else
            {
                // release any awaiting commits
                if (this.awaitingCommit.TryDequeue(out releaseTaskCompletion))
                {
                    // With nothing pending, every leftover waiter is released before returning.
                    do
                    {
                        if (releaseTaskCompletion != null)
                        {

                            releaseTaskCompletion.SetResult(null);
                        }
                    } while (this.awaitingCommit.TryDequeue(out releaseTaskCompletion));
                }
                // Returns a task that finishes after a 1 ms delay.
                return Task.Delay(1);
            }

        }

        #endregion


        #region <<  Finishes off the registry store operation  >>

        /// <summary>
        /// Completing the BatchBlock flushes any partial batch as a final one. The connection stays
        /// open, so call CloseStore afterwards.
        /// </summary>
        public async Task CloseAsync()
        {
            this.dataFlow.Complete();

            await Task.WhenAll(this.dataFlow.Completion, this.actionFlow.Completion);
        }

        #endregion

        #region <<  Close the Registry Store  >>

        /// <summary>
        /// Call this after CloseAsync so no batch is still using the connection when it is
        /// disposed.
        /// </summary>
        public void CloseStore()
        {
            if (this.sqlConnect != null)
            {
                this.sqlConnect.Close();
                this.sqlConnect.Dispose();
            }
        }


        #endregion

        #region <<  Public Properties  >>

        /// <summary>
        /// The store path exactly as given to the constructor.
        /// </summary>
        public string RegistryStoreName
        {
            get { return this.registryStore; }
        }

        #endregion



    }
}
