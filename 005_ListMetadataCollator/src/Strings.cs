namespace ListMetadataCollator
{
    /// <summary>
    /// Log texts of the export writers.
    /// </summary>
    internal static class Strings
    {
        internal const string Message = "Error while writing a text cell";
        internal const string Message1 = "Error in the CSV extractor";
        internal const string AppendNumericCell = "AppendNumericCell";
        internal const string GetExcelColName = "GetExcelColumnName";
        internal const string CreateDocumentException = "The export file could not be created";
        internal const string WriteColumnsInSheetException = "The column header could not be written";
        internal const string WriteRowsInSheet = "WriteRowsInSheet";
        internal const string ExceptionWriting = "Error while writing a row";
    }
}
