using System.Globalization;
using System.Linq;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Formatting and input checks the screens share for file sizes and counts.</summary>
    public static class FileProperties
    {
        private static readonly string[] SizeUnits = { "Bytes", "KB", "MB", "GB", "TB" };

        /// <summary>A byte count in the largest unit that keeps it at 1 or more, e.g. 1536 as "1.5 KB".</summary>
        public static string GetFileSizeFromBytes(long bytes)
        {
            double size = bytes;
            int unit = 0;
            while (size >= 1024 && unit < SizeUnits.Length - 1)
            {
                size /= 1024;
                unit++;
            }
            return unit == 0 ? bytes + " " + SizeUnits[0] : size.ToString("0.##", CultureInfo.CurrentCulture) + " " + SizeUnits[unit];
        }

        /// <summary>True when the typed text is digits only, so numeric boxes accept it.</summary>
        public static bool IsTextInteger(string text)
        {
            return !string.IsNullOrEmpty(text) && text.All(char.IsDigit);
        }
    }
}
