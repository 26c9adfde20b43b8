namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    // The encoded string table behind these getters is not part of these sources. Each getter
    // the planner files call is declared so that they compile; none is decoded, so each returns
    // an empty string.
    internal static class SPFieldExtensions
    {
        internal static string BusinessDataAttribute() => string.Empty;
        internal static string CalculatedType() => string.Empty;
        internal static string ManagedMetDataInteger() => string.Empty;
        internal static string ManagedMetDataText() => string.Empty;
    }
}
