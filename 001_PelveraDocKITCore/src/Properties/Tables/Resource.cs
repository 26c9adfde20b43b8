// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    /// <summary>The texts the list replicator writes into its reports and logs.</summary>
    internal static class Resource
    {
        internal const string CloudPartnerContainer = "The job has been cancelled";
        internal const string ExportingColumnOnLists = "Replicating the columns of {0}";
        internal const string ExportingContentTypeOnLists = "Replicating the content types of {0}";
        internal const string ExportingList = "Replicating the list {0}";
        internal const string ExportingPermissionOnLists = "Replicating the list permissions";
        internal const string ExportingViewOnLists = "Replicating the views of {0}";
        internal const string ListReplicationLog = "List";
        internal const string ReplicationSucceeded = "{0} has been replicated";
        internal const string TimestampLogFileNameFormat = "{0}_{1}.xml";
        internal const string UnableToStoreListInformation = "The list's information could not be stored";
    }
}
