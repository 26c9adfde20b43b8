// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPRESTConstants
    {
        internal const string idNode = "Id node";
        internal const string parentWebUrlNode = "Parent web url node";
        internal const string synchPropsNode = "Synch props node";
        internal const string titleNode = "Title node";
    }
}
