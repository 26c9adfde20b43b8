namespace DockitMigrator.Resources
{
    /// <summary>Messages of the renaming rules' file and folder name limits.</summary>
    internal static class TaskSchedulerResources
    {
        internal const string FileLengthNonZeroError = "The file name length must be greater than zero.";
        internal const string FolderLengthNonZeroError = "The folder name length must be greater than zero.";
        internal const string FileLengthExceedError = "The name length cannot exceed {0} characters.";
    }
}
