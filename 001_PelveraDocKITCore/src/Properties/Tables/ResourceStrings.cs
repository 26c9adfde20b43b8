// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.UX.View
{
    internal static partial class ResourceStrings
    {
        internal const string PleaseEnterCrossFarm = "Enter the credentials of the source farm.";
        internal const string PleaseEnterCrossFarmTarget = "Enter the credentials of the target farm.";
        internal const string PleaseEnterCrossTenant = "Enter the credentials of the other tenant.";
        internal const string PleaseEnterOneDriveAdmin = "Enter the credentials of a OneDrive administrator.";
        internal const string txtAuthenticationFailed = "Authentication failed.";
        internal const string txtEnterUsernamePassword = "Enter a user name and a password.";
        internal const string txtUsingDefaultCredentails = "The default credentials are used.";
    }
}
