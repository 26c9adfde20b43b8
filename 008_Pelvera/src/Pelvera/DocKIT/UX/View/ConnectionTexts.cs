namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Texts and log names of the source site's connection panel.</summary>
    internal static class SR
    {
        internal const string GEN_Conn_Source = "Source connection";
        internal const string GEN_DomainUserSeparator = "\\";
        internal const string GEN_FormValidFailed = "Checking the connection form failed";
        internal const string GEN_GivenCredentialIsNotSpecified = "The given credential is not specified";
        internal const string GEN_LoginProcessMayFailed = "The sign-in may have failed";
        internal const string GEN_SP_EmptySiteURL = "Please enter the site URL.";
        internal const string GEN_SP_UnaccessibleMSG = "The site {0} could not be reached with the given credentials.";
        internal const string S_Conn_CheckInternetAccessibilityProvideValidUrl = "Check the internet connection and the site URL";
        // The password box shows this text, tagged, in place of a stored or current-account password.
        internal const string S_Conn_EnableClearSrcPwd = "SavedPasswordTag";
        internal const string S_Conn_FailedGetKnownUser = "Reading the saved profiles failed";
        internal const string S_Conn_FailedToConnectToSharePoint = "Connecting to SharePoint failed";
        internal const string S_Conn_ForceUserNameAndPassword = "Please enter the user name and the password.";
        internal const string S_Conn_PwdMask = "SavedPassword";
        internal const string S_Conn_Username = "{0}\\{1}";
        internal const string S_Conn_Version2007 = "SharePoint 2007 sites such as {0} can't be a source.";
    }
}

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Log categories of the target site's connection panel.</summary>
    internal static class SPConstants
    {
        internal const string CATEGORY_SPAPPLICATION_DESIGN = "SharePoint application design";
        internal const string CATEGORY_SPCLIENT = "SharePoint client";
        internal const string CATEGORY_SPUI_CONNECTION = "SharePoint connection";
        internal const string CATEGORY_SPUI_DESIGN = "SharePoint connection design";
        internal const string FUNCTION_SAVECONFIGURATION = "SaveConfiguration";
        internal const string PROFILEMANAGER_LOADPROFILES = "Loading the saved profiles failed";
    }

    /// <summary>Messages of the target site's connection panel.</summary>
    internal static partial class MessageConstants
    {
        internal const string ERR_CONNECT_TO_SPONLINE = "Connecting to SharePoint Online failed";
        internal const string ERR_CONNECT_TO_TARGET_SP = "Connecting to the target site failed";
        internal const string ERR_SAVE_SP_CONFIG = "Saving the target profile failed";
        internal const string INVALID_CREDENTIALS = "Invalid credentials";
        internal const string USERCONTROL_VALIDATION_FAILED = "Checking the connection form failed";
        internal const string WARN_INVALID_USER_NAME = "The user name is not in the form domain\\user or user@domain";
    }
}

namespace Pelvera.DocKIT.UX.Properties
{
    /// <summary>Texts of the online connection panel.</summary>
    internal static class Resources
    {
        internal const string vmPleaseEnterUrl = "Please enter the URL.";
        internal const string vmAssumePersonalLibraryPath = "The URL of your OneDrive, for example https://tenant-my.sharepoint.com/personal/user_tenant_com";
        internal const string vmAssumeMultipleOneDriveURL = "The URL of the tenant's OneDrive host, for example https://tenant-my.sharepoint.com";
    }
}

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Job name rules and log names of the job details panel.</summary>
    internal static class TrialModeRemarks
    {
        internal const string BlankStringValidationMessage = "Please enter the job name.";
        internal const string CharactersInJobNameValidationMessage = "The job name can't be {0} or hold any of these characters: \\ / : * ? \" < > |";
        internal const string EnterupToDefaultErrorMessage = "Enter up to 100 characters.";
        internal const string ReservedFileExtensions = "a reserved name";
        // Names SharePoint keeps for its own pages.
        internal const string PublishingPage = "Pages";
        internal const string WikiPage = "SitePages";
        internal const string MappingTabHeader = "New Job";
        internal const string SourceMethodName_PropertyMappingCompleteView = "JobDetailsView";
        internal const string FirstCatchExceptionMsg_PropertyMappingCompleteView = "Updating the validation messages failed";
        internal const string SecondCatchExceptionMsg_PropertyMappingCompleteView = "Updating the tab header failed";
    }

    /// <summary>Where the job details panel's layout is kept.</summary>
    internal static class ExtendedPropertyWindowConstants
    {
        internal const string JobDetailsViewXamlFilePath = "/DockIT_Migrator;component/extendedpropertywindow/jobdetailsview.xaml";
    }
}
