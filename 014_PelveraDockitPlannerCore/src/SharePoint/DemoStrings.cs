namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Names, log texts and SQL of the file registry table and its readers.
    /// </summary>
    internal static class DemoStrings
    {
        internal const string TableName = "SPFileRegistry";
        internal const string PartitioningValueParameterName = "@PartitionKey";
        internal const string IndexingValueParameterName = "@EntityIndex";
        internal const string ExportIndexParameterName = "@ExportIndex";
        internal const string SourceWebIDParameterName = "@SourceWebId";
        internal const string SourceListIDParameterName = "@SourceListId";
        internal const string SourceFilePathParameterName = "@SourceFilePath";
        internal const string SourceItemIDParameterName = "@SourceItemId";
        internal const string SourceItemURLParameterName = "@SourceItemUrl";
        internal const string ProgramIdParameterName = "@ProgramId";
        internal const string RelativeFilePathParameterName = "@RelativeFilePath";
        internal const string IsFolderParameterName = "@IsFolder";
        internal const string SourceFileSizeParameterName = "@SourceFileSize";
        internal const string CreateFilesTableQuery = "CREATE TABLE IF NOT EXISTS {0} (PartitionKey TEXT, EntityIndex INTEGER, ExportIndex INTEGER, SourceWebId TEXT, SourceListId TEXT, SourceFilePath TEXT, SourceItemId INTEGER, SourceItemUrl TEXT, ProgramId TEXT, RelativeFilePath TEXT, IsFolder INTEGER, SourceFileSize INTEGER)";
        internal const string FileInsertionQuery = "INSERT INTO {0} (PartitionKey, EntityIndex, ExportIndex, SourceWebId, SourceListId, SourceFilePath, SourceItemId, SourceItemUrl, ProgramId, RelativeFilePath, IsFolder, SourceFileSize) VALUES (@PartitionKey, @EntityIndex, @ExportIndex, @SourceWebId, @SourceListId, @SourceFilePath, @SourceItemId, @SourceItemUrl, @ProgramId, @RelativeFilePath, @IsFolder, @SourceFileSize)";
        // Table name, partition key and the index to read from; the segmented form reads one batch.
        internal const string RecordsQueryFormat = "SELECT * FROM {0} WHERE PartitionKey = '{1}' AND EntityIndex >= {2} ORDER BY EntityIndex";
        internal const string SegmentedRecordsQueryFormat = "SELECT * FROM {0} WHERE PartitionKey = '{1}' AND EntityIndex >= {2} ORDER BY EntityIndex LIMIT 50";

        internal const string LoaderName = "SharePointRegistry";
        internal const string ReaderName = "SharePointEntityReader";
        internal const string MountAsyncMethodName = "MountAsync";
        internal const string SendAsyncMethodName = "SendAsync";
        internal const string PostCommitedAsyncMethodName = "CommitAsync";
        internal const string PostBatchCommittedMethodName = "PostBatchCommitted";
        internal const string PopulationCompletedMethodName = "PopulationCompleted";
        internal const string CommencePropagationMethodName = "CommencePropagation";
        internal const string CompleteAsyncMethodName = "CompleteAsync";
        internal const string LinkToAsyncMethodName = "LinkToAsync";
        internal const string TraverseBlockForQueryMethodName = "TraverseBlockForQuery";
        internal const string TraverseEntityMethodName = "TraverseEntity";
        internal const string RegistryMounted = "Registry table mounted.";
        internal const string UnableToMountFileRegistry = "The file registry table could not be mounted.";
        internal const string QueuingFileForProgramCommitment = "Queuing the item for the registry failed.";
        internal const string BatchCountMismatch = "The committed count differs from the issued index.";
        internal const string EntityCountFormat = "Issued {0}, committed {1}";
        internal const string FileCountFormat = "Committed {0}";
        internal const string ReaderStateFormat = "Record {0} of {1}";
        internal const string ReaderTableState = "Reader state {0}";
        internal const string PropagationStarted = "Propagation started.";
        internal const string PropagationTaskIsRunningAlready = "Propagation is running already.";
        internal const string PropagationTaskCanBeCommenced = "Propagation can be commenced.";
        internal const string PropagationTaskConstructedAfterCommence = "Propagation task constructed after commence.";
        internal const string PropagationTaskIsInState = "Propagation task is in state {0}.";
        internal const string NoPropagationTaskIsRunning = "No propagation task is running.";
        internal const string EntityReaderStateCompleted = "Entity reader completed.";
        internal const string PopulationCompleted = "Population completed.";
        internal const string PopulatingReaderQueueWith = "Populating the reader queue with {0}.";
        internal const string MissingTableInStore = "The table {0} is missing in the store.";
        internal const string UnableToPropagateReaderElement = "The reader element could not be propagated.";
    }
}
