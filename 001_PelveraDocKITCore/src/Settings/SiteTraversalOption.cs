namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// Whether traversal descends into subsites or stays at the top level.
    /// </summary>
    public enum SiteTraversalOption
    {
        AllSitesAndSubSites,
        TopLevelContentOnly,
        // Where the site settings screen places migrated sites: in the top navigation or as subsites.
        AddedToNavigation,
        AddedAsSubsite
    }
}
