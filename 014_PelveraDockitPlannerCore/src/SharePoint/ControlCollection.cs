namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    // The encoded string table behind these getters is not part of these sources. Each getter the
    // feature table reads is declared so that it compiles; none is decoded, so each gives an empty
    // string.
    internal static class ControlCollection
    {
        internal static string Slide => string.Empty;
        internal static string driven => string.Empty;
    }
}
