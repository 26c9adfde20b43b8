// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class FrameworkConst
    {
        internal const string ACTION_REPLICATE = "Action replicate";
        internal const string DOCUMENT_NOT_FOUND = "Document not found";
        internal const string EMPTY_STRING = "Empty string";
        internal const string FIRST_BACKSLASH_AND_STRING_FORMAT = "First backslash and string format";
        internal const string GET_VIEW_FIELDS_FORMAT = "Get view fields format";
        internal const string GROUP_BY_PATTERN = "Group by pattern";
        internal const string LIST_SERVICE_FORMAT1 = "List service format1";
        internal const string METHOD_NAME = "Method name";
        internal const string MODULE_NAME = "Module name";
        internal const string ODATA_VIEW_TYPE = "Odata view type";
        internal const string PATH_DELIMITER = "Path delimiter";
        internal const string PROPERTIES_XPATH = "Properties xpath";
        internal const string TARGET_VIEW_ID_XPATH = "Target view id xpath";
        internal const string TITLE_XPATH = "Title xpath";
        internal const string UPDATE_VIEW_FIELDS_FORMAT = "Update view fields format";
        internal const string UPDATE_VIEW_FORMAT = "Update view format";
        internal const string VALUE_XPATH = "Value xpath";
        internal const string VIEWID_XPATH = "Viewid xpath";
        internal const string VIEW_TEXT_FORMAT = "View text format";
        internal const string WCHAR_SPACE = "Wchar space";
    }
}
