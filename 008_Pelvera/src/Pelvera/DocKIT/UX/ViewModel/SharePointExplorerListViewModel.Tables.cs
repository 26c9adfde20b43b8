namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The explorer list's logged error kinds and messages.</summary>
    internal static class Enums
    {
        internal static class ErrorType
        {
            internal const string General_Error = "General error";
        }
    }

    internal static class Messages
    {
        internal const string ERR_10_INTERNAL_ERROR = "ERR_10: internal error";
    }

    internal static partial class Constants
    {
        /// <summary>
        /// A site's time zone names the zero offset "(UTC+00:00)" where the system's zone list
        /// says "(UTC)"; the explorer swaps the first for the second before it compares them.
        /// </summary>
        internal const string TIMEZONE_DIFFVALUE_WITH_PLUSCHAR = "(UTC+00:00)";
        internal const string TIMEZONE_DIFFVALUE_WITH_MINUSCHAR = "(UTC)";
        /// <summary>The site's regional settings page, where its time zone is set.</summary>
        internal const string TIMEZONE_MAPPING_URL = "_layouts/15/regionalsetng.aspx";
    }

    /// <summary>The kinds of item a new path in a library is made as.</summary>
    internal static class DataConstants
    {
        internal const string File_Type = "File";
        internal const string Folder_Type = "Folder";
    }

    /// <summary>The explorer list's questions and its delete messages.</summary>
    internal static class MessageStrings
    {
        internal const string M005_DeleteSelectedItemMsg = "Delete the selected item from SharePoint?";
    }

    internal static class BusinessStrings
    {
        internal const string BS0780_DlgBox_LoadingMessage_Text = "Deleting...";
        internal const string M009_DeleteErrorMsg = "The item could not be deleted.";
        internal const string BS1337_MessageExplorerDelete_ErrorMsg = "Deleting a SharePoint item failed";
        internal const string BS1338_CheckConfirmDeleteErrorMsg = "Removing a queued item failed";
    }

    /// <summary>The explorer list's loading and count texts.</summary>
    internal static class AllListEnumKeys
    {
        internal const string SP_Text_LoadingWebs = "Loading sites...";
        internal const string SP_Text_LoadingItems = "Loading items...";
        internal const string SP_Text_LoadingUsers = "Loading users...";
        internal const string SP_Text_ItemCount = "{0} sites, {1} lists, {2} items";
    }

    /// <summary>Gives the text a key stands for; the explorer's texts are their own keys.</summary>
    internal static class DockLoc
    {
        internal static string GetLocResource(string key) => key;
    }

    /// <summary>The explorer's site, folder and file icons.</summary>
    internal static class DockImageLocator
    {
        internal const string SP_Site = "pack://application:,,,/Images/Site.png";
        internal const string SP_Folder = "pack://application:,,,/Images/Folder.png";
        internal const string SP_File = "pack://application:,,,/Images/File.png";
    }
}

namespace Pelvera.DocKIT.UX
{
    /// <summary>Where the program's own images are.</summary>
    internal static class AssemblyConfig
    {
        internal const string ImagesPath = "pack://application:,,,/Images/";
    }
}
