namespace Pelvera.DMS
{
    /// <summary>Texts the metadata file reader writes to the error log.</summary>
    internal static class Resources
    {
        internal const string ModuleName = "Pelvera.DMS";
        internal const string ClassName = "FileInfoFetcher";
        internal const string ExceptionOccurredWhenRetrievingEntity = "Reading the entity values failed";
    }
}
