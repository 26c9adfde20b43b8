// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class FrameworkConst
    {
        internal const string ACTION_REPLICATE = "Action replicate";
        internal const string DOCUMENT_NOT_FOUND = "Document not found";
        internal const string EMPTY_STRING = "";
        internal const string FIRST_BACKSLASH_AND_STRING_FORMAT = "{0}\\{1}";
        internal const string GET_VIEW_FIELDS_FORMAT = "{0}/views(guid'{1}')/ViewFields";
        internal const string GROUP_BY_PATTERN = "<GroupBy.*?</GroupBy>";
        internal const string LIST_SERVICE_FORMAT1 = "{0}/views/GetByTitle('{1}')";
        internal const string METHOD_NAME = "Method name";
        internal const string MODULE_NAME = "Module name";
        internal const string ODATA_VIEW_TYPE = "SP.View";
        internal const string PATH_DELIMITER = "/";
        internal const string PROPERTIES_XPATH = "//m:properties";
        internal const string TARGET_VIEW_ID_XPATH = "d:Id";
        internal const string TITLE_XPATH = "d:Title";
        internal const string UPDATE_VIEW_FIELDS_FORMAT = "{0}/views(guid'{1}')/ViewFields/AddViewField('{2}')";
        internal const string UPDATE_VIEW_FORMAT = "{0}/views(guid'{1}')/ViewFields/RemoveAllViewFields";
        internal const string VALUE_XPATH = "//d:Items/d:element";
        internal const string VIEWID_XPATH = "//m:properties/d:Id";
        internal const string VIEW_TEXT_FORMAT = "View text format";
        internal const string WCHAR_SPACE = " ";
    }
}
