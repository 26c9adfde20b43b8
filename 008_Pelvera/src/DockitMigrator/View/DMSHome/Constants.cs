namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Accessors of the chart code's hidden string table. The table is not among the sources:
    /// each accessor is declared so its callers compile and answers an empty string.
    /// </summary>
    internal static class Constants
    {
        internal static string level0String() { return string.Empty; }
        internal static string level0StringOne() { return string.Empty; }
        internal static string level0StringTwo() { return string.Empty; }
        internal static string level0StringFour() { return string.Empty; }
        internal static string level0StringSix() { return string.Empty; }
        internal static string level0StringNine() { return string.Empty; }
        internal static string level0StringTwelve() { return string.Empty; }
        internal static string level4String() { return string.Empty; }
        internal static string level5StringFour() { return string.Empty; }
        internal static string level5StringFive() { return string.Empty; }
        internal static string level7StringOne() { return string.Empty; }

        // Plain texts of the job instance page (log headings and chart settings).
        internal const string IMPORTMETADATA = "Import Metadata";
        internal const string JOBINSTANCERESULTHEADER = "FSJobInstancePage.JobInstanceResult";
        internal const string TABHEADING_ACTIVITYLOG = "Activity Log";
        internal const string CATCH_HEADING_FAILED = "FSJobInstancePage.Heading - Failed";
        internal const string CATCH_GENERATE_ACTIVITYLOG = "FSJobInstancePage.GenerateActivityLog - Failed";
        internal const string CATCH_LOADSTATS = "FSJobInstancePage.LoadStats - Failed";
        internal const string CATCH_GETCHART = "FSJobInstancePage.GetChart - Failed";
        internal const string CATCH_BUILD_TITLE = "FSJobInstancePage.BuildTitle - Failed";
        internal const string CATCH_GETCHART_LEGEND = "FSJobInstancePage.GetChartLegend - Failed";
        internal const string CATCH_GETCHART_AREA = "FSJobInstancePage.GetChartArea - Failed";
        internal const string CATCH_ADDSERIES = "FSJobInstancePage.AddSeries - Failed";
        internal const string IGNORED = "Ignored";
        internal const string ERROR = "Error";
        internal const string ERRORS = "Errors";
        internal const string SOURCE = "Source";
        internal const string COUNT = "Count";
        internal const string UPLOADSIZE = "Upload Size";
        internal const string TARGETLIBRARY = "Target Library";
        internal const string HELMET = "Helvetica";
        internal const string CHARTWINDOW = "ChartArea";
        internal const string CHARTDATEFORMAT = "dd/MM/yyyy";
        internal const string PERCENTAGE = "#PERCENT";
        internal const string CHARTLABEL = "{0} ({1})";
        internal const string POINTEVAL = "DrawSideBySide";
        internal const string FALSE = "False";
        internal const string PIXELPOINTDEPTH = "PixelPointDepth";

        // Names the SharePoint job instance page logs under and the resources it looks up.
        internal const string SPJobActivityLogPage = "SPJobInstancePage";
        internal const string SPActivityLogPage = "SPActivityLogPage";
        internal const string WriteToLogAsync = "WriteToLogAsync";
        internal const string FillActivityData = "FillActivityData";
        internal const string FillActivityDataInTreeView = "FillActivityDataInTreeView";
        internal const string CollectionViewSourceRefresh = "CollectionViewSourceRefresh";
        internal const string TreeViewData_Filter_1 = "TreeViewData_Filter_1";
        internal const string TreeViewGrid = "TreeViewGrid";
        internal const string DarkThemeListView_Style = "DarkThemeListView_Style";
        internal const string ActivityLogItemsViewSource = "ActivityLogItemsViewSource";
    }
}
