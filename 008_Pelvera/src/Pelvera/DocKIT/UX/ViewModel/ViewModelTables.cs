// The program's own text and constant tables that the view models read but the sources do not hold,
// written from their callers: SharePoint REST addresses and feed paths, log sources and messages.
namespace Pelvera.DocKIT.UX.ViewModel
{
    internal static class SPODataConstants
    {
        internal const string Items = " items";
        internal const string MsIconURL = "atom:content/m:properties/d:ImageUrl";
        internal const string MsPartialMasterSubView = "/_api/web/lists?$select=Title,Id,EntityTypeName,ImageUrl,Hidden,LastItemModifiedDate,ItemCount,Description,BaseTemplate,RootFolder/ServerRelativeUrl,RootFolder/Name&$expand=RootFolder&$filter=Hidden eq false";
        internal const string MsPartialViewUrl = "/_api/web/lists?$select=Title,Id,EntityTypeName,ImageUrl,Hidden,LastItemModifiedDate,ItemCount,Description,BaseTemplate,RootFolder/ServerRelativeUrl,RootFolder/Name&$expand=RootFolder";
        internal const string MsVisibleList = "OData__catalogs";
        internal const string MssDescription = "atom:content/m:properties/d:Description";
        internal const string MssLastModify = "atom:content/m:properties/d:LastItemModifiedDate";
        internal const string MssTemplateType = "atom:content/m:properties/d:BaseTemplate";
        internal const string MssVisible = "atom:content/m:properties/d:Hidden";
        internal const string MsxDisplayInternalName = "atom:content/m:properties/d:EntityTypeName";
        internal const string MsxDisplayName = "atom:content/m:properties/d:Title";
        internal const string MsxFileName = "";
        internal const string MsxInternalNamePath = "atom:link/m:inline/atom:entry/atom:content/m:properties/d:Name";
        internal const string MsxListGuidPath = "atom:content/m:properties/d:Id";
        internal const string MsxPartialViewEntryPath = "//atom:entry";
        internal const string MsxRelativeUrlPath = "atom:link/m:inline/atom:entry/atom:content/m:properties/d:ServerRelativeUrl";
        internal const string MsxitemCount = "atom:content/m:properties/d:ItemCount";
        internal const string PngExtension = ".png";
    }
    internal static class CommonConstants
    {
        internal const string ConstApplicationOdataVerbose = "application/json";
        internal const string ConstMkCollection = "MKCOL";
        internal const string ConstODataDataFormat = "odata";
        internal const string ConstODataVerbose = "verbose";
        internal const string DOMAIN_SEPARATOR = "Domain separator";
        internal const string DOMAIN_USER_NAME_FORMAT = "{0}\\{1}";
        internal const string ENTER_TARGET_URL = "Enter target url";
        internal const string HTTP_Header_FormDigest = "X-RequestDigest";
        internal const string HTTP_Header_RequestHmthod = "X-HTTP-Method";
        internal const string MASK_PASSWORD = "Mask password";
        internal const string MASK_PASSWORD_TAG = "Mask password tag";
        internal const string MYSITEhOSTURL = "Mysiteh osturl";
        internal const string MicrosoftSharePointList = "SP.List";
        internal const string NO_ADMIN_ACCESS = "No admin access";
        internal const string NO_ONEDRIVE_ACCESS = "No onedrive access";
        internal const string NO_TENANT_ACCESS = "No tenant access";
        internal const string NO_TENANT_ADMIN_ACCESS = "No tenant admin access";
        internal const string SP_Folder = "SP.Folder";
        internal const string SharePointApiCreateFile = "{0}/Files/add(url={1},overwrite=true)";
        internal const string SharePointApiCreateFolder = "{0}/_api/web/lists/getbytitle({1})/rootfolder/folders";
        internal const string SharePointApiCreateFolderPath = "{0}/Folders/add(url={1})";
        internal const string SharePointApiCreateList = "/_api/web/lists";
        internal const string SharePointLibrary_Logname = "SharePoint library";
        internal const string TENANTADMINURL = "Tenantadminurl";
        internal const string TargetSPConnectFailStatusMessage = "Could not connect to the target site {0}.";
        internal const string USER_NAME_FORMAT_HINT = "User name format hint";
    }
    internal static class CoreResHelper
    {
        internal const string CountCAML = "atom:content/m:properties/d:ItemCount";
        internal const string DefaultCAML = "atom:content/m:properties/d:ServerRelativeUrl";
        internal const string GenericListServerTemplateName = "100";
        internal const string IdCAML = "atom:content/m:properties/d:Id";
        internal const string ItemCountInList = "atom:content/m:properties/d:ItemCount";
        internal const string LastModifiedDateTime = "atom:content/m:properties/d:LastItemModifiedDate";
        internal const string ListDescription = "atom:content/m:properties/d:Description";
        internal const string LoadListImageResourceString = "pack://application:,,,/Images/Folder.png";
        internal const string RootFolder = "atom:link/m:inline/atom:entry/atom:content/m:properties/d:ServerRelativeUrl";
        internal const string SiteAndListCancelCAMLQuery = "/_api/web/lists?$select=Title,Id,BaseTemplate,ItemCount,Hidden,LastItemModifiedDate,Description,RootFolder/ServerRelativeUrl&$expand=RootFolder&$filter=Hidden eq false";
        internal const string SubWebCancelCAMLQuery = "/_api/web/webs?$select=Title,Id,ServerRelativeUrl";
        internal const string TitleCAML = "atom:content/m:properties/d:Title";
        internal const string ValueCAML = "atom:content/m:properties/d:BaseTemplate";
        internal const string WebRoot = "/atom:feed/atom:entry";
    }
    internal static class CoreEnumKeys
    {
        internal const string Code_NavigateProject = "Navigate project";
        internal const string Message_EnumerateItemsAsync = "Enumerate items async";
        internal const string Message_EnumerateListItems = "Enumerate list items";
        internal const string Message_EnumerateSites = "Enumerate sites";
        internal const string Message_GetCount = "Get count";
    }
    internal static class ApplicationConstants
    {
        internal const string ACTIVE = "Active";
        internal const string CHECKING = "Checking...";
        internal const string GETUSERITEM = "Getuseritem";
        internal const string GETUSERITEMINMULTIWEBAPPLICATION = "Getuseriteminmultiwebapplication";
        internal const string MENTIONUSERWITHSTATUS = "Mentionuserwithstatus";
        internal const string ONEDRIVECREATE = "Onedrivecreate";
        internal const string SHAREPOINTEXPLORERLISTVIEWMODEL = "Sharepointexplorerlistviewmodel";
        internal const string UPDATECURRENTBREADCRUMB = "Updatecurrentbreadcrumb";
        internal const string UPDATETARGETMIGRATIONSTATUS = "Updatetargetmigrationstatus";
    }
    internal static class LocalizationHelper
    {
        internal const string FetchSubWebsMessage = "Fetch sub webs message";
        internal const string GetListAndItemCountSource = "Get list and item count source";
        internal const string GetWebCountTraverseSource = "Get web count traverse source";
        internal const string ListsAndItemsCountString = "{0} sites, {1} lists, {2} items";
        internal const string PaintListAndLibrariesSource = "Paint list and libraries source";
        internal const string ProjectName = "Project name";
    }
    internal static class UxResources
    {
        internal const string LabelNoTenantAdminAccess = "The account has no tenant administrator access.";
        internal const string LabelNotSharepointAccount = "The account cannot sign in to {0}.";
        internal const string LabelOnlineUserValidationError = "The user could not be validated on {0}.";
        internal const string LogActionCredentialFailure = "Action credential failure";
        internal const string LogActionUpdateMainApp = "Action update main app";
        internal const string LogActionVerifyOnlineCredentials = "Action verify online credentials";
        internal const string LogMessageItem = "Message item";
        internal const string LogSourceNameSpConnectionViewModel = "Source name sp connection view model";
        internal const string UserCancelledLogin = "User cancelled login";
        internal const string WebPersonal = "Web personal";
        internal const string WebTenantAdmin = "Web tenant admin";
    }
    internal static class StringResources
    {
        internal const string InvalidCredentials = "Invalid credentials";
        internal const string NOTSITECOLLECTIONADMIN = "Notsitecollectionadmin";
        internal const string SecondSitePersonalSite = "The second site is a personal site.";
    }
    internal static class SharePointMigrationResource
    {
        internal static string General_Message_FormView() => "Form view";
        internal static string Log_Message_FormView() => "Form view";
        internal static string Log_Message_MainViewModel() => "Main view model";
        internal static string Log_Message_OpenAzureSettingsViewAsync() => "Open azure settings view async";
        internal static string Log_Message_SaveTimeZoneMappingDetails() => "Save time zone mapping details";
        internal static string Log_Message_WriteColumnMappingData() => "Write column mapping data";
        internal static string Log_Message_WriteRenamingRuleMetadataValues() => "Write renaming rule metadata values";
    }
    internal static class LocalSharePointResourceLoader
    {
        internal static string GetLocalResource(string key) => key;
    }
    internal static class LabelConstants
    {
        internal const string BtnSetFolderAsSource = "Btn set folder as source";
        internal const string ProcessFoldersException = "Process folders exception";
    }
    internal static class AppResources
    {
        internal const string UnavailableUserImage = "UnavailableUser.png";
        internal const string WebIconFile = "Web.png";
        internal const string personalSiteInformationState = "Active";
        internal const string userimageName = "User.png";
    }
    internal static class ResourceDescription
    {
        internal const string OneNoteFolderName = "Notebooks";
        internal const string SPFileIconSource = "pack://application:,,,/Images/File.png";
        internal const string SPFolderIconSource = "pack://application:,,,/Images/Folder.png";
        internal const string SharePointExplorerGetItemError = "Share point explorer get item error";
        internal const string SharePointExplorerGetListItemError = "Share point explorer get list item error";
        internal const string SharePointExplorerLogCategoryName = "Share point explorer log category name";
        internal const string SharePointExplorerViewLoadItemsError = "Share point explorer view load items error";
        internal const string SharePointExplorerViewLogCategoryName = "Share point explorer view log category name";
    }
    internal static class FileOperonSuccessKeeper
    {
        internal const string FailedToLoadSubSites = "Failed to load sub sites";
        internal const string FailedToLoadSubSitesForSearch = "Failed to load sub sites for search";
        internal const string FailedToSearchSubSites = "Failed to search sub sites";
        internal const string Loading = "Loading";
        internal const string LoadingSRFromDoc = "Loading srfrom doc";
        internal const string SearchSubSites = "Search sub sites";
    }
    internal static class Resources
    {
        internal const string APPINFO = "Appinfo";
        internal const string AV_MSG_44 = "The batch file has no source URL column.";
        internal const string AV_MSG_45 = "The batch file has neither a recipient nor a destination path column.";
        internal const string AV_MSG_46 = "A recipient column cannot be used for this job type.";
        internal const string BatchStandConsoleLoadMethodFailedMessage = "Batch stand console load method failed message";
        internal const string BtnText = "Verify";
        internal const string Delimiter = "--";
        internal const string License = "License";
        internal const string Management = "Management";
        internal const string ModelLogAreaName = "Model log area name";
        internal const string NotApplicable = "N/A";
        internal const string ObjectsCountDefault = "0";
        internal const string Percentage = "0%";
        internal const string SPExplorerVM = "Spexplorer vm";
        internal const string SharepointExplorerVM = "Sharepoint explorer vm";
        internal const string TableItemsHeaderText = "Items";
        internal const string Zero = "0";
        internal const string _0122002506 = "0122002506";
        internal const string _01220025063 = "01220025063";
        internal const string msgErrorCalculateSingleItem = "Error calculate single item";
        internal const string msgErrorCalculateTotalItemsForSingleItem = "Error calculate total items for single item";
        internal const string msgErrorGetChildItems = "Error get child items";
        internal const string msgErrorOneDriveItems = "Error one drive items";
        internal const string strGettingGrantSitePermission = "Getting grant site permission";
        internal const string strLoadingMsgUserPersonalSite = "Loading msg user personal site";
        internal const string strSharePointExplorer = "Share point explorer";
        internal const string strTotalItems_Text = "Total items: {0}";
    }
    internal static class Resource
    {
        internal const string Connect = "Connect";
        internal const string Connecting = "Connecting";
        internal const string CredentialDialogException = "Credential dialog exception";
        internal const string ErrorDuringGetSubSiteInfo = "Error during get sub site info";
        internal const string ErrorDuringGetUsersHistory = "Error during get users history";
        internal const string ExcelProcessingError = "Excel processing error";
        internal const string Exception = "Exception";
        internal const string FailedToGetSiteUrlQuery = "Failed to get site url query";
        internal const string FailedToGetSubSitesInformation = "Failed to get sub sites information";
        internal const string FailedToGetUsersAuditTotalCount = "Failed to get users audit total count";
        // A user information list row's fields (m:properties of REST); a person's content type id begins 0x010A.
        internal const string FieldEMail = "d:EMail";
        internal const string FieldID = "d:Id";
        internal const string FieldIsSiteAdmin = "d:IsSiteAdmin";
        internal const string FieldName = "d:Name";
        internal const string FieldPrincipalType = "d:ContentTypeId";
        internal const string FieldTitle = "d:Title";
        internal const string LoadOneDrive = "Load one drive";
        internal const string Method = "Method";
        internal const string MethodException = "Method exception";
        internal const string PathUrlText = "Path url text";
        internal const string ProjectNameError = "Project name error";
        internal const string SPCheckerLoadCheckHealthStatus = "Spchecker load check health status";
        internal const string SPConnectionViewModel = "Spconnection view model";
        internal const string SettingsViewModel = "Settings view model";
        internal const string SourceUrlErrorMessage2 = "Source url error message2";
        internal const string SubsiteText = "Subsite text";
        internal const string UserInfoListCheckUpdate = "User info list check update";
        internal const string UsersException = "Users exception";
        internal const string UsersMappingLoadContext = "Users mapping load context";
        internal const string UsersViewModel = "Users view model";
        internal const string ValuePrincipalType = "0x010A";
    }
    internal static class DocKITModuleConstant
    {
        internal const string HWQDZP = "Batch mode";
    }
    internal static class DocKITModuleActivity
    {
        internal const string ExportFileToAzure = "Provisioning a batch item";
    }
    /// <summary>The site's users, read to fill a batch item's owner.</summary>
    internal static class DockitAzureConstants
    {
        internal const string GetUserInformationRequestWataQueryUrl = "{0}/_api/web/siteusers";
        internal const string GetUserInformationRequestKeyRow = "//atom:entry";
        internal const string GetUserInformationRequestKeyName = "atom:content/m:properties/d:LoginName";
        internal const string GetUserInformationRequestKeyId = "atom:content/m:properties/d:Id";
        internal const string GetUserInformationRequestKeyLogin = "atom:content/m:properties/d:LoginName";
        internal const string GetUserInformationRequestKeyFullName = "atom:content/m:properties/d:Title";
        internal const string GetUserInformationRequestKeyWorkEmail = "atom:content/m:properties/d:Email";
    }
    internal static class CultureStrings
    {
        internal const string General = "General";
        internal const string Error = "Error";
        internal const string Information = "Information";
        internal const string FileException = "File exception";
        internal const string EvalMessageForAllowExecutive = "This evaluation copy does not run jobs.";
    }
    /// <summary>Names of the connection details' bound properties, for change notices.</summary>
    internal static class DataBindPropertyNames
    {
        internal const string pathSuccessIconVisible = "pathSuccessIconVisible";
        internal const string pathFailedIconVisible = "pathFailedIconVisible";
        internal const string siteTitle = "siteTitle";
        internal const string loginUserName = "loginUserName";
        internal const string connectionDetailsVisble = "connectionDetailsVisble";
        internal const string connectionDetailsBtnContent = "connectionDetailsBtnContent";
        internal const string statusMsg = "statusMsg";
    }
    internal static class ResourceConstants
    {
        internal const string SelectMenu = "Select";
        internal const string JobListMenu = "Job list";
        internal const string Directmembers = "Direct members";
        internal const string SystemAccount = "System Account";
    }
    internal static class LogSource
    {
        internal const string GuiLogSource = "DocKIT Migrator";
        internal const string UpgradeUtility = "Upgrade utility";
    }
    internal static partial class Constants
    {
        internal const string ERROR_CATEGORY = "Error";
        // What the encoded characters of SharePoint names (_x0023_, _x0026_) are renamed back to.
        internal const string Hash = "#";
        internal const string RenamingRulesNodeName = "RenamingRules_Settings.xml";
        internal const string EventSource_Connection = "Connection";
        internal const string EDSC_GenericsErrors = "Saving the renaming rules failed";
        internal const string And = "&";
    }
    /// <summary>Report kinds a log entry is filed under.</summary>
    internal enum ReportType { S1 }
    /// <summary>Sources of a column mapping row's value.</summary>
    public enum SourceReportColumn { FileName, FolderColumn }
    /// <summary>SharePoint field kinds a mapping row's data type names.</summary>
    public enum FieldType { FieldText, FieldDateTime }
    /// <summary>Whether the list manager's tab is offered: only where its controls are installed.</summary>
    internal static class ClientInformationHelper
    {
        internal static bool GetListManagerVisibility()
        {
            return System.IO.File.Exists(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Pelvera.Dockit.AllList.Controls.dll"));
        }
    }
}
namespace Pelvera.DocKIT.UX.Common
{
    internal static class ApplicationConstants
    {
        // Most target columns a mapping may fill.
        internal const int COLUMNLIMIT = 100;
    }
}
