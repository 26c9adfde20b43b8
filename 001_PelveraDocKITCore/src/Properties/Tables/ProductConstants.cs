// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class ProductConstants
    {
        internal const string ColumnNameSeparator = "Column name separator";
        internal const string LogCategory = "Log category";
    }
}
