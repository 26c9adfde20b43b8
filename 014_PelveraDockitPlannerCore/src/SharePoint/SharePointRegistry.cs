/*
 * Keeps a SQLite registry table that another component fills with SharePoint items, and exposes it
 * as an IConsumableTableStore to readers. MountAsync creates the table. SendAsync inserts one row
 * per item and commits every 50 inserts, and each commit raises PostBatchCommitted so readers can
 * pick up the new TotalEntityCount. CloseAsync commits the remaining rows and raises
 * PostBatchCommitted and then PopulationCompleted.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Threading;
using System.Threading.Tasks;
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public sealed class SharePointRegistry : IConsumableTableStore
    {
        private readonly SharePointSourceHandler _sourceHandler;
        private readonly string _insertQueryString;
        private readonly string _tableName;
        private readonly string _partitionKey;

        /// <summary>
        /// Number of rows inserted since the last commit.
        /// </summary>
        private long _batchCount;
        /// <summary>
        /// Index of the most recently inserted row, starting at 1 for the first.
        /// </summary>
        private long _entityIndex;
        /// <summary>
        /// Rows covered by commits so far; it is exposed as TotalEntityCount and bounds what
        /// readers may query.
        /// </summary>
        private long _entityCount;

        internal SharePointRegistry(SharePointSourceHandler sourceHandler)
        {
            _sourceHandler = sourceHandler;
            _tableName = DemoStrings.TableName;
            _insertQueryString = string.Format(DemoStrings.FileInsertionQuery, _tableName);
        }

        /// <summary>
        /// Logs any failure while creating or committing the table, then throws
        /// ApplicationException so callers cannot go on without a registry.
        /// </summary>
        internal async Task MountAsync()
        {
            var result = false;
            try
            {
                var command = new SQLiteCommand(string.Format(DemoStrings.CreateFilesTableQuery, _tableName));
                await _sourceHandler._registry.ExecuteNonQueryAsync(command);
                await _sourceHandler._registry.CommitAsync(command);
                result = true;
                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_sourceHandler._correlationId, DemoStrings.LoaderName, DemoStrings.MountAsyncMethodName, new[] { _tableName, DemoStrings.RegistryMounted }));
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(_sourceHandler._correlationId, DemoStrings.LoaderName, DemoStrings.MountAsyncMethodName, new[] { _tableName, ex.Message });
            }
            if (!result)
            {
                throw new ApplicationException(DemoStrings.UnableToMountFileRegistry);
            }
        }

        internal async Task SendAsync(SharePointEntityInfo entity)
        {
            try
            {
                var command = new SQLiteCommand(_insertQueryString);
                command.Parameters.AddWithValue(DemoStrings.PartitioningValueParameterName, _partitionKey);
                // The pre-increment numbers rows 1, 2, 3, and so on. Readers query by this index,
                // so it has to match their 1-based _recordIndex.
                command.Parameters.AddWithValue(DemoStrings.IndexingValueParameterName, ++_entityIndex);
                command.Parameters.AddWithValue(DemoStrings.ExportIndexParameterName, Convert.ToInt32(entity.ImportEntity.SourceIndex));
                command.Parameters.AddWithValue(DemoStrings.SourceWebIDParameterName, entity.Web.ID.ToString());
                command.Parameters.AddWithValue(DemoStrings.SourceListIDParameterName, entity.List.ID.ToString());
                command.Parameters.AddWithValue(DemoStrings.SourceFilePathParameterName, "");
                command.Parameters.AddWithValue(DemoStrings.SourceItemIDParameterName, entity.Item.ID);
                command.Parameters.AddWithValue(DemoStrings.SourceItemURLParameterName, entity.Item.Url);
                command.Parameters.AddWithValue(DemoStrings.ProgramIdParameterName, "");
                command.Parameters.AddWithValue(DemoStrings.RelativeFilePathParameterName, "");
                command.Parameters.AddWithValue(DemoStrings.IsFolderParameterName, entity.Item.IsFolder);
                command.Parameters.AddWithValue(DemoStrings.SourceFileSizeParameterName, entity.Item.Size);

                await _sourceHandler._registry.ExecuteNonQueryAsync(command).ConfigureAwait(false);

                // The test uses >= rather than ==: if a commit fails, _batchCount is not reset, so
                // the very next insert (count 51) tries to commit again.
                if (Interlocked.Increment(ref _batchCount) >= 50)
                {
                    await CommitAsync(command).ConfigureAwait(false);
                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(_sourceHandler.CorrelationID, DemoStrings.LoaderName, DemoStrings.SendAsyncMethodName, new[] { DemoStrings.QueuingFileForProgramCommitment, ex.Message });
            }
        }

        /// <summary>
        /// Committed rows are added to _entityCount before the event fires, so handlers that read
        /// TotalEntityCount see the new total.
        /// </summary>
        private async Task CommitAsync(SQLiteCommand command)
        {
            try
            {
                await _sourceHandler._registry.CommitAsync(command).ConfigureAwait(false);


                // After the 100th insert, two batches of 50 give 100, which equals _entityIndex. A
                // mismatch is only traced, not corrected.
                if (Interlocked.Add(ref _entityCount, _batchCount) != _entityIndex)
                {
                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(_sourceHandler.CorrelationID, DemoStrings.LoaderName, DemoStrings.PostCommitedAsyncMethodName, new[] { _tableName, string.Format(DemoStrings.EntityCountFormat, _entityIndex, _entityCount), DemoStrings.BatchCountMismatch }));
                };
                // The reset comes after the count update; resetting first would add zero to the
                // total.
                Interlocked.Exchange(ref _batchCount, 0);

                if (PostBatchCommitted != null) { this.PostBatchCommitted(this, EventArgs.Empty); }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(_sourceHandler.CorrelationID, DemoStrings.LoaderName, DemoStrings.PostCommitedAsyncMethodName, new[] { _tableName, string.Format(DemoStrings.FileCountFormat, _entityCount), ex.Message });
            }
        }

        /// <summary>
        /// With 120 inserts, batches commit at 50 and 100; this call commits the last 20 and brings
        /// the total to 120.
        /// </summary>
        internal async Task CloseAsync()
        {
            await _sourceHandler._registry.CommitAsync(null);
            Interlocked.Add(ref _entityCount, _batchCount);
            _batchCount = 0;

            if (PostBatchCommitted != null) { this.PostBatchCommitted(this, EventArgs.Empty); }
            // Raised after PostBatchCommitted so readers refresh their record count before
            // switching to segmented reading.
            if (PopulationCompleted != null) { this.PopulationCompleted(this, EventArgs.Empty); }
        }

        public string PartitionKey => _partitionKey;
        public long TotalEntityCount => _entityCount;
        public string TableName => _tableName;

        public event EventHandler<EventArgs> PostBatchCommitted;
        public event EventHandler<EventArgs> PopulationCompleted;
    }
}
