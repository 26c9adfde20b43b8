namespace SPUIManagement.Wizards.Views
{
    /// <summary>The task types of the SharePoint jobs whose mapping pages differ.</summary>
    public static class TaskType
    {
        public const string AzureAD = "AzureAD";
        public const string AzureMigration = "AzureMigration";
        public const string SharePointOnlineToDocKIT = "SharePointOnlineToDocKIT";
    }

    /// <summary>The mapping pages' messages.</summary>
    public static class Message
    {
        public static class Mapping
        {
            public const string SelectSiteTask_176 = "Enter both the source and the target permission, or leave the last row empty.";
        }
    }
}
