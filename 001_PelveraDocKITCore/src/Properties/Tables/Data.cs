// Accessors of a hidden string table that the sources call but do not hold; each returns an empty string.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Data
    {
        internal static class LogConstants
        {
            internal const string CoreUtilitiesCateogy = "";
            internal const string UtilitesNameSpace = "";
        }
        internal static class LogMessages
        {
            internal const string FileSystemHelper_17 = "";
            internal const string FileSystemHelper_18 = "";
        }
        internal static string hwr() => string.Empty;
        internal static string hyy() => string.Empty;
        internal static string iaz() => string.Empty;
        internal static string ibx() => string.Empty;
        internal static string lzn() => string.Empty;
        internal static string lzo() => string.Empty;
        internal static string lzp() => string.Empty;
        internal static string lzq() => string.Empty;
        internal static string lzr() => string.Empty;
        internal static string lzs() => string.Empty;
        internal static string lzt() => string.Empty;
        internal static string lzu() => string.Empty;
        internal static string lzv() => string.Empty;
        internal static string lzw() => string.Empty;
        internal static string lzx() => string.Empty;
        internal static string lzy() => string.Empty;
        internal static string lzz() => string.Empty;
        internal static string maa() => string.Empty;
        internal static string mab() => string.Empty;
        internal static string mac() => string.Empty;
        internal static string mad() => string.Empty;
        internal static string mae() => string.Empty;
        internal static string maf() => string.Empty;
        internal static string mag() => string.Empty;
        internal static string mah() => string.Empty;
        internal static string mai() => string.Empty;
        internal static string maj() => string.Empty;
        internal static string mak() => string.Empty;
        internal static string mal() => string.Empty;
        internal static string mam() => string.Empty;
        internal static string man() => string.Empty;
        internal static string mao() => string.Empty;
        internal static string map() => string.Empty;
        internal static string maq() => string.Empty;
        internal static string mar() => string.Empty;
        internal static string mas() => string.Empty;
        internal static string mat() => string.Empty;
        internal static string mau() => string.Empty;
        internal static string mav() => string.Empty;
        internal static string maw() => string.Empty;
        internal static string max() => string.Empty;
        internal static string myp() => string.Empty;
        internal static string myq() => string.Empty;
    }
}
