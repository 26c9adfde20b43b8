// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPRESTConstants
    {
        internal const string idNode = "d:Id";
        internal const string parentWebUrlNode = "d:ParentWebUrl";
        internal const string synchPropsNode = "//m:properties";
        internal const string titleNode = "d:Title";
    }
}
