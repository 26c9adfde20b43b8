namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>The list copy and list security steps' audit and log texts.</summary>
    internal static class SR
    {
        internal const string CopiedListAction = "Copy list";
        internal const string MappedUserAction = "Map user";
        internal const string ListCategory = "List";
        internal const string PermissionLabel = "Permission";
        internal const string SuccessfulMessage = "Successful";
        internal const string ErrorMessage3 = "SPOnlineListReplicator";
        internal const string ListCopyErrorMessageCategory = "List copy";
        internal const string ListItemErrorMessageCategory = "List security";
        internal const string ReplicationSuccessfulMessage = "List replicated";
        internal const string ReplicationSuccessfulNoOverwriteMessage = "List found; left as it was";
        internal const string ReplicationSuccessfulDeleteAndCreateMessage = "List deleted and created again";
        internal const string ReplicationSuccessfulListCreatedMessage = "List created";
        internal const string ReplicationFailedMessage = "List not replicated";
    }

    /// <summary>The statuses the list copy step's audit records carry.</summary>
    internal static class StringResources
    {
        internal const string ReportSuccessMessage = "Success";
        internal const string ReportFailureMessage = "Failed";
    }

    /// <summary>The outcome a progress report's ActionResult carries.</summary>
    public enum AuditActionResult
    {
        None = 0,
        Success = 1
    }

    /// <summary>The REST addresses the list copy step reads and merges the target list through.</summary>
    internal static class SPOnlineAPIUrl
    {
        internal const string SPOnlineListGetByTitle = "{0}/_api/web/lists(guid'{1}')";
    }
}
