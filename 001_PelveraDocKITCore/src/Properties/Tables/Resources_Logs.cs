// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Resources_Logs
    {
        internal const string Category_Error = "Category error";
        internal const string Category_Trace = "Category trace";
        internal const string ExceptionMessage = "Exception message";
        internal const string ExceptionMessageDetail = "Exception message detail";
        internal const string Warning = "Warning";
    }
}
