using System.Runtime.CompilerServices;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Names the SharePoint explorer's view models raise in property-change notices (each the
    /// property's own name) and write as the place of a logged error, and the explorer's two texts.
    /// </summary>
    public static class CodeComments
    {
        public const string AddItemProgressState = "AddItemProgressState";
        public const string AddModelAsync = "AddModelAsync";
        public const string BaseTemplate = "BaseTemplate";
        public const string BreadCrumbViewModel = "BreadCrumbViewModel";
        public const string CanAnimate = "CanAnimate";
        public const string ContainsProgressState = "ContainsProgressState";
        public const string Description = "Description";
        public const string DisplayName = "DisplayName";
        public const string Email = "Email";
        public const string ErrorMsg = "ErrorMsg";
        public const string GetSuccessResponseMessage = "GetSuccessResponseMessage";
        public const string Icon = "Icon";
        public const string InternalName = "InternalName";
        public const string IsItemsAvailable = "IsItemsAvailable";
        public const string IsOneDriveAvailable = "IsOneDriveAvailable";
        public const string IsValid = "IsValid";
        public const string ItemCategory = "ItemCategory";
        public const string ItemCount = "ItemCount";
        public const string ItemStage = "ItemStage";
        public const string ItemSubCategory = "ItemSubCategory";
        public const string LastItemModifiedDate = "LastItemModifiedDate";
        public const string ListGuid = "ListGuid";
        public const string ListViewModel = "ListViewModel";
        public const string LoadRelatedItems = "LoadRelatedItems";
        public const string LoadTimeZoneSettings = "LoadTimeZoneSettings";
        public const string LoadingMsg = "LoadingMsg";
        public const string LoginName = "LoginName";
        public const string NewFolderPath = "NewFolderPath";
        public const string PersonalUrl = "PersonalUrl";
        public const string SPExplorerSelectionChanged = "SPExplorerSelectionChanged";
        public const string ServerRelativeUrl = "ServerRelativeUrl";
        public const string SetOneDriveUser = "SetOneDriveUser";
        public const string SiteUrl = "SiteUrl";
        public const string SourceUrl = "SourceUrl";
        public const string TargetItemGUID = "TargetItemGUID";
        public const string TargetUrl = "TargetUrl";
        public const string TotalItems = "TotalItems";
        public const string UniqID = "UniqID";
        public const string UserAccess = "UserAccess";
        public const string UserID = "UserID";
        public const string UserName = "UserName";
        public const string ValidationMsg = "ValidationMsg";
        public const string WebTemplate = "WebTemplate";
        public const string FetchingData = "Fetching data...";
        public const string DefaultValidationMsg = "";

        public static string GetMethodName([CallerMemberName] string name = "")
        {
            return name;
        }
    }
}
