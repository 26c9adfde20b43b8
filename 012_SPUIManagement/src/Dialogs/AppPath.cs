namespace SPUIManagement.Dialogs
{
    /// <summary>The data file viewer's log texts.</summary>
    internal static class AppPath
    {
        internal const string IssueInUnescaping = "Unescaping an address of the data file failed";
        internal const string DataFileViewerLoadingIssue = "Showing the data file failed: {0}";
    }
}
