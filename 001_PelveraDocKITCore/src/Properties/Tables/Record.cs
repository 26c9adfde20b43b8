// Accessors of a hidden string table that the sources call but do not hold; each returns an empty string.
namespace Pelvera.DocKIT.Core.Azure
{
    internal static partial class Record
    {
        internal static string hiu() => string.Empty;
        internal static string hwo() => string.Empty;
        internal static string hwp() => string.Empty;
        internal static string hwq() => string.Empty;
        internal static string hyy() => string.Empty;
        internal static string iip() => string.Empty;
        internal static string jfo() => string.Empty;
        internal static string jfp() => string.Empty;
        internal static string jfq() => string.Empty;
        internal static string jfr() => string.Empty;
        internal static string jfs() => string.Empty;
        internal static string jft() => string.Empty;
        internal static string jfu() => string.Empty;
        internal static string jfv() => string.Empty;
        internal static string jfw() => string.Empty;
        internal static string jfx() => string.Empty;
        internal static string jfy() => string.Empty;
        internal static string jfz() => string.Empty;
        internal static string jga() => string.Empty;
        internal static string jgb() => string.Empty;
        internal static string jgc() => string.Empty;
        internal static string jgd() => string.Empty;
        internal static string jge() => string.Empty;
        internal static string jgf() => string.Empty;
        internal static string jgg() => string.Empty;
    }
}
