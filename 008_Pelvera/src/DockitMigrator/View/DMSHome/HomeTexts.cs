namespace DockitMigrator.View.DMSHome
{
    /// <summary>Texts of the home page's licence and usage views.</summary>
    internal static class StringResources
    {
        internal const string NumberOfDataTerabytesStringPart = " TB";
        internal const string NumberOfDataGigabytesStringPart = " GB";
        internal const string GetUsedDataStringPart = "Used: ";
        internal const string GetAvailDataStringPart = "Available: ";
        internal const string GetNthDayStringPart = "Day ";
        internal const string GetAvailDaysStringPart = "Days left: ";
        internal const string FullUsage = "Used";
        internal const string AvailableUsage = "Available";
        internal const string AvailableValidity = "Remaining";
        internal const string UsageExpiredDetail = "Usage: expired";
        internal const string UsageAvailableDetail = "Usage: available";
        internal const string ValidityExpiredDetail = "Validity: expired";
        internal const string ValidityAvailableDetail = "Validity: available";
        internal const string UsageImageText = "Data usage";
        internal const string ValidityImageText = "Validity";
        internal const string LoadInfoErrorString = "Error loading licence information";
        internal const string For = "for";
        internal const string To = "to";
        internal const string Licensing_EvalExpired = "The evaluation period has expired.";
        internal const string Licensing_ValidVersion = "This is a valid version.";
        internal const string Licensing_UnknownVersion = "Unknown version";
        internal const string Licensing_UnlicensedVersion = "This version is not licensed.";
        internal const string FilesStringPart = "files";
        internal const string FolderStringPart = "folders";
        internal const string InstalledForLicenseText = "Installed for {0} days, {1}";
        internal const string Since = "since";
        internal const string UnLicensedVersion = "Unlicensed version";
        internal const string PurchaseLicenseDescription = "Purchase a licence to use the software.";
        internal const string Version_Expired = " version expired: ";
        internal const string ForDisplayString = ".";
        internal const string UnLicensedVersionDetail = "This version is not licensed.";
        internal const string PurchaseLicenseToUseTheSoftware = "Please purchase a licence to use the software.";
        internal const string TrialVersion = "Trial version: day ";
        internal const string OutOf = " out of ";
        internal const string Days = " days.";
        internal const string Version_Starting = " version starting: ";
        internal const string ForLicenseString = ". ";
        internal const string ExpiredVersionDetail = "This version has expired.";
        internal const string Version = " version: ";
        internal const string And = " and ";
        internal const string Version_VersionInfo = " version: day ";
        internal const string EnterLicenseKey = "Please enter a licence key.";
        internal const string TrialActivationSuccess = "The licence was activated.";

        // Accessors of the site summary's hidden resource table (tile texts, glyph paths): the
        // table is not among the sources, so each answers an empty string.
        internal static string x00D0 => string.Empty;
        internal static string x00D1 => string.Empty;
        internal static string x00D2 => string.Empty;
        internal static string x00D3 => string.Empty;
        internal static string x00D5 => string.Empty;
        internal static string x00D6 => string.Empty;
        internal static string x00D7 => string.Empty;
        internal static string x00D8 => string.Empty;
        internal static string x00D9 => string.Empty;
        internal static string x00DB => string.Empty;
        internal static string x00DC => string.Empty;
        internal static string x00DD => string.Empty;
        internal static string x00DE => string.Empty;
        internal static string x00E0 => string.Empty;
        internal static string x00E1 => string.Empty;
        internal static string x00E2 => string.Empty;
        internal static string x00E3 => string.Empty;
        internal static string x00E4 => string.Empty;
        internal static string x00E5 => string.Empty;
        internal static string x00E6 => string.Empty;
        internal static string x00E7 => string.Empty;
        internal static string x00E8 => string.Empty;
    }

    /// <summary>Error log sources of the home page.</summary>
    internal static class LanguageConstants
    {
        internal const string System = "System";
        internal const string CommonEntryDot = "Change data path";
    }

    /// <summary>Names the home page logs under and the helper processes it looks for.</summary>
    internal static class LogConstants
    {
        internal const string GatewaySignalClass = "DockIT_Migrator_v1100";
        internal const string LogSignalFeature = "LoadProductDetails";
        internal const string ErrorOccured = "Error occured";
        internal const string TaskServerHostExecutableName = "TaskServerHost";
        internal const string GatewayHostExecutableName = "GatewayHost";
        internal const string ProductFolderName = "DockIT Migrator";
        internal const string DMSFolderName = ProductFolderName;
    }

    /// <summary>Addresses the home page opens.</summary>
    internal static class AppResources
    {
        /// <summary>Help on the data folder: the program's own help file.</summary>
        internal const string DeleteCachePath = "Help.html";
        /// <summary>The purchase page: no address is among the sources.</summary>
        internal const string BuyNowURL = "";

        // Texts of the list summary tiles.
        internal const string ValueFormat = "N0";
        internal const string GenericList = "GenericList";
        internal const string ItemsFolders = "{0} {1}, {2} {3}, {4} {5}";
        internal const string ItemsFolderHeader = "Items and Folders";
        internal const string Folders = "Folders";
        internal const string Items = "Items";
        internal const string Attachments = "Attachments";
        internal const string Document = "Documents";
        internal const string VersionsText = "Versions";
        internal const string ColumnsHeader = "Columns";
        internal const string ViewsHeader = "Views";
        internal const string ContentTypesHeader = "Content Types";
        internal const string PermissionsHeader = "Permissions";
        internal const string RolesText = "Roles";
        internal const string UsersText = "Users";
        internal const string GroupsText = "Groups";
        // The tiles' images and glyph paths: no image or path data is among the sources.
        internal const string ListsLibrariesSummaryDetails2 = "";
        internal const string ListsLibrariesSummaryDetails6 = "";
        internal const string ListsLibrariesSummaryDetails12 = "";
        internal const string ImageFill = "";
        internal const string ImageFill1 = "";
        internal const string ImageFill2 = "";
        internal const string ImageFill3 = "";
        internal const string ImageStroke = "";
    }

    internal static class MetroMenuItemStr
    {
        internal const string MetroMenuItem = "MetroMenuItem";
        internal const string MenuItemPublic = "MetroMenuItem constructor";
        internal const string NotifyPropertyChanged = "NotifyPropertyChanged";
    }

    /// <summary>The menus the home page can show.</summary>
    internal static class MetroMenus
    {
        /// <summary>The migration menu: the key the menu builder fills its tiles for.</summary>
        internal static string NewProjects => Resources.x007F;
    }

    /// <summary>
    /// Accessors of the home menu's hidden resource table (tile titles, glyph paths). The table is
    /// not among the sources: each accessor is declared so its callers compile and answers an
    /// empty string.
    /// </summary>
    internal static class Resources
    {
        internal static string x007D => string.Empty;
        internal static string x007E => string.Empty;
        internal static string x007F => string.Empty;
        internal static string x0084 => string.Empty;
        internal static string x0085 => string.Empty;
        internal static string x0086 => string.Empty;
        internal static string x0087 => string.Empty;
        internal static string x0088 => string.Empty;
        internal static string x0f06 => string.Empty;
        internal static string x0f07 => string.Empty;
        internal static string x0f08 => string.Empty;
        internal static string x0f09 => string.Empty;
        internal static string x0f10 => string.Empty;
        internal static string x0f11 => string.Empty;
        internal static string x0f12 => string.Empty;
        internal static string x0f13 => string.Empty;
        internal static string x0f14 => string.Empty;
        internal static string x0f15 => string.Empty;
        internal static string x0f16 => string.Empty;
        internal static string x0f17 => string.Empty;
        internal static string x0f20 => string.Empty;
        internal static string x2139 => string.Empty;
        internal static string x266b => string.Empty;
        internal static string x2714 => string.Empty;
        internal static string x2718 => string.Empty;
        internal static string x2BC0 => string.Empty;
    }
}

namespace DockitMigrator.View.DMSHome
{
    internal static class Util
    {
        /// <summary>The program's version, as the product information holds it.</summary>
        internal static string GetCurrentVersion()
        {
            return Pelvera.Windows.Application.Usage.Product.Version;
        }
    }
}
