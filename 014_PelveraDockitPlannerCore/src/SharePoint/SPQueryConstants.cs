namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// REST queries of the site cache, their XPath and its log names.
    /// </summary>
    internal static class SPQueryConstants
    {
        internal const string GetFields = "{0}/_api/site/rootweb/fields";
        internal const string GetSite = "{0}/_api/site";
        internal const string GetSiteQuota = "{0}/_api/site/usage";
        internal const string GetSiteFieldCollection = "GetSiteFieldCollection";
        internal const string MethodId_SetSiteAdmin = "SetSiteAdmin";
        internal const string MethodId_IsQuotaExceeded = "IsQuotaExceeded";

        internal static class XPath
        {
            internal const string Fields = "//m:properties";
            internal const string Id = "d:Id";
            internal const string Url = "d:Url";
            internal const string ServerRelativeUrl = "d:ServerRelativeUrl";
            internal const string GetSiteQuota = "//m:properties";
            internal const string GetSiteQuotaValue = "d:Storage";
            internal const string StoragePercentageUsed = "d:StoragePercentageUsed";
        }
    }

    /// <summary>
    /// List base types as the REST list properties give them.
    /// </summary>
    internal static class SPListBase
    {
        internal const string List = "0";
        internal const string DocumentLibrary = "1";
    }

    /// <summary>
    /// Log categories of the permission checks.
    /// </summary>
    internal static class LogCategory
    {
        internal const string General = "General";
        internal const string Authentication = "Authentication";
    }

    /// <summary>
    /// Texts, principal types and REST queries of the permission checks.
    /// </summary>
    internal static class SPResources
    {
        internal const string LogEventID_PermissionCollectionError = "Reading the permissions failed.";
        internal const string LogEvent_LDPGroup = "Mapping the group {0} failed.";
        internal const string LogEvent_LDPGroupFixed = "The group was mapped.";
        internal const string API_Request_Error = "The request failed.";
        internal const string Mapping_Error = "Mapping failed.";
        internal const string Login_Unresolved = "Unresolved";
        internal const string PrincipalType_User = "User";
        internal const string PrincipalType_SecurityGroup = "SecurityGroup";
        internal const string PrincipalType_SharePointGroup = "SharePointGroup";
        internal const string PrincipalType_AADGroup = "AADGroup";
        internal const string Rest_SPUser = "{0}/_api/web/ensureuser";
        internal const string Rest_SPGroup = "{0}/_api/web/sitegroups/getbyname('{1}')";
        internal const string XPath_UserProperties = "//m:properties";
        internal const string UserName_Domain_Seperator = "\\";
        internal const string UserName_Domain_andName_Seperator = "|";
        internal const string UserName_Domain_Target_Format = "{0}@{1}";
        internal const string UserName_Domain_Reverse_Target_Format = "{0}\\{1}";
    }

    /// <summary>
    /// Texts of the column checks.
    /// </summary>
    internal static class Local
    {
        internal const string Category = "Columns";
        internal const string PreValidation = "Columns";
        internal const string Identifying = "Identifying";
        internal const string BcsField = "BCS column";
        internal const string GetEntityFromWeb = "GetEntityFromWeb";
        internal const string ValidateBCSFieldListInformation = "ValidateBCSFieldAsync";
        internal const string TaxonomyValidationTerm = "The term set of the column is missing on the target.";
        internal const string ListValidation = "List column";
        internal const string SiteValidation = "Site column";
        internal const string ListColumnValidation = "The column's source is missing on the target.";
        internal const string ValidationFailure = "Failed";
    }
}
