using Utilities = Pelvera.DocKIT.Utilities;
using Requests = Pelvera.DocKIT.Utilities.RequestManagement;

namespace Pelvera.SharePoint.Remoting
{
    /// <summary>
    /// The server versions under the remoting name; each value is the SharePoint utilities' own, so
    /// a value cast from one enum to the other keeps its meaning.
    /// </summary>
    public enum SPVersionFamily
    {
        SharePoint2003 = Utilities.SPVersionFamily.SharePoint2003,
        SharePoint2007 = Utilities.SPVersionFamily.SharePoint2007,
        SharePoint2010 = Utilities.SPVersionFamily.SharePoint2010,
        SharePoint2013 = Utilities.SPVersionFamily.SharePoint2013,
        SharePoint2016 = Utilities.SPVersionFamily.SharePoint2016,
        SharePointOnline = Utilities.SPVersionFamily.SharePointOnline,
        Office365 = Utilities.SPVersionFamily.Office365
    }
}

namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    /// <summary>
    /// The sign-in modes under the remoting names. The names the SharePoint utilities also know carry
    /// their values there; the planner's four online and legacy choices are told apart, so AzureAD
    /// takes the next free value.
    /// </summary>
    public enum SPAuthenticationMode
    {
        Windows = Requests.SPAuthenticationMode.Windows,
        Forms = Requests.SPAuthenticationMode.Forms,
        CloudIdentity = Requests.SPAuthenticationMode.CloudIdentity,
        Federated = Requests.SPAuthenticationMode.Federated,
        None = Requests.SPAuthenticationMode.None,
        ForAccessToken = Requests.SPAuthenticationMode.ForAccessToken,
        MsOnlineWithCredentials = Requests.SPAuthenticationMode.MsOnlineWithCredentials,
        Browser = Requests.SPAuthenticationMode.Browser,
        SharedCookie = Requests.SPAuthenticationMode.SharedCookie,
        Saml = Requests.SPAuthenticationMode.Saml,
        Default = Windows,
        /// <summary>The collator's third sign-in choice (user name and password online).</summary>
        MSOnlineClaims = CloudIdentity,
        /// <summary>The collator's fourth sign-in choice.</summary>
        MSOnlineFederated = Federated,
        Claims = Federated,
        ClaimsBased = CloudIdentity,
        WindowsIntegrated = Windows,
        NTLM = Windows,
        WebSso = Federated,
        ActiveDirectory = Windows,
        FBA = Forms,
        ADFS = Federated,
        OAuth = ForAccessToken,
        O365Claims = CloudIdentity,
        /// <summary>Online sign-in with a user name and password.</summary>
        MsOnline = CloudIdentity,
        /// <summary>Online sign-in through the browser window's cookies.</summary>
        SpolClaims = Browser,
        /// <summary>Online sign-in through an Azure AD account's user name and password.</summary>
        AzureAD = Saml + 1,
        /// <summary>An on-premises server signed in with the Windows account.</summary>
        SpLegacy = Windows
    }

    /// <summary>The sign-in providers under the remoting names, with the SharePoint utilities' values.</summary>
    public enum StsProvider
    {
        Default = Requests.StsProvider.Default,
        Federated = Requests.StsProvider.Federated,
        Office365 = Requests.StsProvider.Office365,
        SharePointOnPremises = Default,
        SharePointOnline = Office365,
        ADFS2012 = Federated,
        ADFS = Federated,
        /// <summary>A SharePoint 2007 or 2010 server on premises, read through its web services.</summary>
        Sts2007 = Default
    }

    /// <summary>How a user column's value finds its user, with the SharePoint utilities' values.</summary>
    public enum UserIDQueryType
    {
        LoginName = Requests.UserIDQueryType.LoginName,
        DisplayName = Requests.UserIDQueryType.DisplayName,
        Email = Requests.UserIDQueryType.Email,
        Automatic = Requests.UserIDQueryType.Automatic,
        ID = Requests.UserIDQueryType.ID,
        /// <summary>The value is taken as it stands, pasted from the lookup file.</summary>
        Paste
    }
}
