/*
 * The same three source permission categories as the controls library's own enum.
 */
using System.Drawing.Imaging;

namespace Pelvera.DocKIT.UX.Model
{
    #region SourcePermissionCategory
    public enum SourcePermissionCategory
    {
        Consolidated,
        SharePermission,
        Other
    }
    #endregion
}
