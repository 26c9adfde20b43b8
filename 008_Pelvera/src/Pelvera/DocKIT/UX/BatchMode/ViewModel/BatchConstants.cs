namespace Pelvera.DocKIT.UX.BatchMode.ViewModel
{
    /// <summary>Column headers of a batch file's sheet.</summary>
    internal static class BatchConstants
    {
        /// <summary>The user whose drive receives the row's content.</summary>
        internal const string Object_Recipient = "Recipient";
    }

    internal static class VpaConstant
    {
        internal static class MassAppProperties
        {
            internal const string Migrate_SourceUrl = "Source URL";
            internal const string Migrate_DestinationPath = "Destination Path";
        }
    }
}
