namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// Saved with the project as its SiteMigrationOption element.
    /// </summary>
    public partial class SiteMigrationOptions
    {
        public SiteTraversalOption TraversalOption;
        public SiteOption MigrationOption;
        public string SourceTemplateName;
        public string TargetTemplateName;
    }
}
