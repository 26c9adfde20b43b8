using System.Globalization;
using System.Linq;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Formatting and input checks the screens share for file sizes and counts.</summary>
    public static partial class FileProperties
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

        /// <summary>The status bar's counters: items processed, items selected and SharePoint items listed.</summary>
        public static int StatusCount { get; private set; }
        public static int SelectedItemsCount { get; private set; }
        public static long SelectedItemsSize { get; private set; }
        public static int SharePointItemsCount { get; private set; }

        public static System.Threading.Tasks.Task DisplayStatusCount(int count)
        {
            StatusCount = count;
            return System.Threading.Tasks.Task.CompletedTask;
        }

        public static System.Threading.Tasks.Task DisplaySelectedItemsCount(int count, long? size)
        {
            SelectedItemsCount = count;
            SelectedItemsSize = size ?? 0;
            return System.Threading.Tasks.Task.CompletedTask;
        }

        public static System.Threading.Tasks.Task DisplaySharePointItemsCount(int count)
        {
            SharePointItemsCount = count;
            return System.Threading.Tasks.Task.CompletedTask;
        }
    }
}
