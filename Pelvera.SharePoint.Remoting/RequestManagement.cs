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
    /// The sign-in modes under the remoting names, each with the value of the SharePoint utilities'
    /// mode it is; the planner's four online and legacy choices are told apart, so AzureAD, which the
    /// utilities lack, takes the next free value.
    /// </summary>
    public enum SPAuthenticationMode
    {
        Windows = Requests.SPAuthenticationMode.Windows,
        Forms = Requests.SPAuthenticationMode.Forms,
        None = Requests.SPAuthenticationMode.None,
        Saml = Requests.SPAuthenticationMode.Saml,
        Default = Windows,
        Claims = Requests.SPAuthenticationMode.Claims,
        NTLM = Requests.SPAuthenticationMode.Ntlm,
        WebSso = Requests.SPAuthenticationMode.WebSso,
        ActiveDirectory = Windows,
        FBA = Forms,
        ADFS = Requests.SPAuthenticationMode.Federated,
        OAuth = Requests.SPAuthenticationMode.ForAccessToken,
        O365Claims = Requests.SPAuthenticationMode.CloudIdentity,
        /// <summary>Online sign-in with a user name and password.</summary>
        MsOnline = Requests.SPAuthenticationMode.CloudIdentity,
        /// <summary>Online sign-in through the browser window's cookies.</summary>
        SpolClaims = Requests.SPAuthenticationMode.Browser,
        /// <summary>Online sign-in through an Azure AD account's user name and password.</summary>
        AzureAD = Saml + 1,
        /// <summary>An on-premises server signed in with the Windows account.</summary>
        SpLegacy = Windows,
        /// <summary>The SharePoint wizard's last sign-in choice; the next free value after AzureAD.</summary>
        ESPS = AzureAD + 1,
        /// <summary>The planner's inventory: requests signed with the parity it hands over; the next free value after ESPS.</summary>
        ManageRequest = ESPS + 1
    }

    /// <summary>The sign-in providers under the remoting names, with the SharePoint utilities' values.</summary>
    public enum StsProvider
    {
        SharePointOnPremises = Requests.StsProvider.SharePointOnPremises,
        SharePointOnline = Requests.StsProvider.SharePointOnline,
        ADFS2012 = Requests.StsProvider.ADFS2012,
        ADFS = Requests.StsProvider.Federated,
        /// <summary>A SharePoint 2007 or 2010 server on premises, read through its web services.</summary>
        Sts2007 = SharePointOnPremises,
        MOSS2007 = SharePointOnPremises,
        WSS = SharePointOnPremises,
        /// <summary>The data file viewer's providers: Windows sign-in on premises, and Azure AD online.</summary>
        ActiveDirectory = SharePointOnPremises,
        AzureAD = SharePointOnline,
        /// <summary>A sign-in provider of the site's own, named by the site when it is opened; the next free value.</summary>
        CustomSTSProvider = SharePointOnline + 1
    }

    /// <summary>How a user column's value finds its user, with the SharePoint utilities' values.</summary>
    public enum UserIDQueryType
    {
        /// <summary>The default, which a task saved without a lookup choice keeps.</summary>
        LoginName = Requests.UserIDQueryType.LoginName,
        /// <summary>The value is taken as it stands, pasted from the lookup file; the next value after the utilities' last (ID).</summary>
        Paste = Requests.UserIDQueryType.ID + 1
    }
}

namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    /// <summary>The request kinds under the remoting names, with the SharePoint utilities' values.</summary>
    public enum RequestType
    {
        /// <summary>The target site's role definitions, collected for the permission mapping.</summary>
        ProcessTargetRoleDefinitions = Requests.RequestType.CollectRoleDefinitions
    }
}
