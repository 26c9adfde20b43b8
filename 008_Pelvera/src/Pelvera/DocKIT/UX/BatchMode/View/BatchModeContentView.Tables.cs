namespace Pelvera.DocKIT.UX.BatchMode.View
{
    public partial class BatchModeContentView
    {
        // The places this screen's logged errors name.
        private static class ErrorConstants
        {
            internal const string BatchModeContentView = "BatchModeContentView";
            internal const string Error = "Error";
            internal const string HasFileContainsValidColums = "HasFileContainsValidColums";
            internal const string LoadGridViews = "LoadGridViews";
            internal const string LoadItems = "LoadItems";
            internal const string SPOnelineContext = "SPOnelineContext";
            internal const string TriggerImportJob = "TriggerImportJob";
        }

        private static class StyleNames
        {
            internal const string s_BatchModeItemsView = "BatchModeItemsViewStyle";
        }

        // The spreadsheet kinds a batch file may be.
        private static class FileConstants
        {
            internal const string S_EXCEL_EXTENSION = ".xlsx";
            internal const string S_EXCEL_MACRO_EXTENSION = ".xlsm";
        }

        private static class UIResourceIDNames
        {
            internal const string S_LOGIN_BEFORE_CLICK_THE_SEARCH = "Connect to a SharePoint site before importing the batch file.";
        }
    }
}
