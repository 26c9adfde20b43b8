// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core.Logging
{
    internal static partial class LogArea
    {
        internal const string SharePoint = "Share point";
    }
}
