/*
 * Reads entities back out of a table store that another component is filling in batches, and
 * pushes them through a bounded dataflow pipeline into the subclass's OnPropagateEntity.
 * LinkToAsync attaches the reader to the store and subscribes to its events; it must run first,
 * because every other method uses _tableStore. CommencePropagation marks the reader Ready and
 * starts a background propagation task; after that, each PostBatchCommitted event refreshes the
 * record count and may start the task again. The task runs indexed queries while population is
 * still going, then one segmented query once PopulationCompleted has fired. It finishes by
 * draining the pipeline and calling OnPropagationComplete.
 */
using System;
using System.Data.SQLite;
using System.Threading;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.Utilities;
using ISQLiteEntityReadable = Pelvera.DocKIT.Core.Utilities.ISQLiteEntityReadable;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Subclasses provide OnPropagateEntity for each entity and OnPropagationComplete for the end
    /// of the run; they may also override ValidateEntity.
    /// </summary>
    internal abstract class SharePointEntityReader<TEntity> where TEntity : class, ISQLiteEntityReadable, new()
    {
        private readonly BufferBlock<TEntity> _entities;
        private readonly ActionBlock<TEntity> _processEntitiesAction;

        protected string _readerName;
        protected readonly SharePointSourceHandler _sourceHandler;
        protected IConsumableTableStore _tableStore;

        /// <summary>
        /// Stays Paused from LinkToAsync until CommencePropagation sets Ready; it returns to Paused
        /// when an entity fails validation or sending, and becomes Completed after
        /// OnPropagationComplete.
        /// </summary>
        private SharePointTableEntityReaderState _state;
        private long _recordCount;
        /// <summary>
        /// 1-based index of the next record to read; it is only advanced after an entity has been
        /// accepted into the buffer.
        /// </summary>
        private long _recordIndex = 1;

        private object _syncObject = new object();
        private Task _propagationTask;
        protected long _safeToUseSegmentedReading;
        /// <summary>
        /// Acts as a run guard: only the caller that raises it from 0 to 1 starts a task, and the
        /// task lowers it again in its finally block.
        /// </summary>
        protected long _propagationProcessState;

        internal SharePointEntityReader(SharePointSourceHandler sourceHandler, int maxDegreeOfParallelism)
        {
            _sourceHandler = sourceHandler;
            _readerName = DemoStrings.ReaderName;

            // The buffer holds twice the parallelism, and the action block holds that many more.
            // With maxDegreeOfParallelism 4, up to 8 + 4 = 12 entities are in flight before
            // SendAsync waits, which keeps the reader from running far ahead of processing.
            _entities = new BufferBlock<TEntity>(new DataflowBlockOptions { BoundedCapacity = 2 * maxDegreeOfParallelism });
            _processEntitiesAction = new ActionBlock<TEntity>(entity => this.OnPropagateEntity(entity), new ExecutionDataflowBlockOptions { BoundedCapacity = maxDegreeOfParallelism, MaxDegreeOfParallelism = maxDegreeOfParallelism });
            // PropagateCompletion lets the single _entities.Complete() call in
            // CommencePropagationAsync also finish the action block once it drains.
            _entities.LinkTo(_processEntitiesAction, new DataflowLinkOptions { PropagateCompletion = true });
        }

        /// <summary>
        /// Raised by the store after each commit. It starts propagation only if the reader is Ready
        /// and no task is running; events that arrive before CommencePropagation only log a
        /// warning.
        /// </summary>
        private void PostBatchCommitted(object sender, EventArgs e)
        {
            var recordIndex = Interlocked.Read(ref _recordIndex);
            // Exchange returns the previous count, so the logged recordCount is the value before
            // this refresh, while _recordCount now holds the store's committed total.
            var recordCount = Interlocked.Exchange(ref _recordCount, _tableStore.TotalEntityCount);
            lock (_syncObject)
            {
                if (CanCommencePropagation && _state == SharePointTableEntityReaderState.Ready)
                {
                    // The increment is both the test and the claim; a caller that loses the race
                    // undoes its increment below so the counter stays at the number of running
                    // tasks.
                    if (Interlocked.Increment(ref _propagationProcessState) == 1)
                    {
                        _propagationTask = Task.Run(() => CommencePropagationAsync());
                        LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_sourceHandler.CorrelationID, _readerName, DemoStrings.PostBatchCommittedMethodName, new[] { _tableStore.TableName, string.Format(DemoStrings.ReaderStateFormat, recordIndex, recordCount), DemoStrings.PropagationStarted }));
                    }
                    else
                    {
                        LogService.ActiveLogWriter.WriteWarning(_sourceHandler.CorrelationID, _readerName, DemoStrings.PostBatchCommittedMethodName, new[] { DemoStrings.PropagationTaskIsRunningAlready });
                        Interlocked.Decrement(ref _propagationProcessState);
                    }
                }
                else
                {
                    var propagationState = DemoStrings.NoPropagationTaskIsRunning;
                    if (_propagationTask != null)
                    {
                        propagationState = CanCommencePropagation ? DemoStrings.PropagationTaskCanBeCommenced : string.Format(DemoStrings.PropagationTaskIsInState, _propagationTask.Status);
                    }
                    LogService.ActiveLogWriter.WriteWarning(_sourceHandler.CorrelationID, _readerName, DemoStrings.PostBatchCommittedMethodName, new[] { _tableStore.TableName, string.Format(DemoStrings.ReaderStateFormat, recordIndex, recordCount), string.Format(DemoStrings.ReaderTableState, _state), propagationState });
                }
            }
        }

        /// <summary>
        /// Unlike the event path, this method starts a task only when at least one record is
        /// committed. Any exception is logged rather than thrown.
        /// </summary>
        internal void CommencePropagation()
        {
            try
            {
                if (_state != SharePointTableEntityReaderState.Completed)
                {
                    // Setting Ready here is what lets later PostBatchCommitted events restart
                    // propagation after a pause.
                    _state = SharePointTableEntityReaderState.Ready;
                    Interlocked.Exchange(ref _recordCount, _tableStore.TotalEntityCount);
                    lock (_syncObject)
                    {
                        if (CanCommencePropagation && RecordCount > 0)
                        {
                            if (Interlocked.Increment(ref _propagationProcessState) == 1)
                            {
                                _propagationTask = Task.Run(() => CommencePropagationAsync());
                                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_sourceHandler.CorrelationID, _readerName, DemoStrings.CommencePropagationMethodName, new[] { _tableStore.TableName, string.Format(DemoStrings.ReaderStateFormat, RecordIndex, RecordCount), DemoStrings.PropagationStarted }));
                            }
                            else
                            {
                                LogService.ActiveLogWriter.WriteWarning(_sourceHandler.CorrelationID, _readerName, DemoStrings.CommencePropagationMethodName, new[] { DemoStrings.PropagationTaskIsRunningAlready });
                                Interlocked.Decrement(ref _propagationProcessState);
                            }
                        }
                        else
                        {
                            var propagationState = DemoStrings.NoPropagationTaskIsRunning;
                            if (_propagationTask != null)
                            {
                                propagationState = CanCommencePropagation ? DemoStrings.PropagationTaskCanBeCommenced : string.Format(DemoStrings.PropagationTaskIsInState, _propagationTask.Status);
                            }
                            LogService.ActiveLogWriter.WriteWarning(_sourceHandler.CorrelationID, _readerName, DemoStrings.CommencePropagationMethodName, new[] { _tableStore.TableName, string.Format(DemoStrings.ReaderStateFormat, RecordIndex, RecordCount), string.Format(DemoStrings.ReaderTableState, _state), propagationState });
                        }
                    }
                }
                else
                {
                    LogService.ActiveLogWriter.WriteWarning(_sourceHandler.CorrelationID, _readerName, DemoStrings.CommencePropagationMethodName, new[] { _tableStore.TableName, string.Format(DemoStrings.ReaderStateFormat, RecordIndex, RecordCount), DemoStrings.EntityReaderStateCompleted });
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(_sourceHandler.CorrelationID, _readerName, DemoStrings.CommencePropagationMethodName, new[] { ex.Message });
            }
        }

        private void PopulationCompleted(object sender, EventArgs e)
        {
            // A counter above zero means the store has committed its last rows. The propagation
            // loop then stops its per-index queries and switches to the single segmented query.
            Interlocked.Increment(ref _safeToUseSegmentedReading);
            LogService.ActiveLogWriter.WriteLine(_sourceHandler.CorrelationID, _readerName, DemoStrings.PopulationCompletedMethodName, new[] { DemoStrings.PopulationCompleted, _tableStore.TableName, _tableStore.TotalEntityCount.ToString() });
        }

        /// <summary>
        /// Accepts an entity only while the next index is within the committed count. With
        /// _recordCount 50, entities are accepted at indexes 1 through 50; _recordIndex then
        /// becomes 51, so the next one is rejected and the reader pauses.
        /// </summary>
        protected virtual bool ValidateEntity(TEntity entity)
        {
            var recordIndex = Interlocked.Read(ref _recordIndex);
            var recordCount = Interlocked.Read(ref _recordCount);
            return recordIndex <= recordCount;
        }

        protected abstract Task OnPropagateEntity(TEntity entity);

        protected abstract Task OnPropagationComplete();

        /// <summary>
        /// Subscribes before checking the table. A failed check is logged and then treated like a
        /// missing table, so either way the method throws ApplicationException and the state stays
        /// unchanged.
        /// </summary>
        internal async Task LinkToAsync(IConsumableTableStore tableStore)
        {
            _tableStore = tableStore;
            _tableStore.PostBatchCommitted += PostBatchCommitted;
            _tableStore.PopulationCompleted += PopulationCompleted;

            var result = false;
            var tableName = _tableStore.TableName;
            try
            {
                result = await _sourceHandler._registry.CheckIfTableExistsAsync(tableName);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(_sourceHandler.CorrelationID, _readerName, DemoStrings.LinkToAsyncMethodName, new[] { tableName, ex.Message });
            }

            if (result)
            {
                _state = SharePointTableEntityReaderState.Paused;
            }
            else
            {
                throw new ApplicationException(string.Format(DemoStrings.MissingTableInStore, tableName));
            }
        }

        /// <summary>
        /// Returns the most recently started propagation task, or a short delay if none was
        /// started, so awaiting callers never receive null.
        /// </summary>
        protected internal virtual Task CompleteAsync()
        {
            if (_propagationTask != null)
            {
                return _propagationTask;
            }
            LogService.ActiveLogWriter.WriteWarning(_sourceHandler.CorrelationID, _readerName, DemoStrings.CompleteAsyncMethodName, new[] { DemoStrings.PropagationTaskConstructedAfterCommence });
            return Task.Delay(1);
        }

        /// <summary>
        /// Uses its own correlation ID so the log lines of one propagation run can be grouped
        /// together.
        /// </summary>
        private async Task CommencePropagationAsync()
        {
            var correlationID = Guid.NewGuid();
            try
            {
                // Each pass queries from the current RecordIndex. The loop ends once population
                // completes, the index passes the committed count, or a rejected entity pauses the
                // reader.
                while (!IsSafeToUseSegmentedReading && RecordIndex <= RecordCount && _state != SharePointTableEntityReaderState.Paused)
                {
                    var query = string.Format(DemoStrings.RecordsQueryFormat, _tableStore.TableName, _tableStore.PartitionKey, RecordIndex);
                    try
                    {
                        // Breaking here skips the segmented phase unless population has already
                        // completed.
                        if (!_sourceHandler.CanProceed) break;
                        await TraverseEntityAsync(correlationID, query);
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(correlationID, _readerName, DemoStrings.TraverseBlockForQueryMethodName, new[] { query, ex.Message });
                    }
                }

                // The final segmented read runs only after population is complete and while the
                // reader is still Ready, that is, not paused by a rejected entity.
                if (IsSafeToUseSegmentedReading && _state == SharePointTableEntityReaderState.Ready)
                {
                    var query = string.Format(DemoStrings.SegmentedRecordsQueryFormat, _tableStore.TableName, _tableStore.PartitionKey, RecordIndex);
                    await TraverseEntityAsync(correlationID, query).ConfigureAwait(false);

                    // The pipeline is also completed when the handler can no longer proceed, so a
                    // stopped run still drains and calls OnPropagationComplete.
                    if (_state == SharePointTableEntityReaderState.Ready || !_sourceHandler.CanProceed)
                    {
                        _entities.Complete();
                        await Task.WhenAll(_entities.Completion, _processEntitiesAction.Completion).ConfigureAwait(false);
                        await this.OnPropagationComplete();
                        // Completed makes later CommencePropagation calls log a warning instead of
                        // restarting.
                        _state = SharePointTableEntityReaderState.Completed;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(correlationID, _readerName, DemoStrings.TraverseBlockForQueryMethodName, new[] { _tableStore.TableName, string.Format(DemoStrings.ReaderStateFormat, RecordIndex, RecordCount), ex.Message });
            }
            finally
            {
                // Releases the run guard whether the task finished, paused or failed, so a later
                // commit event or CommencePropagation can start a new run.
                Interlocked.Decrement(ref _propagationProcessState);
            }
        }

        private async Task TraverseEntityAsync(Guid correlationID, string query)
        {
            try
            {
                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(correlationID, _readerName, DemoStrings.TraverseEntityMethodName, new[] { DemoStrings.PopulatingReaderQueueWith, query }));
                // The callback's boolean result reports whether reading should go on: false after
                // a rejected entity, otherwise the handler's CanProceed.
                await _sourceHandler._registry.ExecuteReaderAsync<TEntity>(new SQLiteCommand(query), async entity =>
                {
                    try
                    {
                        // SendAsync waits while the bounded blocks are full, which applies
                        // backpressure to the database read.
                        if (this.ValidateEntity(entity) && await _entities.SendAsync(entity))
                        {
                            var recordIndex = Interlocked.Increment(ref _recordIndex);
                            LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(correlationID, _readerName, DemoStrings.TraverseEntityMethodName, new[] { _tableStore.TableName, recordIndex.ToString() }));
                        }
                        else
                        {
                            LogService.ActiveLogWriter.WriteWarning(correlationID, _readerName, DemoStrings.TraverseEntityMethodName, new[] { DemoStrings.UnableToPropagateReaderElement, _tableStore.TableName, RecordIndex.ToString() });
                            // Pausing ends the indexed loop in CommencePropagationAsync and blocks
                            // restarts from commit events until CommencePropagation sets Ready
                            // again.
                            _state = SharePointTableEntityReaderState.Paused;
                            return false;
                        }
                    }
                    catch (Exception ex)
                    {
                        // An exception skips the entity without advancing _recordIndex, so the
                        // next indexed query starts at that same record again.
                        LogService.ActiveLogWriter.WriteError(correlationID, _readerName, DemoStrings.TraverseEntityMethodName, new[] { _tableStore.TableName, RecordIndex.ToString(), ex.Message });
                    }
                    return _sourceHandler.CanProceed;
                });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(correlationID, _readerName, DemoStrings.TraverseEntityMethodName, new[] { _tableStore.TableName, ex.Message });
                // Rethrown so the caller's per-query handler logs the query text as well.
                throw;
            }
        }

        protected long RecordIndex => Interlocked.Read(ref _recordIndex);
        protected long RecordCount => Interlocked.Read(ref _recordCount);
        /// <summary>
        /// True only when no propagation task holds the run guard.
        /// </summary>
        protected bool CanCommencePropagation => Interlocked.Read(ref _propagationProcessState) == 0;
        protected bool IsSafeToUseSegmentedReading => Interlocked.Read(ref _safeToUseSegmentedReading) > 0;
    }

}
