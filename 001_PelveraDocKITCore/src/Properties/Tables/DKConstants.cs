// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class DKConstants
    {
        internal static class ContentType
        {
            internal const string DocumentSet = "Document set";
            internal const string StandardDocument = "Standard document";
        }
        internal static class GeneralFormat
        {
            internal const string DateTime = "Date time";
        }
        internal static class InternalName
        {
            internal const string DocumentSetTemplate = "Document set template";
        }
        internal static class MetadataMapping
        {
            internal const string HiddenFieldDelimiter = "Hidden field delimiter";
        }
        internal static class ModerationStatus
        {
            internal const string Approved = "Approved";
            internal const string Draft = "Draft";
            internal const string Pending = "Pending";
            internal const string Rejected = "Rejected";
            internal const string Scheduled = "Scheduled";
        }
        internal static class SPFormat
        {
            internal const string DateTime = "Date time";
        }
        internal static class SPMetadataFieldName
        {
            internal const string AllowedContentTypes = "Allowed content types";
            internal const string Description = "Description";
            internal const string WelcomePageModified = "Welcome page modified";
            internal const string WelcomePageUrl = "Welcome page url";
        }
        internal static class SPMetadataFieldValue
        {
            internal const string WelcomePageUrl = "Welcome page url";
        }
    }
}
