// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    public static partial class LogSource
    {
        internal const string General = "General";
        internal const string SPAgent_V4 = "Spagent v4";
    }
}
