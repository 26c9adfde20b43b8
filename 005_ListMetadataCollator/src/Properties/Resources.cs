namespace ListMetadataCollator.Properties
{
    /// <summary>
    /// The collator's fixed texts: its data folder name and its log texts.
    /// </summary>
    internal static class Resources
    {
        internal const string CompanyName = "Pelvera";
        internal const string CategoryName = "ListMetadataCollator";
        internal const string WriteInfo = "Error while starting";
        internal const string Log_Doc_Local_Path = "The export file could not be created";
        internal const string List_Methodname_WriteColumnsInSheet = "WriteColumnsInSheet";
        internal const string List_Methodname_GetListData = "GetListData";
        internal const string InnerException = "Error while writing a row";
        internal const string Exception_Caught = "Error while writing the rows";
    }
}
