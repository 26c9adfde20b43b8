namespace FSUIManagement.DocKitMigration.MigrationCommon
{
    /// <summary>Job kinds and texts of the file-share task page.</summary>
    public static class CommonTypes
    {
        /// <summary>The list job: the wizard kind whose settings are the list task settings.</summary>
        public const string AllListMigration = "FileUpdatingMode";
        public const string FileShareMigration = "FileShareMigration";
        public const string SetCategory = "Set Category";
    }
}
