namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Hidden strings of the uploading activity view: their encoded table is not in the
    /// program's files, so each accessor gives an empty string.
    /// </summary>
    internal static class F
    {
        internal static readonly string one = string.Empty;
        internal static readonly string mtp = string.Empty;
    }
}
