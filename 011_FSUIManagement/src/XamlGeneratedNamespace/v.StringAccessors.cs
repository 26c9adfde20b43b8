namespace XamlGeneratedNamespace
{
    /// <summary>
    /// The string accessors the pages call on this class. Their encoded table is not among the
    /// program's files, so each answers an empty string.
    /// </summary>
    internal sealed partial class v
    {
        internal static string cc() { return string.Empty; }
        internal static string kv() { return string.Empty; }
        internal static string kw() { return string.Empty; }
        internal static string kx() { return string.Empty; }
        internal static string ky() { return string.Empty; }
        internal static string kz() { return string.Empty; }
        internal static string la() { return string.Empty; }
        internal static string lb() { return string.Empty; }
        internal static string lc() { return string.Empty; }
        internal static string ld() { return string.Empty; }
        internal static string le() { return string.Empty; }
    }
}
