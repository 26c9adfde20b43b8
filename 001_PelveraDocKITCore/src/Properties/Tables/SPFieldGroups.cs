// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPFieldGroups
    {
        internal const string HiddenGroup = "_Hidden";
    }
}
