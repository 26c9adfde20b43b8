/*
 * Names image list sizes 0 to 2, then jumbo at 4.
 */
using System.Windows;
using IWshRuntimeLibrary;

namespace Pelvera.DocKIT.UX.Model
{
    public enum SysImageListSize
    {
        largeIcons,
        smallIcons,
        extraLargeIcons,
        jumbo = 4
    }
}
