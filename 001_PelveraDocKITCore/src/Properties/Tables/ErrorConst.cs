// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class ErrorConst
    {
        internal const string AZURE_REMARKS = "Azure remarks";
        internal const string EXIST_MESSAGE = "Exist message";
        internal const string GETTING_INTERNAL_NAME_TARGET_FORMAT = "Getting internal name target format";
        internal const string GROUP_BY_REPLACE_ERROR = "Group by replace error";
        internal const string SYNC_FIELD_XML_FIELD_ERROR = "Sync field xml field error";
        internal const string SYNC_REPLICATOR_VIEW_ERROR = "Sync replicator view error";
        internal const string UPDATE_VIEW_SCHEMA_ERROR = "Update view schema error";
    }
}
