namespace FSUIManagement.Dialogs
{
    /// <summary>
    /// The source-path suffixes ShowMetadataForm.FolderTraversal compares against. Their string
    /// table is absent from the product, so each accessor returns an empty string.
    /// </summary>
    public static class ContentSource
    {
        public static class File { public static class BatchRules { public static class PatternCollection { public static class FileBatch {
            public static class PatternCollectionFile { public static class BatchRules { public static class FileHeaderBatch {
                public static class FileHeaderActionCollection { public static class FileHeaderAction
                {
                    public static string RuleValue { get { return string.Empty; } }
                } }
            } } }
        } } } }

        public static class DB { public static class DBConnection
        {
            public static string DefaultPath { get { return string.Empty; } }
        } }
    }
}
