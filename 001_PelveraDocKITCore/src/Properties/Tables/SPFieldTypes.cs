// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPFieldTypes
    {
        internal const string TaxonomyFieldType = "TaxonomyFieldType";
        internal const string TaxonomyFieldTypeMulti = "TaxonomyFieldTypeMulti";
    }
}
