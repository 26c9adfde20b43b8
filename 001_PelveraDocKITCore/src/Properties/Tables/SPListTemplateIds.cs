// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPListTemplateIds
    {
        internal const string DocumentLibrary = "Document library";
        internal const string Events = "Events";
        internal const string PictureLibrary = "Picture library";
        internal const string Survey = "Survey";
    }
}
