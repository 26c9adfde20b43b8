namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// Not marked for XML; it is filled at run time and not persisted with the other settings.
    /// </summary>
    public partial class SiteMigrationOptions
    {
        public SiteTraversalOption TraversalOption;
        public SiteOption MigrationOption;
        public string SourceTemplateName;
        public string TargetTemplateName;
    }
}
