namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// How a source site is placed against an existing target site.
    /// </summary>
    public enum SiteOption
    {
        CreateAsSubSite,
        MergeSite,
        DeleteAndCreate,
        // What the site settings screen moves of a site: the site alone, or the site with its lists.
        SiteOnly,
        SiteAndList,
        // The site settings screen's third choice: the source migrated as sites of their own.
        MigrateAsSites,
        // Which folders of a batch job's source the batch file settings migrate.
        AllFolders,
        SelectedFolders,
        SelectedDocumentLibraries
    }
}
