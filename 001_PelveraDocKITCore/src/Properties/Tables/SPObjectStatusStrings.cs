// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPObjectStatusStrings
    {
        internal const string Failed = "Failed";
        internal const string Verified = "Verified";
    }
}
