// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPExceptionStrings
    {
        internal const string InvalidWebTemplateEntry = "Invalid web template entry";
        internal const string InvalidWebTemplateSuffix = "Invalid web template suffix";
        internal const string WebCreationFailed = "Web creation failed";
        internal const string WebTemplateDoesnotExists = "Web template doesnot exists";
    }
}
