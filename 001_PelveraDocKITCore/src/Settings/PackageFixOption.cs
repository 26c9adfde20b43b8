/*
 * Package fix scopes, ranging from None (0) to FixAll (3).
 */
namespace Pelvera.DocKIT.Core.Settings
{
    public enum PackageFixOption
    {
        None = 0,
        FixPermissionsOnly = 1,
        FixMigratedOnly = 2,
        FixAll = 3,
    }
}
