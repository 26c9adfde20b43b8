// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPListTemplateIds
    {
        internal const string DocumentLibrary = "101";
        internal const string Events = "106";
        internal const string PictureLibrary = "109";
        internal const string Survey = "102";
    }
}
