namespace Pelvera.DocKIT.UX.ViewModel
{
    // The site settings screen tells its radio buttons apart by these names.
    internal static partial class Constants
    {
        internal const string SiteMigrationType = "OnlySite";
        internal const string MigrateSitewithSubSites = "SrcAndList";
        internal const string MigrateasSites = "SiteAndCopyList";
        internal const string AddedToTopNavigation = "AddedToTopNavigation";
        internal const string AddedasSubSites = "AddedAsSubSite";
        internal const string onlylistornotsurethecontent = "ListAndContent";
        internal const string onlythelistandnocontents = "ListStructureOnly";
        internal const string Onlythecontentsandnolist = "ListContentOnly";
        // The template entry that keeps the source site's own template.
        internal const string NothingSelectedAtSource = "Same as the source site";
    }
}
