// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.UX.View
{
    internal static partial class ResourceStrings
    {
        internal const string PleaseEnterCrossFarm = "Please enter cross farm";
        internal const string PleaseEnterCrossFarmTarget = "Please enter cross farm target";
        internal const string PleaseEnterCrossTenant = "Please enter cross tenant";
        internal const string PleaseEnterOneDriveAdmin = "Please enter one drive admin";
        internal const string txtAuthenticationFailed = "Txt authentication failed";
        internal const string txtEnterUsernamePassword = "Txt enter username password";
        internal const string txtUsingDefaultCredentails = "Txt using default credentails";
    }
}
