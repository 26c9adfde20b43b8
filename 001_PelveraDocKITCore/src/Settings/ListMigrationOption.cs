namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// How an existing list in the target is treated before migration.
    /// </summary>
    public enum ListMigrationOption
    {
        MergeSite = 0,
        DeleteAndCreate = 1,
        LeaveAsIs = 2,
        NoOverwrite = 3,
        // What the site settings screen moves of each list: structure and content, structure only, content only.
        Both,
        Structure,
        Content,
        // The list settings screen's version choice.
        LatestOnly,
        Allversions,
        // Which of the selected folders the batch file settings migrate.
        CurrentFolder,
        AllFolders,
        SelectedFolders,
    }
}
