namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Names the SharePoint breadcrumb's view models raise in property-change notices (each the
    /// property's own name) and write as the place of a logged error.
    /// </summary>
    public static partial class StringConstants
    {
        public const string AddNavigationStackItems = "AddNavigationStackItems";
        public const string BackButtonEnable = "BackButtonEnable";
        public const string BaseTemplate = "BaseTemplate";
        public const string CurrentBreadCrumbItem = "CurrentBreadCrumbItem";
        public const string DisplayName = "DisplayName";
        public const string EnumurateRootItems = "EnumurateRootItems";
        public const string ErrorMsg = "ErrorMsg";
        public const string ExplorerVM = "ExplorerVM";
        public const string ForwardButtonEnable = "ForwardButtonEnable";
        public const string Icon = "Icon";
        public const string InternalName = "InternalName";
        public const string ItemCategory = "ItemCategory";
        public const string ItemChildren = "ItemChildren";
        public const string LastItemModifiedDate = "LastItemModifiedDate";
        public const string ListGuid = "ListGuid";
        public const string LoginName = "LoginName";
        public const string NavigateBackward = "NavigateBackward";
        public const string NavigationIndex = "NavigationIndex";
        public const string NavigationStackContainer = "NavigationStackContainer";
        public const string NavigationStackItems = "NavigationStackItems";
        public const string PersonalUrl = "PersonalUrl";
        public const string RemoveBreadCrumbItem = "RemoveBreadCrumbItem";
        public const string RemoveBreadCrumbTail = "RemoveBreadCrumbTail";
        public const string RemoveNavigationStackChildrenItems = "RemoveNavigationStackChildrenItems";
        public const string RootCategory = "RootCategory";
        public const string RootItems = "RootItems";
        public const string SelectedIndex = "SelectedIndex";
        public const string ServerRelativeUrl = "ServerRelativeUrl";
        public const string SharePointBreadCrumbItems = "SharePointBreadCrumbItems";
        public const string SiteUrl = "SiteUrl";
        public const string SourceUrl = "SourceUrl";
        public const string TailIcon = "TailIcon";
        public const string TargetUrl = "TargetUrl";
        public const string TotalItems = "TotalItems";
        public const string UniqID = "UniqID";
        public const string UserAccess = "UserAccess";
        public const string UserID = "UserID";
        public const string UserName = "UserName";
        public const string ValidationMsg = "ValidationMsg";
        public const string Validate_Url = "";
    }
}
