namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The filter screen's delete and clear-all messages.</summary>
    internal static partial class Constants
    {
        internal const string DeleteItem = "Deleting filter condition {0}";
        internal const string General_Delete = "Delete the filter condition '{0}'?";
        internal const string General_ConfirmationDelete = "The condition is removed from the job's filters.";
        internal const string General_Deletefilter = "Delete this filter condition?";
        internal const string General_ClearAllMessageBox = "Remove all filter conditions?";
    }
}
