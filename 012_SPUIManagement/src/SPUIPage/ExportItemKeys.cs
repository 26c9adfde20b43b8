namespace SPUIManagement.SPUIPage
{
    /// <summary>
    /// Column names of a job's export items table (one row per source and target), and the values
    /// its option columns take.
    /// </summary>
    public static class ExportItemKeys
    {
        public const string SourceUrl = "SourceUrl";
        public const string ObjectTypeColumn = "ObjectType";
        public const string TraversalOptionsColumn = "TraversalOptions";
        public const string ExistingOptionColumn = "ExistingOption";
        public const string CreateRootFolderColumn = "CreateRootFolder";
        public const string CreateUnavailableFolderColumn = "CreateUnavailableFolder";
        public const string ApplyAllColumn = "ApplyAll";
        public const string ReplaceExisting = "ReplaceExisting";
        public const string SkipExisting = "SkipExisting";
        public const string NewVersionOption = "NewVersion";
        public const string CreateNewVersionOption = "CreateNewVersion";
        public const string FullStructure = "FullStructure";
        public const string IgnoreStructure = "IgnoreStructure";
        public const string TopLevelOnly = "TopLevelOnly";
        public const string SubFoldersOnly = "SubFoldersOnly";
        public const string RowStateDelete = "Deleted";

        /// <summary>What a row's source is.</summary>
        public enum ObjectType { Site, List, Library, Folder, ItemsNoAttachments, Items, Documents }
    }
}
