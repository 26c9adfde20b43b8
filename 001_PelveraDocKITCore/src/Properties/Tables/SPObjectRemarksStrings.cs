// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPObjectRemarksStrings
    {
        internal const string DeleteSubSiteFailed = "Delete sub site failed";
        internal const string InvalidWebTemplate = "Invalid web template";
        internal const string WebAlreadyExists = "Web already exists";
        internal const string WebCreated = "Web created";
    }
}
