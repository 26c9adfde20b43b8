/*
 * Names the two sides of a migration: source and target.
 */
namespace Pelvera.DocKIT.UX.View
{
    public enum MigrationEnvironmentTypes
    {
        Source,
        Target,
    }
}
