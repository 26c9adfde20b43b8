Namespace Pelvera.DocKIT.Utilities.RequestManagement
#Region "Namespaces"
#End Region

    ''' <summary>
    ''' None is 4, not 0. An unset field reads as Windows, not as None.
    ''' Default, MSOnline, Claims and ClaimsBased are the names the sign-in screens and the online
    ''' context use for Windows, CloudIdentity and Federated; the modes after None have no older name.
    ''' </summary>
    Public Enum SPAuthenticationMode
        Windows
        Forms
        CloudIdentity
        Federated
        None
        ''' <summary>An access token is asked for; no user name or password is used.</summary>
        ForAccessToken
        ''' <summary>Online sign-in with a user name and password instead of the sign-in window.</summary>
        MsOnlineWithCredentials
        ''' <summary>The user signs in in a browser window, whose cookies the context then uses.</summary>
        Browser
        ''' <summary>The cookies of an earlier sign-in are used again.</summary>
        SharedCookie
        [Default] = Windows
        MSOnline = CloudIdentity
        Claims = Federated
        ClaimsBased = CloudIdentity
        ''' <summary>The planner's and the login dialog's names for the same modes.</summary>
        WindowsIntegrated = Windows
        Ntlm = Windows
        FederatedIdentity = Federated
        WebSso = Federated
        ClaimsIdentity = CloudIdentity
        OnlineIdCrlCloudIdentity = CloudIdentity
        ''' <summary>The online sign-in the task loader checks for; no position of its mode list gives it.</summary>
        Saml = SharedCookie + 1
    End Enum
End Namespace
