// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class StringConstants
    {
        internal const string Default = "Default";
        internal const string OutputFileNameFormat = "yyyyMMddHHmmss";
    }
}
