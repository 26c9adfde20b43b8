Namespace Pelvera.SharePoint.Remoting.RequestManagement

    ''' <summary>The user name of a SharePoint sign-in.</summary>
    Public Interface ISDMSCredentialInput
        Property UserName() As String
    End Interface

    ''' <summary>The SharePoint address a sign-in is for.</summary>
    Public Interface ISDMSUrlInput
        Property Url() As String
    End Interface

    ''' <summary>Whether the signed-in Windows account with its stored password is used.</summary>
    Public Interface ISDMSUseCurrentUserContextInput
        Property UseCurrentUserContext() As Boolean
    End Interface

    Public Interface ISDMSDialogBannerText
        WriteOnly Property DialogBannerText() As String
    End Interface

    ''' <summary>Titles the sign-in dialog after the component that asks and offers its URL.</summary>
    Public Interface ISDMSDialogUrlSetting
        Sub DialogSettings(ByVal className As String, ByVal implementationName As String, ByVal defaultUrl As String, ByVal integrationName As String, ByVal isDotNetComponent As Boolean)
    End Interface

    Public Interface ISPAuthenticationModeInput
        Property AuthenticationMode() As SPAuthenticationMode
    End Interface

    Public Interface ISPCredentialStorageOptionInput
        Property StoreCurrentUserCredential() As Boolean
    End Interface

    Public Interface ISPEditCredentialInput
        Property CredentialChanged() As Boolean
    End Interface

    ''' <summary>Everything a SharePoint sign-in dialog asks the user for.</summary>
    Public Interface ISPCredentialInput
        Inherits ISDMSCredentialInput, ISDMSUrlInput, ISDMSUseCurrentUserContextInput, ISDMSDialogBannerText, ISDMSDialogUrlSetting,
            ISPAuthenticationModeInput, ISPCredentialStorageOptionInput, ISPEditCredentialInput
    End Interface

End Namespace
