// The page views' toolbar icons. The art is missing: each icon is a blank 16x16 placeholder.
using System.Drawing;

namespace Pelvera.DMS.AllList.Properties
{
    internal static class Resources
    {
        internal static Bitmap ErrorIcon => new Bitmap(16, 16);
        internal static Bitmap WarningIcon => new Bitmap(16, 16);
        internal static Bitmap IgnoreIcon => new Bitmap(16, 16);
        internal static Bitmap Done => new Bitmap(16, 16);
    }
}
