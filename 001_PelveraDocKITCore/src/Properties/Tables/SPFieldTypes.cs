// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPFieldTypes
    {
        internal const string TaxonomyFieldType = "Taxonomy field type";
        internal const string TaxonomyFieldTypeMulti = "Taxonomy field type multi";
    }
}
