namespace Pelvera.Dockit.Planner.Core.Utilities
{
    using System;
    using System.Collections.Concurrent;
    using System.Data.Common;
    using System.Data.SQLite;
    using System.IO;
    using System.Threading;
    using System.Threading.Tasks;
    using System.Threading.Tasks.Dataflow;

    using Pelvera.DocKIT.Core.Logging;
    using ISQLiteEntityReadable = Pelvera.DocKIT.Core.Utilities.ISQLiteEntityReadable;

    /// <summary>
    /// Queues write commands into batches of up to 50 and commits each batch in one transaction on
    /// a single shared connection. Callers wait on CommitAsync(command) until their write has been
    /// saved.
    /// </summary>
    public sealed class SQLiteRegistryService
    {
        private string _connectionString;

        private SQLiteConnection _connection;

        private ConcurrentQueue<TaskCompletionSource<SQLiteCommand>> _allTriggers;

        private readonly Guid _correlationId;

        private readonly string _registryStoreFullName;

        private readonly CancellationToken _token;

        private readonly BatchBlock<SQLiteCommand> _commands;

        private readonly ActionBlock<SQLiteCommand[]> _commitAction;

        /// <summary>
        /// Counts commands sent but not yet committed. CommitAsync(command) and
        /// ReleaseAllTriggersIfRequired treat zero or less as nothing pending.
        /// </summary>
        private long _commandCount;

        internal SQLiteRegistryService(string registryStoreFullName, CancellationToken token)
        {
            this._registryStoreFullName = registryStoreFullName;
            this._token = token;
            this._correlationId = Guid.NewGuid();
            // The batch size and the capacity are both 50, so SendAsync waits once 50 commands are
            // buffered and not yet handed on.
            this._commands = new BatchBlock<SQLiteCommand>(50, new GroupingDataflowBlockOptions() { BoundedCapacity = 50 });
            // Capacity 1 and parallelism 1 mean only one batch, and so one transaction, runs on
            // the shared connection at a time.
            this._commitAction = new ActionBlock<SQLiteCommand[]>(entities => CommitAsync(entities), new ExecutionDataflowBlockOptions { BoundedCapacity = 1, MaxDegreeOfParallelism = 1 });

            // Completion passes on to the commit block, so CloseAsync can wait for the last batch
            // to be committed.
            this._commands.LinkTo(this._commitAction, new DataflowLinkOptions { PropagateCompletion = true });

            this._allTriggers = new ConcurrentQueue<TaskCompletionSource<SQLiteCommand>>();
        }

        public bool CanProceed { get { return !(this._token.IsCancellationRequested); } }

        /// <summary>
        /// Commits the given set of commands.
        /// </summary>
        /// <param name="commands">The commands to commit.</param>
        private async Task CommitAsync(SQLiteCommand[] commands)
        {
            bool releaseTask = false;
            TaskCompletionSource<SQLiteCommand> tcs = null;
            Exception failure = null;
            try
            {
                SQLiteCommand hotSpotCommand = null;
                // Only the oldest waiter is examined. Its AsyncState is the command it waits on,
                // or null if it waits on no particular command.
                if (this._allTriggers.TryPeek(out tcs) && tcs != null)
                {
                    hotSpotCommand = tcs.Task.AsyncState as SQLiteCommand;
                }
                
                if (commands.Length > 0)
                {
                    using (SQLiteTransaction transaction = this._connection.BeginTransaction())
                    {
                        foreach (SQLiteCommand command in commands)
                        {
                            // After cancellation the remaining commands are skipped, but those
                            // already executed are still committed below.
                            if (!this.CanProceed)
                            {
                                break;
                            }

                            using (command)
                            {
                                // This batch holds the waited-on command, so the oldest waiter can
                                // be released once the batch is done.
                                if (command == hotSpotCommand)
                                {
                                    releaseTask = true;
                                }

                                // A refused command is undone alone and the rest of the batch is
                                // still committed; its own waiter hears of the failure below.
                                try
                                {
                                    await ExecuteNonQueryAsync(transaction, command);
                                }
                                catch (Exception exception)
                                {
                                    LogService.ActiveLogWriter.WriteError(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.CommitAsync, exception.Message);
                                    if (command == hotSpotCommand) failure = exception;
                                }

                                LogService.Trace(() => { LogService.ActiveLogWriter.WriteLine(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.CommitAsync, releaseTask ? string.Format("(CommitAsync) : Executed Hot Spot Query - {0}", command.CommandText) : command.CommandText); });
                            }
                        }

                        transaction.Commit();

                        LogService.Trace(() => { LogService.ActiveLogWriter.WriteLine(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.CommitAsync, "(CommitAsync) : Committed all commands."); });
                    }
                }
                
                if (releaseTask == false)
                {
                    // A waiter with no specific command is released by whichever batch runs next.
                    releaseTask = (tcs != null) && (hotSpotCommand == null);
                }
            }
            catch (Exception exception)
            {
                failure = exception;
                LogService.ActiveLogWriter.WriteError(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.CommitAsync, exception.Message);
            }
            finally
            {
                // reduce the number of commands in commit queue once they are committed
                if (Interlocked.Add(ref _commandCount, -commands.Length) < 0)
                {
                    LogService.ActiveLogWriter.WriteWarning(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.CommitAsync, "(CommitAsync) : Command count is less than zero.");
                }

                // This runs in finally, so the oldest waiter is released even when the batch
                // failed; it then sees the failure instead of a save.
                if (releaseTask && this._allTriggers.TryDequeue(out tcs) && tcs != null)
                {
                    if (failure != null) tcs.TrySetException(failure); else tcs.TrySetResult(null);
                }

                // release the cancel signal if required
                this.ReleaseAllTriggersIfRequired();
            }
        }

        /// <summary>
        /// Creates the new store or opens the existing store if it doesn't exist.
        /// </summary>        
        internal async Task<bool> CreateOrOpenRegistryStoreAsync()
        {
            bool result = true;

            try
            {
                // new database store if it doesn't exist
                if (!File.Exists(this._registryStoreFullName))
                {
                    // Creates an empty file only. No tables are made here.
                    SQLiteConnection.CreateFile(this._registryStoreFullName);

                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.CreateOrOpenRegistryStore, ResourceKeys.CreateMsg, this._registryStoreFullName));
                }

                // The store path is placed into the connection string template.
                this._connectionString = string.Format(ResourceKeys.RegistryConnectionString, this._registryStoreFullName);

                this._connection = new SQLiteConnection(this._connectionString);
                await this._connection.OpenAsync();

                // Every row change on this connection is traced with its table, row id and kind of
                // change.
                this._connection.Update += (s, e) => LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.RegistryTableUpdate, e.Table, e.RowId.ToString(), e.Event.ToString()));

                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.CreateOrOpenRegistryStore, this._connectionString, ResourceKeys.SQLiteConnectionOpenMsg));
            }
            catch (Exception exception)
            {
                result = false;
                LogService.ActiveLogWriter.WriteError(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.CreateOrOpenRegistryStore, exception.Message);
            }

            return result;
        }

        /// <summary>
        /// Unlike CreateOrOpenRegistryStoreAsync, this never creates the file. A missing store is
        /// logged and returns false.
        /// </summary>
        internal async Task<bool> OpenRegistryStoreAsync()
        {
            bool result = true;

            try
            {
                if (!File.Exists(this._registryStoreFullName))
                {
                    LogService.ActiveLogWriter.WriteError(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.OpenRegistryStore, ResourceKeys.StoreNoExistMag, this._registryStoreFullName);

                    return false;
                }                
                
                this._connectionString = string.Format(ResourceKeys.RegistryConnectionString, this._registryStoreFullName);

                this._connection = new SQLiteConnection(this._connectionString);
                await this._connection.OpenAsync();

                this._connection.Update += (s, e) => LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.RegistryTableUpdate, e.Table, e.RowId.ToString(), e.Event.ToString()));
                
                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.OpenRegistryStore, this._connectionString, ResourceKeys.SQLiteConnectionOpenMsg));
            }
            catch (Exception exception)
            {
                result = false;
                LogService.ActiveLogWriter.WriteError(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.OpenRegistryStore, exception.Message);
            }

            return result;
        }

        /// <summary>
        /// Checks if a specific table exists.
        /// </summary>
        internal async Task<bool> CheckIfTableExistsAsync(string table)
        {
            bool result = false;

            using (SQLiteCommand command = new SQLiteCommand(ResourceKeys.CheckIfTableExists, this._connection))
            {
                command.Parameters.AddWithValue(ResourceKeys.TableName, table);
                object obj = await command.ExecuteScalarAsync();
                // The lookup returns a row only when the table exists, so any non-null scalar
                // means found.
                result = obj != null;
            }

            return result;
        }

        /// <summary>
        /// Executes a given command.
        /// </summary>
        /// <param name="command">The command to execute.</param>
        internal Task ExecuteNonQueryAsync(SQLiteCommand command)
        {
            // The count goes up before sending, so a commit that takes this command can never
            // subtract it before it has been added.
            Interlocked.Increment(ref _commandCount);

            // The returned task completes once the block accepts the command, not when the command
            // is saved. To wait for the save, use CommitAsync(command).
            return _commands.SendAsync(command);
        }

        /// <summary>
        /// Executes a nonquery command on the database.
        /// </summary>
        /// <param name="transaction">The transaction.</param>
        /// <param name="command">The command to execute.</param>
        private Task<int> ExecuteNonQueryAsync(SQLiteTransaction transaction, SQLiteCommand command)
        {
            // Each queued command is bound to the shared connection and the current batch
            // transaction just before it runs.
            command.Connection = this._connection;
            command.Transaction = transaction;

            return command.ExecuteNonQueryAsync();
        }

        /// <summary>
        /// Releases all triggers if required. Releases only when command queue is empty.
        /// </summary>
        internal void ReleaseAllTriggersIfRequired()
        {
            try
            {
                // Waiters are released when nothing is pending or when cancellation has been
                // requested.
                if (Interlocked.Read(ref _commandCount) <= 0 || !this.CanProceed)
                {
                    TaskCompletionSource<SQLiteCommand> tcs = null;
                    while (this._allTriggers.TryDequeue(out tcs))
                    {
                        if (tcs != null)
                        {
                            tcs.SetResult(null);
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.ReleaseAllTriggersIfRequired, exception.Message);
            }
        }

        /// <summary>
        /// Reads entity from the command and calls action.
        /// </summary>
        /// <typeparam name="TEntity">The type of the entity.</typeparam>
        /// <param name="command">The command.</param>
        /// <param name="action">The action to call.</param>
        /// <returns>Number of entities read.</returns>
        internal async Task<int> ExecuteReaderAsync<TEntity>(SQLiteCommand command, Action<TEntity> action)
            where TEntity : class, ISQLiteEntityReadable, new()
        {
            // Every row is read, and the action is called once per row. The count returned is the
            // number of rows read.
            int index = 0;

            // IMPORTANT: Database transactions (commit block) and normal read create a potential for dead lock
            // Make sure the connection is explicitly passed to command.
            // Looks like by default command establishes a connection on the fly if no connection is provided.
            command.Connection = this._connection;

            using (DbDataReader reader = await command.ExecuteReaderAsync())
            {
                while (await reader.ReadAsync())
                {
                    TEntity entity = new TEntity();

                    entity.ReadEntity(reader);

                    action.Invoke(entity);

                    index++;
                }
            }
            
            return index;
        }

        /// <summary>
        /// Reads entity from the command and calls asynchronous action.
        /// </summary>
        /// <typeparam name="TEntity">The type of the entity.</typeparam>
        /// <param name="command">The command.</param>
        /// <param name="action">The action to call.</param>
        /// <returns>Number of entities read.</returns>
        internal async Task<int> ExecuteReaderAsync<TEntity>(SQLiteCommand command, Func<TEntity, Task<bool>> action)
            where TEntity : class, ISQLiteEntityReadable, new()
        {
            // Stops at cancellation or when the action returns false. A row whose action returned
            // false is not counted.
            int index = 0;

            // IMPORTANT: Database transactions (commit block) and normal read create a potential for dead lock
            // Make sure the connection is explicitly passed to command.
            // Looks like by default command establishes a connection on the fly if no connection is provided.
            command.Connection = this._connection;

            using (DbDataReader reader = await command.ExecuteReaderAsync())
            {
                while (await reader.ReadAsync() && this.CanProceed)
                {
                    TEntity entity = new TEntity();

                    entity.ReadEntity(reader);

                    bool result = await action.Invoke(entity);
                    if (result == false)
                    {
                        break;
                    }

                    index++;
                }
            }
            
            return index;
        }

        /// <summary>
        /// Commits the specified command asynchronously.
        /// </summary>
        /// <param name="command">The command.</param>
        internal Task CommitAsync(SQLiteCommand command)
        {
            // Returns a task that completes when the batch holding the command has been committed,
            // and fails when the command was refused. With a null command, it completes after the
            // next batch.
            TaskCompletionSource<SQLiteCommand> tcs = null;

            // IMPORTANT: If no commands have been enqueued so far, do not proceed.
            if (Interlocked.Read(ref _commandCount) > 0)
            {
                tcs = new TaskCompletionSource<SQLiteCommand>(command);
                this._allTriggers.Enqueue(tcs);
                this.ReleaseAllTriggersIfRequired();
                // Flushes a partly filled batch so the waiter is not held until 50 commands build
                // up.
                this._commands.TriggerBatch();

                if (command != null)
                {
                    LogService.Trace(() => { LogService.ActiveLogWriter.WriteLine(this._correlationId, ResourceKeys.SQLiteRegistryService, ResourceKeys.CommitAsync, ResourceKeys.CommitAfterCommand, command.CommandText); });
                }

                return tcs.Task;
            }
            else
            {
                // Nothing is pending, so any waiters left over are released now instead of being
                // queued.
                if (this._allTriggers.TryDequeue(out tcs))
                {
                    do
                    {
                        if (tcs != null)
                        {
                            tcs.SetResult(null);
                        }
                    }
                    while (this._allTriggers.TryDequeue(out tcs));
                }

                // A short delay is returned so callers always get a task to await.
                return Task.Delay(1);
            }
        }

        /// <summary>
        /// Closes this registry.
        /// </summary>
        internal async Task CloseAsync()
        {
            // Completing the batch block sends any partial batch on. Both blocks are awaited so
            // every queued write is committed before returning.
            this._commands.Complete();
            await Task.WhenAll(this._commands.Completion, this._commitAction.Completion);
        }

        /// <summary>
        /// Closes only the connection. Call CloseAsync first so queued writes still have a
        /// connection when they are committed.
        /// </summary>
        internal void CloseStore()
        {
            if (this._connection != null)
            {
                this._connection.Close();
                this._connection.Dispose();
            }
        }

        internal string RegistryStoreName { get { return this._registryStoreFullName; } }
    }
}
