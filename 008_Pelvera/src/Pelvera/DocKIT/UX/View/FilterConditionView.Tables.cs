namespace Pelvera.DocKIT.UX.View
{
    public partial class FilterConditionView
    {
        /// <summary>
        /// The keys of the filter lists' row styles; the view falls back to the default row style
        /// where the application's resources hold none under these keys.
        /// </summary>
        private static class ResourceKeys
        {
            internal const string FILE_FILTER_LISTBOX_STYLE = "FileFilterListBoxStyle";
            internal const string FOLDER_FILTER_LISTBOX_STYLE = "FolderFilterListBoxStyle";
            internal const string FILE_FILTER_READ_ONLY_LISTBOX_STYLE = "FileFilterReadOnlyListBoxStyle";
            internal const string FOLDER_FILTER_READ_ONLY_LISTBOX_STYLE = "FolderFilterReadOnlyListBoxStyle";
        }
    }
}
