namespace Pelvera.DocKIT.Core.Settings
{
    public partial class SiteMigrationOptions
    {
        /// <summary>What happens to the lists of a site that is merged into an existing one.</summary>
        public ListMigrationOption ListMigrationOption;
    }
}
