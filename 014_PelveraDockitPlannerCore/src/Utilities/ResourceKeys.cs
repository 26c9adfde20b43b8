namespace Pelvera.Dockit.Planner.Core.Utilities
{
    /// <summary>
    /// Log names, texts and SQL of the registry service.
    /// </summary>
    internal static class ResourceKeys
    {
        internal const string SQLiteRegistryService = "SQLiteRegistryService";
        internal const string CommitAsync = "CommitAsync";
        internal const string CreateOrOpenRegistryStore = "CreateOrOpenRegistryStore";
        internal const string OpenRegistryStore = "OpenRegistryStore";
        internal const string ReleaseAllTriggersIfRequired = "ReleaseAllTriggersIfRequired";
        internal const string RegistryTableUpdate = "RegistryTableUpdate";
        internal const string CreateMsg = "Created the registry store {0}.";
        internal const string StoreNoExistMag = "The registry store {0} does not exist.";
        internal const string SQLiteConnectionOpenMsg = "Connection opened.";
        internal const string CommitAfterCommand = "(CommitAsync) : Commit after {0}";
        internal const string RegistryConnectionString = "Data Source={0};Version=3;";
        internal const string TableName = "@TableName";
        internal const string CheckIfTableExists = "SELECT name FROM sqlite_master WHERE type = 'table' AND name = @TableName";
    }
}
