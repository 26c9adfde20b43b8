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
    }
}
