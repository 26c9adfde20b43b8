namespace Pelvera.Dockit.Planner.Core.Utilities
{
    /// <summary>
    /// Plain names, XPath expressions and report texts of the planner's readers and validators.
    /// </summary>
    public static class Constants
    {
        // Settings files. The keys of the encrypted settings are not part of these sources.
        public const string ClassName = "XmlSerializationManager";
        public const string SerializeFunctionName = "Serialize";
        public const string DeserializeFunctionName = "Deserialize";
        public const string SerializeEncryptedFunctionName = "SerializeEncrypted";
        public const string DeserializeEncryptedFunctionName = "DeserializeEncrypted";
        public const string SerializeEncryptedAsyncFunctionName = "SerializeEncryptedAsync";
        public const string DeserializeEncryptedAsyncFunctionName = "DeserializeEncryptedAsync";
        public const string PasswordHash = "";
        public const string SaltKey = "";
        public const string VIKey = "";
        public const string HashAlgorithm = "SHA1";

        // XPath helpers.
        public const string CompareFunctionName = "compare";
        public const string StartsWithFunctionName = "starts-with-ignore-case";
        public const string XPathNavigatorCannotBeNullMessage = "The node {0} was not found.";

        // User information list (REST) and the UserGroup web service.
        public const string FEATURE_ID = "SPUserInformationCache";
        public const string ACTION_MOUNT_SP_CONTEXT = "MountAsync";
        public const string ACTION_LOAD_USER_AND_GROUP = "LoadUsersAndGroupsAsync";
        public const string ACTION_QUERY_PRINCIPAL = "QueryPrincipalAsync";
        public const string ACTION_USER_RESULT = "GetUserResultAsync";
        public const string ACTION_RESOLVE_PRINCIPAL = "ResolvePrincipalAsync";
        public const string ACTION_LOAD_PRINCIPALS = "LoadPrincipals";
        public const string ACTION_BUILD_LIST_CACHE = "BuildListCache";
        public const string ACTION_GET_WEB_USERS = "GetWebUsers";
        public const string ACTION_GET_WEB_GROUPS = "GetWebGroups";
        public const string SITE_GLOBAL_TEMPLATE = "GLOBAL";
        public const string USER_INTERFOLIST_ITEMS = "/_api/web/SiteUserInfoList";
        public const string USER_INFO_LIST_FOLDERS = "/_api/web/SiteUserInfoList/RootFolder";
        public const string USER_INFO_LIST_ALL_ITEMS = "/_api/web/SiteUserInfoList/Items";
        public const string URL_TEMPLATE_LIST_SERVICE = "{0}/_vti_bin/UserGroup.asmx";
        public const string NODE_ROOT = "//m:properties/d:Id";
        public const string NODE_ROOT_FOLDER = "//m:properties/d:ServerRelativeUrl";
        public const string NODE_NEXT_PAGE = "/*[local-name()='feed']/*[local-name()='link'][@rel='next']";
        public const string NODE_ROWS = "//m:properties";
        public const string NODE_USER = "Users";
        public const string NODE_GROUP = "Groups";
        public const string ATTRIBUTE_LIST_ID = "Id";
        public const string ATTRIBUTE_SERVER_RELATIVE_URL = "ServerRelativeUrl";
        public const string ATTRIBUTE_HREF = "href";
        public const string ATTRIBUTE_ID = "ID";
        public const string ATTRIBUTE_TITLE = "Name";
        public const string ATTRIBUTE_LOGIN_NAME = "LoginName";
        public const string ATTRIBUTE_EMAIL = "Email";
        public const string ATTRIBUTE_DESCRIPTION = "Description";
        public const string ATTRIBUTE_IS_DOMAIN_GROUP = "IsDomainGroup";

        // Views: REST properties and the attributes of the Views web service.
        public const string DisplayNameViewXPath = "d:Title";
        public const string ServerRelativeUrlXPath = "d:ServerRelativeUrl";
        public const string NameXPath = "d:Id";
        public const string Paged = "d:ViewQuery";
        public const string DefaultXPath = "d:Hidden";
        public const string XmlDefinition = "d:ListViewXml";
        public const string IdAttribute = "ID";
        public const string DisplayNameViewAttribute = "DisplayName";
        public const string ServerRelativeUrlAttribute = "Url";
        public const string NameAttribute = "Name";
        public const string DefaultAttribute = "Hidden";
        public const string ViewField = "ViewFields";
        public const string DisplayName = "Name";

        // Report rows.
        public const string AuditSource = "PreValidation";
        public const string AuditAction = "Validate";
        public const string AuditWarning = "Warning";
        public const string SharepointObject = "SharePoint";
        public const string Fail = "Failed";
        public const string Warning = "Warning";
        public const string General = "General";
        public const string Views = "Views";
        public const string WorkFlows = "Workflows";
        public const string ViewValidationAction = "View";
        public const string WorkflowValidation = "Workflow";
        public const string WorkflowAuditAction = "ValidateWorkflowsAsync";
        public const string FieldValidationRemarks1 = "The column ";
        public const string FieldValidationRemarks2 = " of the view has another type on the target.";
        public const string WorkflowValidationRemarks1 = "The workflow ";
        public const string WorkflowValidationRemarks2 = " needs the feature ";
        public const string WorkflowValidationRemarksEnd = ", which is not activated on the target.";
        public const string SubStringRemarks1 = " (";
        public const string SubStringRemarks2 = ")";
        public const string LastModifiedAuditAction = "LastModified";
        public const string LastModifiedValidationAction = "Last modified";
        public const string LastModifiedValidationRemarks = "The site has not been modified in the last 30 days.";
        public const string LastModifiedValidationRemarks1 = "The site ";
        public const string LastModifiedValidationRemarks2 = " has not been modified in the last 30 days.";

        // Built-in workflows. Each name is the key a SharePoint 2007 source's template id is matched
        // with; the value is the id that later versions report for SharePoint's template of that
        // name (the Workflow service's BaseId), empty where SharePoint has no such template. The
        // features some of them need are SharePoint's feature ids.
        public const string WorkflowActionsId = "WorkflowActions";
        public const string WorkflowActionsFeatureId = "";
        public const string WorkflowActionsDependencyFeatureId = "0af5989a-3aea-4519-8ab0-85d91abe39ff";
        public const string DropOffId = "DropOff";
        public const string DropOffFeatureId = "";
        public const string ContentApprovalId = "ContentApproval";
        public const string ContentApprovalFeatureId = "";
        public const string ContentApprovalDependencyFeatureId = "02464c6a-9d07-4f30-ba04-e9035cf54392";
        public const string CollectFeedbackId = "CollectFeedback";
        public const string CollectFeedbackFeatureId = "3bfb07cb-5c6a-4266-849b-8d6711700409";
        public const string CollectSignaturesId = "CollectSignatures";
        public const string CollectSignaturesFeatureId = "77c71f43-f403-484b-bcb2-303710e00409";
        public const string CollectSignaturesDependencyFeatureId = "6c09612b-46af-4b2f-8dfc-59185c962a29";
        public const string DisposalId = "Disposal";
        public const string DisposalFeatureId = "dd19a800-37c1-43c0-816d-f8eb5f4a4145";
        public const string DisposalDependencyFeatureId = "c85e5759-f323-4efb-b548-443d2216efb5";
        public const string IssueTrackingId = "IssueTracking";
        public const string IssueTrackingFeatureId = "";
        public const string TranslationId = "Translation";
        public const string TranslationFeatureId = "";
        public const string TranslationDependencyFeatureId = "c6561405-ea03-40a9-a57f-f25472942a22";
        public const string ApprovalId = "Approval";
        public const string ApprovalFeatureId = "8ad4d8f0-93a7-4941-9657-cf3706f00409";
        public const string NewsletterId = "Newsletter";
        public const string NewsletterFeatureId = "";
        public const string ReimbursementId = "Reimbursement";
        public const string ReimbursementFeatureId = "";
        public const string UpgradeId = "Upgrade";
        public const string UpgradeFeatureId = "";
        public const string UpgradeDependencyFeatureId = "c845ed8d-9ce5-448c-bd3e-ea71350ce45b";

        // Planner window: connecting the source. A saved profile or the signed-in account needs
        // no typed password; its box holds the placeholder, tagged with Password.
        public const string DefaultPassword = "";
        public const string Password = "Password";
        public const string BackSlash = "\\";
        public const string ForwardSlash = "/";
        public const string DomainUserPattern = "{0}\\{1}";
        public const string SPLocalCachePath = "Cache";
        public const string SharePointErrorMessage = "{0} : Invalid credentials";
        public const string ConnectionURLStringEmptyMessage = "Enter the site URL.";
        public const string ConnectionValidationErrorMessage = "Enter the user name and the password.";
        public const string ValidationErrorTitle = "Validation";
        public const string NoValidInput = "The user name has no valid domain and user.";
        public const string Log_SharePointConnection = "SharePointConnection";
        public const string Log_SharePointSourceConnection = "ConnectToSource";
        public const string Log_ConnectSource = "ConnectSourceSharePoint";
        public const string Log_LoadUserProfile = "LoadUserProfiles";
        public const string Log_ConnectionViewModel = "SharePointConnectionViewModel";
        public const string Log_GetUserandDomainName = "GetUserAndDomainName";
        public const string Log_Validate = "Validate";
    }
}
