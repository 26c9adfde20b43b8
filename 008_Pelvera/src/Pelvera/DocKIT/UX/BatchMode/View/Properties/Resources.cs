// The batch screen's own texts and style key, which its code reads but the program does not hold, written from their callers.
namespace Pelvera.DocKIT.UX.BatchMode.View.Properties
{
    internal static class Resources
    {
        // The cancel button's text while it offers to merge; a click then does not cancel.
        internal const string Merge_Link_Text = "Merge";
        internal const string Batch_File_Migration_Success_Msg = "The batch file's items were migrated.";
        // {0} rows and {1} columns of the picked sheet.
        internal const string Content_Text = "{0} items, {1} columns";
        internal const string CustomListView_Style = "CustomListViewStyle";
        internal const string Log_Category_XPERT = "Batch mode";
        internal const string Log_Subcategory_XPERT_GRIDVIEW = "Batch file grid";
    }
}
