/*
 * Three source permission categories: consolidated, share permission and other.
 */
namespace DockitControls.Model
{
    public enum SourcePermissionCategory
    {
        Consolidated,
        SharePermission,
        Other
    }
}
