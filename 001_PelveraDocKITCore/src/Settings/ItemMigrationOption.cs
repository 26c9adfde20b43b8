/*
 * Chooses migrating items with all versions or only the latest.
 */
namespace Pelvera.DocKIT.Core.Settings
{
    public enum ItemMigrationOption
    {
        AllVersions,
        LatestVersion
    }
}
