namespace ListMetadataCollator
{
    /// <summary>
    /// Fixed names of the export: REST addresses and paths, file extensions, field names and log
    /// texts.
    /// </summary>
    internal static class Constants
    {
        /// <summary>Web URL and list path: the list's REST entry, read for its Id and Title.</summary>
        internal const string ListViewURL = "{0}/_api/web/GetList('{1}')";
        internal const string PubNodePath = "//m:properties";
        internal const string ListPath = "d:Id";
        internal const string TitlePath = "d:Title";
        /// <summary>Appended to the web URL with the list id: the list's items, page by page.</summary>
        internal const string ListURLText = "/_api/web/lists(guid'{0}')/items";
        internal const string DateTimeFormat = "yyyyMMddHHmmss";
        internal const string CsvExt = ".csv";
        internal const string XlsxExt = ".xlsx";
        internal const string CloseMetadata = "Metadata";
        internal const string InternalNameFileRef = "FileRef";
        internal const string InternalNameFileRef2010 = "EncodedAbsUrl";
        internal const string Module_AppErrors = "ApplicationErrors";
        internal const string Category_GetListMetadata = "GetListMetadata";
        internal const string ModuleCreatingFilesandFoldersmodule = "CreatingFilesAndFolders";
        internal const string CategoryCreatingFilesandFolders = "CreatingFilesAndFolders";
        internal const string ModuleExportdatatoexcelmodule = "ExportDataToExcel";
        internal const string CategoryExportingMetadata = "ExportingMetadata";
        internal const string ExportingMetadataSubject = "Exporting metadata started";
        internal const string End_Message = "Exporting metadata finished";
    }
}
