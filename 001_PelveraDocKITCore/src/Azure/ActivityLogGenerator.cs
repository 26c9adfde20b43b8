/*
 * Reads the activity log row by row and settles each row's final status from its container's
 * import log, job state and migration statistics. It writes the results to a semicolon-separated
 * export file and, for SPOnPremises jobs, to a local SQLite table. The calls run in a set order:
 * PrepareAsync (database, row count, export header), then GenerateAsync (the main pass), then
 * GetStatisticsAsync (waits for pending inserts, then writes site and list statistics files), then
 * Dispose. The current row lives in the shared record field. Insert commands flow through a
 * BatchBlock into an ActionBlock that commits each batch in one transaction.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>
    /// Holds one connection, one parser, one export writer and one current record that its methods
    /// read and change in turn, so an instance serves a single log pass with its calls made one
    /// after another.
    /// </summary>
    public class ActivityLogGenerator : IDisposable
    {
        /// <summary>
        /// Opened by PrepareDatabaseAsync only for SPOnPremises jobs; UpdateAsync and the
        /// statistics queries use it, so for other job types it stays null.
        /// </summary>
        SQLiteConnection conn;

        /// <summary>
        /// Decides whether the database and the insert pipeline exist at all; the constructor,
        /// PrepareAsync and GenerateAsync check it.
        /// </summary>
        JobType type;
        /// <summary>
        /// Collects insert commands and emits them as arrays of up to 1000; a final smaller array
        /// is emitted when Complete is called at the end of GenerateAsync.
        /// </summary>
        System.Threading.Tasks.Dataflow.BatchBlock<SQLiteCommand> batchBlock;
        /// <summary>
        /// Runs UpdateAsync on each batch; like batchBlock it stays null for job types other than
        /// SPOnPremises.
        /// </summary>
        System.Threading.Tasks.Dataflow.ActionBlock<SQLiteCommand[]> actionBlock;

        /// <summary>
        /// Export writer opened by PrepareAsync; WriteToCSV writes nothing while it is null, and
        /// Dispose closes it.
        /// </summary>
        StreamWriter fileWriter;

        /// <summary>
        /// Logs folder passed to the constructor; the source log, the per-container folders and the
        /// export files are resolved under it, while the database goes in its parent folder.
        /// </summary>
        readonly string parentFolder;
        readonly string sourceLogFilePath;

        /// <summary>
        /// Main-pass parser, opened by Parse and released by Dispose; ReadAndParseLine throws if it
        /// is null.
        /// </summary>
        DelimitedTextFileParser parser;
        /// <summary>
        /// Rows counted by CountRows, used as the progress denominator; zero turns row progress
        /// off.
        /// </summary>
        int totlalRowCount;
        /// <summary>
        /// Rows read so far in the main pass; -1 means no pass is running and suppresses row
        /// progress. Parse sets it to 0 and CloseParser sets it back to -1.
        /// </summary>
        int currentRowCount = -1;

        /// <summary>
        /// Row most recently read by ReadAndParseLine; GenerateAsync rewrites its Status,
        /// ActionResult and Remarks before WriteToCSV and the insert read it, and
        /// ReadMigrationStatisticsAsync takes its ContainerIndex.
        /// </summary>
        ActivityLog record;

        /// <summary>
        /// Insert for one activity row; GenerateAsync binds the thirteen named parameters from
        /// record, and UpdateAsync later runs each command inside a batch transaction.
        /// </summary>
        string QUERY_INSERT = @"INSERT INTO
                                    dockit365activity(
                                        ActivityDate,
                                        SourceIndex,
                                        WebID,
                                        UniqueID,
                                        Path,
                                        Type,
                                        Blob,
                                        Destination,
                                        MD5,
                                        Size,
                                        Status,
                                        Remarks,
                                        ActionResult)
                                    VALUES (
                                        @ActivityDate,
                                        @SourceIndex,
                                        @WebID,
                                        @UniqueID,
                                        @Path,
                                        @Type,
                                        @Blob,
                                        @Destination,
                                        @MD5,
                                        @Size,
                                        @Status,
                                        @Remarks,
                                        @ActionResult)";

        /// <summary>
        /// These names serve three roles: the column headers matched, after trimming, in the
        /// activity log; the header written to the export file; and the column names read back from
        /// the SQLite table.
        /// </summary>
        const string COLUMN_ACTIVITY_DATE = "ActivityDate";
        const string COLUMN_SOURCE_INDEX = "SourceIndex";
        const string COLUMN_WEB_ID = "WebID";
        const string COLUMN_UNIQUE_ID = "UniqueID";
        const string COLUMN_CONTAINER = "Container";
        const string COLUMN_SOURCE = "Source";
        const string COLUMN_PATH = "Path";
        const string COLUMN_TYPE = "Type";
        const string COLUMN_BLOB = "Blob";
        const string COLUMN_DESTINATION = "Destination";
        const string COLUMN_MD5 = "MD5";
        const string COLUMN_SIZE = "Size";
        const string COLUMN_STATUS = "Status";
        const string COLUMN_REMARKS = "Remarks";
        const string COLUMN_ACTION_RESULT = "ActionResult";

        /// <summary>
        /// Cloud storage information per container index, filled by ReadLogAsync on first lookup. A
        /// null result is cached too, so a container whose information failed to load is not loaded
        /// again. GenerateAsync and the statistics queries read it afterwards.
        /// </summary>
        readonly Dictionary<int, CMPackageCloudStorageInformation> packageCloudStorageCache;

        /// <summary>
        /// Only SPOnPremises jobs get the batch pipeline; for other types batchBlock and
        /// actionBlock stay null.
        /// </summary>
        public ActivityLogGenerator(JobType type, string logsFolderPath)
        {
            parentFolder = logsFolderPath;
            // The source log sits directly in the logs folder, e.g. a folder C:\Jobs\J1\Logs gives
            // C:\Jobs\J1\Logs\DockitActivity.log.
            sourceLogFilePath = Path.Combine(parentFolder, "DockitActivity.log");
            this.type = type;
            packageCloudStorageCache = new Dictionary<int, CMPackageCloudStorageInformation>();

            if (type == JobType.SPOnPremises)
            {
                // Each emitted array holds 1000 commands, so each transaction commits 1000 rows
                // instead of one.
                batchBlock = new System.Threading.Tasks.Dataflow.BatchBlock<SQLiteCommand>(1000);
                // At most five batches are buffered in actionBlock, and further batches wait in
                // batchBlock until it takes them. MaxDegreeOfParallelism 1 runs UpdateAsync calls
                // one after another, which matters because they all share one connection.
                actionBlock = new System.Threading.Tasks.Dataflow.ActionBlock<SQLiteCommand[]>((entities) => UpdateAsync(entities),
                                                                                new System.Threading.Tasks.Dataflow.ExecutionDataflowBlockOptions()
                                                                                {
                                                                                    BoundedCapacity = 5,
                                                                                    MaxDegreeOfParallelism = 1,
                                                                                });

                // PropagateCompletion makes Complete on batchBlock flush the last partial batch
                // and then complete actionBlock once every batch has run; TerminateAsync waits for
                // that.
                batchBlock.LinkTo(actionBlock, new System.Threading.Tasks.Dataflow.DataflowLinkOptions() { PropagateCompletion = true });
            }
        }       

        /// <summary>
        /// Places the database one level above the logs folder. For C:\Jobs\J1\Logs the text before
        /// the last backslash is C:\Jobs\J1, giving C:\Jobs\J1\DockitActivity.sqlite; with a
        /// trailing backslash, C:\Jobs\J1\Logs\ gives C:\Jobs\J1\Logs\DockitActivity.sqlite. The
        /// folder path must contain a backslash, otherwise Substring receives a length of -1 and
        /// throws.
        /// </summary>
        private async Task PrepareDatabaseAsync()
        {
            var dataSource = $"{parentFolder.Substring(0, parentFolder.LastIndexOf(@"\"))}{@"\DockitActivity.sqlite"}";
            // An existing database file is reused rather than replaced.
            if (!File.Exists(dataSource))
            {
                SQLiteConnection.CreateFile(dataSource);
            }

            conn = new SQLiteConnection($"Data Source={dataSource}");
            await conn.OpenAsync();
        }

        /// <summary>
        /// The statement has no IF NOT EXISTS, so on a reused database file that already holds the
        /// table it throws; PrepareAsync catches that and returns false.
        /// </summary>
        private async Task CreateTableAsync()
        {
            using (var createTable = new SQLiteCommand(@"CREATE TABLE [dockit365activity] (
                                                        [id] INTEGER PRIMARY KEY AUTOINCREMENT,
                                                        [ActivityDate] TIMESTAMP NOT NULL,
                                                        [SourceIndex] VARCHAR(255),
                                                        [WebID] VARCHAR(255),
                                                        [UniqueID] VARCHAR(255),
                                                        [Path] NVARCHAR(MAX),
                                                        [Type] VARCHAR(255),
                                                        [Blob] NVARCHAR(MAX),
                                                        [Destination] NVARCHAR(MAX),
                                                        [MD5] VARCHAR(50),
                                                        [Size] BIGINT,
                                                        [Status] VARCHAR(255),
                                                        [Remarks] VARCHAR(255),
                                                        [ActionResult] INT)", conn))
            {
                await createTable.ExecuteNonQueryAsync();
            }
        }

        /// <summary>
        /// Runs one batch from actionBlock inside a single transaction: each command is attached to
        /// the shared connection and transaction, executed and disposed. If any command throws, the
        /// transaction is disposed without Commit, so none of that batch's rows are kept. The error
        /// is logged with the first command's text and not rethrown, so later batches still run.
        /// </summary>
        private async Task UpdateAsync(SQLiteCommand[] commands)
        {
            try
            {
                // An empty batch opens no transaction.
                if (commands.Length == 0)
                    return;

                using (var transaction = conn.BeginTransaction())
                {
                    foreach (var command in commands)
                    {
                        using (command)
                        {
                            command.Connection = conn;
                            command.Transaction = transaction;
                            await command.ExecuteNonQueryAsync();
                        }
                    }

                    // Reached only when every command in the batch succeeded.
                    transaction.Commit();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                        LogSource.General,
                                                        "Failed to update the Dockit365 activity data to database.",
                                                        ex.Message, (commands.FirstOrDefault() as SQLiteCommand).CommandText);
            }
        }
        /// <summary>
        /// Call only after GenerateAsync has finished. It first waits until every queued batch is
        /// committed, so the queries below see all rows, and then writes the per-site and per-list
        /// statistics files. It relies on batchBlock and conn, which exist only for SPOnPremises
        /// jobs.
        /// </summary>
        public async Task GetStatisticsAsync()
        {
            await TerminateAsync();
            await GetWebMigrationStatisticsAsync();
            await GetListMigrationStatisticsAsync();
        }

        /// <summary>
        /// Reads web rows from the activity table and writes a statistics file into a folder named
        /// by each row's WebID. Rows with ActionResult -2 are left out, and grouping on
        /// SourceIndex, WebID, UniqueID, Path, Type and Status yields one row per distinct
        /// combination.
        /// </summary>
        private async Task GetWebMigrationStatisticsAsync()
        {
            var QUERY_SEL = @"SELECT A.SourceIndex AS 'SourceIndex', A.WebID AS 'WebID', A.UniqueID AS 'UniqueID', A.Path AS 'Path', A.Type AS 'Type', A.Status AS 'Status', A.ActionResult AS 'ActionResult' FROM (
SELECT SourceIndex, WebID, UniqueID, Path, Type, Status, ActionResult FROM dockit365activity WHERE Type = 'Web' AND ActionResult <> -2 ORDER BY id DESC
) AS A GROUP BY A.SourceIndex, A.WebID, A.UniqueID, A.Path ,A.Type ,A.Status";

            // Selects every row whose Path matches a LIKE pattern; SourceIndex is cast so the
            // overload can read it with GetInt32.
            var QUERY_SEL_ITEMS = @"SELECT CAST(SourceIndex AS INTEGER) AS SourceIndex, Type FROM dockit365activity WHERE Path LIKE @Path";

            try
            {
                using (var cmd = new SQLiteCommand(QUERY_SEL, conn))
                using (var reader = await cmd.ExecuteReaderAsync())
                {
                    // A failing row is logged and skipped, so the remaining webs are still
                    // processed.
                    while (await reader.ReadAsync())
                    {
                        try
                        {
                            var path = reader.GetString(reader.GetOrdinal(COLUMN_PATH));
                            var destination = reader.GetString(reader.GetOrdinal(COLUMN_DESTINATION));
                            var webId = reader.GetString(reader.GetOrdinal(COLUMN_WEB_ID));
                            // E.g. WebID abc gives <logs folder>\abc\MigrationStatistics.elem.xml.
                            var statisticsPath = Path.Combine(parentFolder, $@"{webId}\MigrationStatistics.elem.xml");

                            // Appending % turns the path into a LIKE prefix, so /sites/a matches
                            // itself and everything below it, such as /sites/a/lib/doc.docx;
                            // /sites/ab matches as well.
                            await GetWebMigrationStatisticsAsync(QUERY_SEL_ITEMS, $"{path}%", destination, statisticsPath);
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                                LogSource.General,
                                                                "Failed to read the Dockit365 activity data in statistics.",
                                                                "Site migration statistics", ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                    LogSource.General,
                                                    "Failed to read the Dockit365 activity data in statistics.",
                                                    ex.Message);
            }
        }

        /// <summary>
        /// Same traversal as the web pass, but the statistics file goes one level deeper, under
        /// WebID and UniqueID. The overload it calls writes list statistics without counting webs
        /// and lists.
        /// </summary>
        private async Task GetListMigrationStatisticsAsync()
        {
            var QUERY_SEL = @"SELECT A.SourceIndex AS 'SourceIndex', A.WebID AS 'WebID', A.UniqueID AS 'UniqueID', A.Path AS 'Path', A.Type AS 'Type', A.Status AS 'Status', A.ActionResult AS 'ActionResult' FROM (
SELECT SourceIndex, WebID, UniqueID, Path, Type, Status, ActionResult FROM dockit365activity WHERE Type = 'Web' AND ActionResult <> -2 ORDER BY id DESC
) AS A GROUP BY A.SourceIndex, A.WebID, A.UniqueID, A.Path ,A.Type ,A.Status";

            var QUERY_SEL_ITEMS = @"SELECT CAST(SourceIndex AS INTEGER) AS SourceIndex, Type FROM dockit365activity WHERE Path LIKE @Path";

            try
            {
                using (var cmd = new SQLiteCommand(QUERY_SEL, conn))
                using (var reader = await cmd.ExecuteReaderAsync())
                {
                    while (await reader.ReadAsync())
                    {
                        try
                        {
                            var path = reader.GetString(reader.GetOrdinal(COLUMN_PATH));
                            var destination = reader.GetString(reader.GetOrdinal(COLUMN_DESTINATION));
                            var webId = reader.GetString(reader.GetOrdinal(COLUMN_WEB_ID));
                            var uniqueId = reader.GetString(reader.GetOrdinal(COLUMN_UNIQUE_ID));
                            var statisticsPath = Path.Combine(parentFolder, $@"{webId}\{uniqueId}\MigrationStatistics.elem.xml");

                            await GetListMigrationStatisticsAsync(QUERY_SEL_ITEMS, $"{path}%", destination, statisticsPath);
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                                LogSource.General,
                                                                "Failed to read the Dockit365 activity data in statistics.",
                                                                "List migration statistics", ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                    LogSource.General,
                                                    "Failed to read the Dockit365 activity data in statistics.",
                                                    ex.Message);
            }
        }

        /// <summary>
        /// Completes once batchBlock has emitted its last batch and actionBlock has run them all.
        /// This happens only after Complete was called on batchBlock, which GenerateAsync does in
        /// its finally block.
        /// </summary>
        private Task TerminateAsync()
        {
            return Task.WhenAll(batchBlock.Completion, actionBlock.Completion);
        }

        /// <summary>
        /// Receives whole percentages from row progress, plus -1 before counting and 0 after
        /// preparation; null turns reporting off.
        /// </summary>
        public IProgress<double> ProgressReporter { get; set; }

        /// <summary>
        /// Must run before GenerateAsync. For SPOnPremises it opens the database and creates the
        /// table first. It then checks that the log exists, counts its rows for progress and opens
        /// the export file with its header. It returns false on a missing file, a failed count or
        /// any exception, and always reports progress 0 on the way out.
        /// </summary>
        public async Task<bool> PrepareAsync()
        {
            try
            {
                if(type == JobType.SPOnPremises)
                {
                    await PrepareDatabaseAsync();
                    await CreateTableAsync();
                }
                
                #region Parsing

                if(!File.Exists(sourceLogFilePath))
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                        LogSource.General,
                                                        Resources.DockitActivityLogFileMissing,
                                                        "Activity log file not found.",
                                                        sourceLogFilePath);
                    return false;
                }             

                // -1 is reported while rows are being counted; the finally block replaces it with
                // 0.
                ReportProgress(-1);
                // Without a complete count row progress would have no denominator, so preparation
                // stops here.
                if(!CountRows())
                {
                    return false;
                }

                // Passing false for append overwrites any export file from an earlier run.
                fileWriter = new StreamWriter(Path.Combine(parentFolder, LocalDatabase.ExportFileName), false, Encoding.UTF8);
                // Header names are quoted and separated by a semicolon and a space, in the same
                // order WriteToCSV writes values, with ActionResult before Status.
                var head = $"\"{COLUMN_ACTIVITY_DATE}\"; \"{COLUMN_SOURCE_INDEX}\"; \"{COLUMN_WEB_ID}\"; \"{COLUMN_UNIQUE_ID}\"; \"{COLUMN_PATH}\"; \"{COLUMN_TYPE}\"; \"{COLUMN_BLOB}\"; \"{COLUMN_DESTINATION}\"; \"{COLUMN_MD5}\"; \"{COLUMN_SIZE}\"; \"{COLUMN_ACTION_RESULT}\"; \"{COLUMN_STATUS}\"; \"{COLUMN_REMARKS}\"";

                fileWriter.WriteLine(head);

                #endregion Parsing
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                        LogSource.General,
                                                        Resources.DockitActivityLogFileMissing, 
                                                        parentFolder,
                                                        ex.Message);
                return false;
            }
            finally
            {
                ReportProgress(0);
            }

            return true;
        }

        /// <summary>
        /// Counts parsable rows with a separate parser that is disposed at the end, so the main
        /// pass in Parse starts from the top of the file. Lines for which ReadAndParseLine returns
        /// false are not counted. The count is accepted only if the parser stops at EndOfFile; any
        /// other final state, or an exception, returns false.
        /// </summary>
        private bool CountRows()
        {
            try
            {
                using (var rowParser = new DelimitedTextFileParser(sourceLogFilePath))
                {
                    if (!rowParser.Open())
                    {
                        return false;
                    }

                    totlalRowCount = 0;
                    while (rowParser.State == ParserState.Open)
                    {
                        // A null callback is passed because only the success result is needed
                        // here.
                        if (rowParser.ReadAndParseLine(null))
                        {
                            totlalRowCount++;
                        }
                    }

                    return rowParser.State == ParserState.EndOfFile;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                        LogSource.General,
                                                        "Failed to read the Dockit365 activity log file.",
                                                        sourceLogFilePath,
                                                        ex.Message);
            }

            return false;
        }

        /// <summary>
        /// Opens the main-pass parser and resets currentRowCount to 0, which turns row progress on;
        /// returns false if the file cannot be opened.
        /// </summary>
        private bool Parse()
        {
            currentRowCount = 0;
            parser = new DelimitedTextFileParser(sourceLogFilePath);
            return parser.Open();
        }

        /// <summary>
        /// Reads the next line into a fresh ActivityLog through the column callback. On success it
        /// advances currentRowCount, reports progress and returns true. It returns false once the
        /// parser is no longer Open, leaving record null, or when the line is not parsed, leaving
        /// record partly filled.
        /// </summary>
        private bool ReadAndParseLine()
        {
            record = null;
            if (parser == null)
            {
                throw new ApplicationException(Resources.ParserIsNotOpenExceptionMessage);
            }

            if (parser.State == ParserState.Open)
            {
                record = new ActivityLog();

                if (parser.ReadAndParseLine((columnName, columnValue) =>
                {
                    // Header names are trimmed so that padded names such as ' Path ' still match;
                    // columns with any other name, including Source, are ignored.
                    var colName = columnName.Trim();
                    switch (colName)
                    {
                        case COLUMN_ACTIVITY_DATE:
                            record.ActivityDate = columnValue;
                            break;

                        case COLUMN_SOURCE_INDEX:
                            record.SourceIndex = columnValue;
                            break;

                        case COLUMN_PATH:
                            record.Path = columnValue;
                            break;
                        case COLUMN_TYPE:
                            record.ObjectType = columnValue;
                            break;
                        case COLUMN_BLOB:
                            record.BlobUrl = columnValue;
                            break;
                        case COLUMN_DESTINATION:
                            record.TargetPath = columnValue;
                            break;
                        case COLUMN_MD5:
                            record.ContentMD5 = columnValue;
                            break;
                        case COLUMN_SIZE:
                            record.Size = columnValue;
                            break;
                        case COLUMN_STATUS:
                            record.Status = columnValue;
                            break;
                        case COLUMN_REMARKS:
                            record.Remarks = columnValue;
                            break;
                        case COLUMN_CONTAINER:
                            // A non-numeric or empty Container value becomes 0, the index for
                            // which ReadLogAsync returns no import log.
                            int ci = 0;
                            if (int.TryParse(columnValue, out ci))
                            {
                                record.ContainerIndex = ci;
                            }
                            else
                            {
                                record.ContainerIndex = 0;
                            }
                            break;
                        case COLUMN_UNIQUE_ID:
                            record.UniqueID = columnValue;
                            break;
                        case COLUMN_WEB_ID:
                            record.WebID = columnValue;
                            break;
                        case COLUMN_ACTION_RESULT:
                            record.ActionResult = columnValue;
                            break;
                    }
                }))
                {
                    // Counted only for successfully parsed lines, the same rule CountRows uses, so
                    // the percentage reaches 100 on the last row.
                    currentRowCount++;
                    ReportProgress();
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Dispose releases both the parser and the export writer, so nothing more can be exported
        /// after this. Setting currentRowCount to -1 stops row progress. Returns true when the
        /// parser was released.
        /// </summary>
        private bool CloseParser()
        {
            Dispose();
            currentRowCount = -1;
            return parser == null;
        }

        /// <summary>
        /// Writes the current record as one export line. Path, Blob, Destination, MD5, Status and
        /// Remarks go through DoubleQuoted; date, indexes, IDs, type, size and action result are
        /// written as they are. Flushing after every line keeps the rows written so far on disk if
        /// the pass stops early. Errors are logged and the row is skipped.
        /// </summary>
        private void WriteToCSV()
        {
            try
            {
                if (fileWriter != null)
                {
                    var row = new StringBuilder();
                    row.AppendFormat("{0}; {1}; {2}; {3}; {4}; {5}; {6}; {7}; {8}; {9}; {10}; {11}; {12}",
                                        record.ActivityDate,
                                        record.SourceIndex,
                                        record.WebID,
                                        record.UniqueID,
                                        record.Path.DoubleQuoted(),
                                        record.ObjectType,
                                        record.BlobUrl.DoubleQuoted(),
                                        record.TargetPath.DoubleQuoted(),
                                        record.ContentMD5.DoubleQuoted(),
                                        record.Size,
                                        record.ActionResult,
                                        record.Status.DoubleQuoted(),
                                        record.Remarks.DoubleQuoted()
                                       );
                    fileWriter.WriteLine(row.ToString());
                    fileWriter.Flush();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                        LogSource.General, 
                                                        Resources.ExceptionWhileCrosscheckingMessage, 
                                                        ex.Message);
            }
        }

        /// <summary>
        /// Main pass. For each row it loads the container's import log once, derives the
        /// container's job state, and turns the row's ActionResult and import-log entry into a
        /// final Status. It then exports File and Library rows and, for SPOnPremises, queues an
        /// insert. At the end it merges every container's statistics into one file. An exception
        /// ends the pass and is logged; batchBlock is completed in every case, so
        /// GetStatisticsAsync can stop waiting.
        /// </summary>
        public async Task GenerateAsync()
        {
            try
            {
                // Import log of the container being processed; kept across rows so consecutive
                // rows of one container reuse it without any lookup.
                ImportActivityLogFile file = null;

                // Statistics per container index, added the first time a container with readable
                // statistics is reached and merged at the end.
                var migrationStatisticsCollection = new Dictionary<int, CMPackageMigrationStatistics>();
                Dictionary<int, ImportActivityLogFile> importLogCache = new Dictionary<int, ImportActivityLogFile>();
                // Containers whose import log could not be loaded; kept so ReadLogAsync is not
                // called again for them on later rows.
                var buildMigFailedIndex = new List<int>();
                // Job state per container, set when the container is first handled and read by the
                // status mapping for each later row of that container.
                var containerJobWispe = new Dictionary<int, JobWise>();

                if (!Parse())
                {
                    return;
                }

                while (parser.State == ParserState.Open)
                {
                    if (!ReadAndParseLine())
                    {
                        break;
                    }

                    // Rows with SourceIndex 0 or a Destination of -- are neither exported nor
                    // stored.
                    if(record.SourceIndex == "0" || record.TargetPath == "--")
                    {
                        continue;
                    }

                    // Entered when the container changes, and also on every row while file is
                    // null, since there is no log to compare against; the caches below keep those
                    // repeated lookups cheap.
                    if(file == null || file.ContainerIndex != record.ContainerIndex)
                    {
                        if (importLogCache.ContainsKey(record.ContainerIndex))
                        {
                            file = importLogCache[record.ContainerIndex];
                        }
                        else
                        {
                            file = null;
                            // A failed load is remembered and file stays null for that container;
                            // a successful one is cached.
                            if (!buildMigFailedIndex.Contains(record.ContainerIndex))
                            {
                                var temp = await ReadLogAsync(record.ContainerIndex);
                                if (temp == null)
                                {
                                    buildMigFailedIndex.Add(record.ContainerIndex);
                                }
                                else
                                {
                                    importLogCache.Add(record.ContainerIndex, temp);
                                }
                                file = temp;
                            }
                        }

                        // An index that already has statistics is reached when this block runs
                        // again for a container, e.g. because its rows are not contiguous or its
                        // log is missing. Only a warning is logged, and the first statistics and
                        // job state are kept.
                        if(migrationStatisticsCollection.ContainsKey(record.ContainerIndex))
                        {
                            LogService.ActiveLogWriter.WriteWarning(Guid.Empty,
                                                              LogSource.General,
                                                              "Duplicate index in Container field.", 
                                                              $"Container field contains duplicate value '{record.ContainerIndex}'");
                        }
                        else
                        {
                            CMPackageMigrationStatistics migStatistics = null;
                            CMPackageCloudStorageInformation packageCloudStorage = null;
                            // The cache entry comes from ReadLogAsync; container 0 never gets one,
                            // so it always ends up NotCreated.
                            if (packageCloudStorageCache.TryGetValue(record.ContainerIndex, out packageCloudStorage) && packageCloudStorage != null)
                            {
                                migStatistics = await ReadMigrationStatisticsAsync(packageCloudStorage);
                            }

                            // Without statistics the state is picked in order: no storage
                            // information gives NotCreated, an empty JobID gives NotSubmitted, no
                            // import log gives Running, and a loaded log gives Submitted. Example:
                            // JobID set but the import log could not be mounted gives Running.
                            if(migStatistics == null)
                            {
                                if(packageCloudStorage == null)
                                {
                                    containerJobWispe[record.ContainerIndex] = JobWise.NotCreated;
                                }
                                else
                                {
                                    var jobId = packageCloudStorage.JobID;
                                    if(jobId.Equals(Guid.Empty))
                                    {
                                        containerJobWispe[record.ContainerIndex] = JobWise.NotSubmitted;
                                    }
                                    else if(file == null)
                                    {
                                        containerJobWispe[record.ContainerIndex] = JobWise.Running;
                                    }
                                    else
                                    {
                                        containerJobWispe[record.ContainerIndex] = JobWise.Submitted;
                                    }
                                }
                            }
                            else
                            {
                                // Readable statistics mark the container Completed whether or not
                                // its import log loaded.
                                migrationStatisticsCollection.Add(record.ContainerIndex, migStatistics);
                                containerJobWispe[record.ContainerIndex] = JobWise.Completed;
                            }
                        }
                    }

                    // A missing or non-numeric ActionResult parses as 0 and falls through to the
                    // import-log lookup below.
                    var id = 0;
                    int.TryParse(record.ActionResult, out id);

                    // Checks run in order: negative results fail, 20 is deleted, 1 on container 0
                    // succeeds outright, and only the rest consult the import log. Example:
                    // ActionResult -3 gives FAILED with no lookup, while 1 on container 5 goes on
                    // to the lookup.
                    if(id < 0) //Failed
                    {
                        record.Status = Constants.FAILED;
                    }
                    else if (id == 20) //Deleted
                    {
                        record.Status = Constants.DELETED;
                    }
                    else if(id == 1 && record.ContainerIndex == 0)
                    { 
                    	record.Status = Constants.SUCCESS;    
                    }
                    else
                    {
                       // Without an import log the status starts as NOT_AVAILABLE and is refined
                       // by job state; Submitted and Completed have no case, so they keep
                       // NOT_AVAILABLE.
                       if(file == null)
                        {
                            record.Status = Constants.NOT_AVAILABLE;
                            if (containerJobWispe.ContainsKey(record.ContainerIndex))
                            {
                                switch (containerJobWispe[record.ContainerIndex])
                                {
                                    case JobWise.NotCreated:
                                        {                                    
                                            record.ActionResult = Constants.CANCELLED;
                                            record.Status = Constants.FAILED;
                                            record.Remarks = $"{record.Remarks} {Resources.BuildingMigrationPackageFailed}";
                                        }
                                        break;
                                    case JobWise.NotSubmitted:
                                        {                                    
                                            record.ActionResult = Constants.CANCELLED;
                                            record.Status = Constants.FAILED;
                                            record.Remarks = $"{record.Remarks} {Resources.MigrationPacketGenerationFailedDueToNetworkProblem}"; 
                                        }
                                        break;
                                    case JobWise.Running:
                                        {                                   
                                            record.Status = Constants.STILL_RUNNING;
                                            record.Remarks = $"{record.Remarks} {Resources.OperationStillRunningOrLogNotYetAvailable}"; 
                                        }
                                        break;
                                }
                            }
                        }
                        else
                        {
                            // Looks up the row's UniqueID in the container's import log; null
                            // means the log has no entry for it.
                            var rows = file.GetActivity(record.UniqueID);
                            if (rows == null)
                            {
                                record.Status = Constants.COULD_NOT_FIND;
                                if (containerJobWispe.ContainsKey(record.ContainerIndex))
                                {
                                    var isFile = record.ObjectType.Equals(ObjectType.File, StringComparison.InvariantCultureIgnoreCase);
                                    var jobState = containerJobWispe[record.ContainerIndex];
                                    // When the container has statistics but the entry is missing,
                                    // the row is marked FAILED and CANCELLED, with a remark chosen
                                    // by whether the object is a File or a directory; in any other
                                    // job state COULD_NOT_FIND stays.
                                    if (jobState == JobWise.Completed)
                                    {
                                        record.ActionResult = Constants.CANCELLED;
                                        record.Status = Constants.FAILED;
                                        if (record.ActionResult != ActionResult.DuplicateName)
                                        {
                                            var refValue = isFile ? Resources.FileFailedDueToSyntaxError : Resources.DirectoryFailedDueToSyntaxError;
                                            record.Remarks = $"{record.Remarks} {refValue}";
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // The import log's Remarks value is appended to the activity log's
                                // own remarks after a space, e.g. copied and done give 'copied
                                // done'; a null import remark leaves a trailing space.
                                var message = rows[COLUMN_REMARKS] as string;
                                record.Remarks = $"{record.Remarks} {(message ?? string.Empty)}";

                                // The import log's Status column decides the final status,
                                // compared without regard to case. CREATED or OBJECT_UPDATED mean
                                // SUCCESS; CANCELLED means FAILED with ActionResult set to
                                // CANCELLED; a blank or any other value means NOT_DEFINED.
                                var actionResult = rows[COLUMN_STATUS] as string;                                

                                if(string.IsNullOrWhiteSpace(actionResult))
                                {
                                    record.Status = Constants.NOT_DEFINED;
                                }
                                else if(string.Equals(actionResult, ActionResult.CREATED, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    record.Status = Constants.SUCCESS;
                                }
                                else if (string.Equals(actionResult, Pelvera.DocKIT.UX.View.TestingReportColumnValue.OBJECT_UPDATED, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    record.Status = Constants.SUCCESS;
                                }
                                else if(string.Equals(actionResult, TestingReportColumnValue.CANCELLED, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    record.ActionResult = Constants.CANCELLED;
                                    record.Status = Constants.FAILED;
                                }
                                else
                                {
                                    record.Status = Constants.NOT_DEFINED;
                                }
                            }
                        }
                    }   

                    // Only File and Library rows go to the export file, compared without regard to
                    // case; every kept row is still inserted into the database.
                    if(string.Equals(record.ObjectType, ObjectType.File, StringComparison.InvariantCultureIgnoreCase) || 
                        string.Equals(record.ObjectType, ObjectType.Library, StringComparison.InvariantCultureIgnoreCase))
                    {
                        WriteToCSV();
                    }

                    // One command per row is queued here; UpdateAsync executes and disposes it
                    // later inside a batch transaction, so it is not disposed in this method.
                    if (type == JobType.SPOnPremises)
                    {
                        SQLiteCommand cmd = new SQLiteCommand(QUERY_INSERT, conn);
                        cmd.Parameters.AddWithValue("@ActivityDate", record.ActivityDate);
                        cmd.Parameters.AddWithValue("@SourceIndex", record.SourceIndex);
                        cmd.Parameters.AddWithValue("@Container", record.ContainerIndex);
                        cmd.Parameters.AddWithValue("@WebID", record.WebID);
                        cmd.Parameters.AddWithValue("@UniqueID", record.UniqueID);
                        cmd.Parameters.AddWithValue("@Path", record.Path);
                        cmd.Parameters.AddWithValue("@Type", record.ObjectType);
                        cmd.Parameters.AddWithValue("@Blob", record.BlobUrl);
                        cmd.Parameters.AddWithValue("@Destination", record.TargetPath);
                        cmd.Parameters.AddWithValue("@MD5", record.ContentMD5);
                        cmd.Parameters.AddWithValue("@Size", record.Size);
                        cmd.Parameters.AddWithValue("@ActionResult", record.ActionResult);
                        cmd.Parameters.AddWithValue("@Status", record.Status);
                        cmd.Parameters.AddWithValue("@Remarks", record.Remarks);

                        // SendAsync returns once batchBlock accepts the command; batchBlock has no
                        // capacity limit set, so this does not wait for the database.
                        await batchBlock.SendAsync(cmd);
                    }
                }

                // Merges all containers' statistics in the dictionary's enumeration order and
                // saves them as the job-wide statistics file. If none were collected, an empty
                // record with zero totals and minimum times is saved.
                await Merge(migrationStatisticsCollection.Values)
                            .SaveAsync(Path.Combine(parentFolder, LocalDatabase.StatisticFileName));
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                    LogSource.General,
                                                    Resources.ExceptionWhileCrosscheckingMessage,
                                                    ex.Message);
            }
            finally
            {
                // Completing even after an exception flushes the last partial batch and lets
                // TerminateAsync in GetStatisticsAsync finish; the null check covers job types
                // without a pipeline.
                batchBlock?.Complete();
            }
        }

        /// <summary>
        /// Per-container state that picks a status for rows with no import log or no entry in it.
        /// </summary>
        enum JobWise
        {
            NotCreated,
            NotSubmitted,
            Submitted,
            Running,
            Completed,
        }

        /// <summary>
        /// Combines statistics in enumeration order: totals are summed, Project and EndTime come
        /// from the last non-null entry, and StartTime from the first entry whose StartTime is not
        /// DateTime.MinValue. Example: entries 10:00-10:30 with 5 items and 10:40-11:00 with 3
        /// items give 10:00-11:00 with 8 items. Null entries are skipped; an empty input yields an
        /// empty Project, minimum times and zero totals.
        /// </summary>
        CMPackageMigrationStatistics Merge(IEnumerable<CMPackageMigrationStatistics> list)
        {
            var temp = new CMPackageMigrationStatistics()
            {
                Project = string.Empty,
                StartTime = DateTime.MinValue,
                EndTime = DateTime.MinValue,
                TotalItems = 0,
                TotalFiles = 0,
                TotalListItems = 0,
                TotalBytesProcessed = 0,
                TotalErrors = 0,
                TotalWarnings = 0,
                TotalFolders = 0,
            };

            foreach (var record in list)
            {
                try
                {
                    if (record == null)
                        continue;                

                    temp.Project = record.Project;
                    if (temp.StartTime == DateTime.MinValue)
                    {
                        temp.StartTime = record.StartTime;
                    }
                    temp.EndTime = record.EndTime;
                    temp.TotalItems += record.TotalItems;
                    temp.TotalFiles += record.TotalFiles;
                    temp.TotalListItems += record.TotalListItems;
                    temp.TotalBytesProcessed += record.TotalBytesProcessed;
                    temp.TotalErrors += record.TotalErrors;
                    temp.TotalWarnings += record.TotalWarnings;
                    temp.TotalFolders += record.TotalFolders;                    
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                        LogSource.General, 
                                                        "Error occured at merge of migration statistics.", 
                                                        ex.Message);
                }
            }

            return temp;
        }

        /// <summary>
        /// Counts Web and List rows under the path prefix and merges the statistics of each
        /// distinct nonzero SourceIndex that has cached storage information, then saves site
        /// statistics. webCount includes the site's own row, hence TotalSubSites is webCount - 1: a
        /// site row plus two subsite rows gives 2. If no Web row matches, TotalSubSites becomes -1.
        /// </summary>
        async Task GetWebMigrationStatisticsAsync(string query, string pathFilter, string path, string statisticsPath)
        {
            var webCount = 0;
            var listCount = 0;
            var statisticsCollection = new Dictionary<int, IEnumerable<CMPackageMigrationStatistics>>();

            try
            {
                using (var cmd = new SQLiteCommand(query, conn))
                {
                    cmd.Parameters.AddWithValue("@Path", pathFilter);

                    using (var dataReader = await cmd.ExecuteReaderAsync())
                    {
                        while (await dataReader.ReadAsync())
                        {
                            try
                            {
                                var objectType = dataReader.GetString(dataReader.GetOrdinal(COLUMN_TYPE));
                                if (objectType == ObjectType.Web)
                                {
                                    webCount++;
                                }
                                else if (objectType == ObjectType.List)
                                {
                                    listCount++;
                                }

                                // Each SourceIndex contributes once and 0 is skipped; an index
                                // without cached storage information adds nothing and is looked up
                                // again on its next row.
                                var index = dataReader.GetInt32(dataReader.GetOrdinal(COLUMN_SOURCE_INDEX));
                                if (statisticsCollection.ContainsKey(index) || index == 0)
                                    continue;

                                CMPackageCloudStorageInformation information = null;
                                if (packageCloudStorageCache.TryGetValue(index, out information) && information != null)
                                {
                                    // The row's SourceIndex is used as the folder index, together
                                    // with the job ID from the cache.
                                    var m = await ReadPackageMigrationStatisticsCollectionAsync(index, information.JobID);
                                    statisticsCollection.Add(index, m);
                                }
                            }
                            catch (Exception ex)
                            {
                               LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                                LogSource.General,
                                                                "Failed to read the Dockit365 activity data in migration statistics.",
                                                                "Site migration statistics", ex.Message);
                            }
                        }
                    }
                }

                // All collected statistics are flattened into one sequence and merged; Merge skips
                // nulls inside it.
                var stats = Merge(statisticsCollection.SelectMany(x => x.Value));
                await new SiteMigrationStatistics()
                {
                    Project = stats.Project,
                    Url = path,
                    StartTime = stats.StartTime,
                    EndTime = stats.EndTime,

                    TotalSubSites = webCount - 1,
                    TotalLists = listCount,
                    TotalItems = stats.TotalItems,
                    TotalFiles = stats.TotalFiles,
                    TotalListItems = stats.TotalListItems,

                    TotalErrors = stats.TotalErrors,
                    TotalWarnings = stats.TotalWarnings,
                    TotalSize = stats.TotalBytesProcessed,
                    TotalFolders = stats.TotalFolders,
                }.SaveAsync(statisticsPath);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                    LogSource.General,
                                                    "Failed to read the Dockit365 activity data in migration statistics.",
                                                    query, ex.Message);
            }
        }

        /// <summary>
        /// List variant: merges the statistics of each distinct nonzero SourceIndex under the
        /// prefix that has cached storage information, and saves list statistics without web or
        /// list counts.
        /// </summary>
        async Task GetListMigrationStatisticsAsync(string query, string pathFilter, string path, string statisticsPath)
        {
            var statisticsCollection = new Dictionary<int, IEnumerable<CMPackageMigrationStatistics>>();

            try
            {
                using (var cmd = new SQLiteCommand(query, conn))
                {
                    cmd.Parameters.AddWithValue("@Path", pathFilter);

                    using (var dataReader = await cmd.ExecuteReaderAsync())
                    {
                        while (await dataReader.ReadAsync())
                        {
                            try
                            { 
                                var index = dataReader.GetInt32(dataReader.GetOrdinal(COLUMN_SOURCE_INDEX));
                                if (statisticsCollection.ContainsKey(index) || index == 0)
                                    continue;

                                CMPackageCloudStorageInformation information = null;
                                if (packageCloudStorageCache.TryGetValue(index, out information) && information != null)
                                {
                                    var m = await ReadPackageMigrationStatisticsCollectionAsync(index, information.JobID);
                                    statisticsCollection.Add(index, m);
                                }
                            }
                            catch (Exception ex)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                                  LogSource.General,
                                                                  "Failed to read the Dockit365 activity data in migration statistics.",
                                                                  ex.Message);
                            }
                        }
                    }
                }

                var stats = Merge(statisticsCollection.SelectMany(x => x.Value));
                await new ListMigrationStatistics()
                {
                    Project = stats.Project,
                    Url = path,
                    StartTime = stats.StartTime,
                    EndTime = stats.EndTime,

                    TotalItems = stats.TotalItems,
                    TotalFiles = stats.TotalFiles,
                    TotalListItems = stats.TotalListItems,
                    TotalFolders = stats.TotalFolders,

                    TotalErrors = stats.TotalErrors,
                    TotalWarnings = stats.TotalWarnings,
                    TotalSize = stats.TotalBytesProcessed,
                }.SaveAsync(statisticsPath);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                  LogSource.General,
                                                  "Failed to read the Dockit365 activity data in migration statistics.",
                                                  query, ex.Message);
            }
        }

        /// <summary>
        /// Reads the statistics of the current record's container rather than of any index held in
        /// storageInformation, so it must run while record holds a row of that container. Returns
        /// null when nothing non-null was read, which GenerateAsync treats as no statistics.
        /// </summary>
        async Task<CMPackageMigrationStatistics> ReadMigrationStatisticsAsync(CMPackageCloudStorageInformation storageInformation)
        {
            var list = await ReadPackageMigrationStatisticsCollectionAsync(record.ContainerIndex, storageInformation.JobID);
            return list.Any(x => x != null) ? Merge(list) : null;
        }

        /// <summary>
        /// Looks in &lt;logs folder&gt;\&lt;index&gt;. With an empty jobId every
        /// MigrationStatistics.*.xml file there is read; otherwise only
        /// MigrationStatistics.&lt;jobId&gt;.xml, e.g. index 4 reads &lt;logs
        /// folder&gt;\4\MigrationStatistics.&lt;guid&gt;.xml. A missing folder or file yields an
        /// empty list. An exception is logged, and whatever was read before it is returned.
        /// </summary>
        async Task<IEnumerable<CMPackageMigrationStatistics>> ReadPackageMigrationStatisticsCollectionAsync(int index, Guid jobId)
        {
            var list = new List<CMPackageMigrationStatistics>();
            try
            {
                var folderPath = Path.Combine(parentFolder, $@"{index}");
                if (Directory.Exists(folderPath))
                {
                    if (jobId.Equals(Guid.Empty))
                    {
                        var files = Directory.GetFiles(folderPath, "MigrationStatistics.*.xml");
                        foreach (var file in files)
                        {
                            var m = await XmlSerializationManager<CMPackageMigrationStatistics>.DeserializeAsync(file);
                            list.Add(m);
                        }
                    }
                    else
                    {
                        var filePath = Path.Combine(folderPath, $@"MigrationStatistics.{jobId}.xml");
                        if (File.Exists(filePath))
                        {
                            var m = await XmlSerializationManager<CMPackageMigrationStatistics>.DeserializeAsync(filePath);
                            list.Add(m);
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty,
                                                        LogSource.General,
                                                        Resources.StatisticsFileReadError, 
                                                        ex.Message);
            }

            return list.AsEnumerable();
        }

        /// <summary>
        /// Returns the mounted import log for a container, or null for container 0, missing storage
        /// information, an empty JobID, a failed mount or an exception. Storage information is
        /// loaded once per container and cached, null included. If the import log file does not
        /// exist yet, it is first built by parsing the package import log and then mounted.
        /// </summary>
        async Task<ImportActivityLogFile> ReadLogAsync(int containerIndex)
        {
            if (containerIndex != 0)
            {
                try
                {
                    CMPackageCloudStorageInformation package = null;
                    if (!packageCloudStorageCache.TryGetValue(containerIndex, out package))
                    {
                        package = await CMPackageCloudStorageInformation.LoadAsync(parentFolder, containerIndex);
                        packageCloudStorageCache.Add(containerIndex, package);
                    }

                    if (package == null)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.General, "Failed to load the migration activity.", "Migration information not available for", $@"{containerIndex}");
                        return null;
                    }

                    if (package.JobID.Equals(Guid.Empty))
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.General, "Failed to load the migration activity.", "Migration not yet submitted for", $@"{containerIndex}");
                        return null;
                    }

                    var file = new ImportActivityLogFile(package, parentFolder);

                    // Building is tried only when the file is absent; Mount is tried afterwards
                    // whether or not PrepareAsync succeeds.
                    if (!file.Exists)
                    {
                        using (var parser = new CMPackageImportLogParser(package, parentFolder))
                        {
                            if (await parser.PrepareAsync())
                            {
                                await parser.ParseAsync();
                            }
                        }
                    }

                    if (file.Mount())
                    {
                        LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, LogSource.General, "Successfully opened file.", file.Path));
                        return file;
                    }

                    LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.General, "Failed to open the file.", "Failed to load data for", file.Path);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.General, "Failed to open the file.", $@"read log for {containerIndex}", ex.Message);
                }

            }
            return null;
        }

        /// <summary>
        /// Turns rows read into a whole percentage: 37 of 120 rows gives 0.3083, rounded to 0.31
        /// and reported as 31. Nothing is reported when there is no reporter, no pass is running or
        /// no rows were counted, which also avoids dividing by zero.
        /// </summary>
        void ReportProgress()
        {
            if (ProgressReporter == null || currentRowCount == -1 || totlalRowCount == 0)
                return;

            var progress = Math.Round(currentRowCount / (double)totlalRowCount, 2) * 100;
            ProgressReporter.Report(progress);
        }

        /// <summary>
        /// Reports a fixed value, such as -1 or 0, whatever the pass state.
        /// </summary>
        void ReportProgress(double value)
        {
            if(ProgressReporter != null)
            {
                ProgressReporter.Report(value);
            }
        }        

        /// <summary>
        /// Releases the parser and the export writer and sets both to null, so a second call does
        /// nothing.
        /// </summary>
        public void Dispose()
        {
            if (parser != null)
            {
                parser.Dispose();
                parser = null;
            }

            if(fileWriter != null)
            {
                fileWriter.Flush();
                fileWriter.Close();
                fileWriter.Dispose();
                fileWriter = null;
            }
        }

        /// <summary>
        /// One activity log row as read, with every column kept as text except ContainerIndex;
        /// GenerateAsync later overwrites Status, ActionResult and Remarks.
        /// </summary>
        private sealed class ActivityLog
        {
            public string ActivityDate { get; set; }

            public string SourceIndex { get; set; }

            public int ContainerIndex { get; set; }

            public string WebID { get; set; }

            public string UniqueID { get; set; }

            public string Path { get; set; }

            public string Size { get; set; }

            public string ActionResult { get; set; }

            public string ObjectType { get; set; }

            public string BlobUrl { get; set; }

            public string ContentMD5 { get; set; }

            public string TargetPath { get; set; }

            public string Remarks { get; set; }

            public string Status { get; set; }
        }
    }
}
