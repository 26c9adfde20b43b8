namespace Pelvera.Dockit.Planner.Core.Resources.Core.SharePoint
{
    // The resource table behind these keys is not part of these sources. Each key the site
    // checks read is declared so that they compile; each gives an empty string.
    internal static class Resources
    {
        internal static string CP0001 => string.Empty;
        internal static string CP0020 => string.Empty;
        internal static string CP0025 => string.Empty;
        internal static string CP0031 => string.Empty;
        internal static string CP0032 => string.Empty;
        internal static string CP0038 => string.Empty;
        internal static string CP0058 => string.Empty;
        internal static string CP0070 => string.Empty;
        internal static string CP0071 => string.Empty;
        internal static string CP0076 => string.Empty;
        internal static string CP0078 => string.Empty;
        internal static string CP0099 => string.Empty;
        internal static string CP0101 => string.Empty;
        internal static string CP0104 => string.Empty;
        internal static string CP0108 => string.Empty;
        internal static string CP0110 => string.Empty;
        internal static string CP0111 => string.Empty;
        internal static string CP0112 => string.Empty;
        internal static string CP0113 => string.Empty;
        internal static string CP0114 => string.Empty;
        internal static string CP0115 => string.Empty;
        internal static string CP0116 => string.Empty;
        internal static string CP0117 => string.Empty;
        internal static string CP0118 => string.Empty;
    }
}
