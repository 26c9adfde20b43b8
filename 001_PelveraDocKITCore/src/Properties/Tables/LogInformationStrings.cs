// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core.SharePoint
{
    internal static class LogInformationTypeStrings
    {
        internal const string SiteReplication = "Site replication";
    }

    internal static class LogInformationActionStrings
    {
        internal const string Processing = "Processing";
        internal const string Failed = "Failed";
    }

    internal static class FileExtension
    {
        internal const string XMLFile = "xml";
    }
}
