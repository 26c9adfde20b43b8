namespace Pelvera.DocKIT.Core
{
    /// <summary>
    /// REST queries and the XPath of their answers (OData XML: d = data, m = metadata) that
    /// SPWebCache reads. {0} is the site's server-relative path.
    /// </summary>
    public static partial class Product
    {
        public const string QueryOnlineSPWebCache = "{0}/_api/web";
        public const string QueryOnlineSPRoleCache = "{0}/_api/web/RoleDefinitions";
        public const string QueryOnlineSPWebTemplate = "{0}/_api/web/GetAvailableWebTemplates(lcid={1})";
        public const string QueryOnlineSPListTemplate = "{0}/_api/web/ListTemplates";
        public const string QueryOnlineSPWebProperties = "{0}/_api/web/RegionalSettings/TimeZone";

        public const string WebInformation = "//m:properties";
        public const string WebInfoWebId = "d:Id";
        public const string Url = "d:Url";
        public const string WebServerRelativeUrl = "d:ServerRelativeUrl";
        public const string WebTitle = "d:Title";
        public const string WebUIVersion = "d:UIVersion";
        public const string WebTemplate = "d:WebTemplate";
        public const string WebLanguage = "d:Language";
        public const string Response = "//m:properties";
        public const string WebTimeZone = "d:Description";

        public static class WebCache
        {
            public const string Roles = "//m:properties";
        }

        public static class RoleDef
        {
            public const string Id = "d:Id";
            public const string Hidden = "d:Hidden";
            public const string Order = "d:Order";
            public const string Type = "d:RoleTypeKind";
            public const string Title = "d:Description";
            public const string Description = "d:Name";
            public const string PermissionMaskHigh = "d:BasePermissions/d:High";
            public const string PermissionMaskLow = "d:BasePermissions/d:Low";
        }

        /// <summary>The role type numbers SharePoint gives its built-in roles.</summary>
        public static class RoleDefTypes
        {
            public const string Guest = "1";
            public const string Reader = "2";
            public const string Contributor = "3";
            public const string Designer = "4";
            public const string Administrator = "5";
            public const string Editor = "6";
        }
    }
}
