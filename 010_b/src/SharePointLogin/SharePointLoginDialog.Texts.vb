Namespace SharePointLogin

' The dialog's texts and the handler of its first showing.
Partial Class SharePointLoginDialog

    ''' <summary>Shown in the password box for a stored profile's password.</summary>
    Private Const PASSWORD_MASK As String = "********"
    ''' <summary>Tag of the password box while it shows the mask of a stored password.</summary>
    Private Const PASSWORD_TOKEN As String = "StoredProfilePassword"

    Private Const UserNameRequiredMessage As String = "Please enter the user name."
    Private Const PasswordRequiredMessage As String = "Please enter the password."
    Private Const InvalidUserNameMessage As String = "The user name cannot start or end with \ or @."
    Private Const InvalidUserNameCaption As String = "Invalid user name"
    Private Const IntegrationInfoFormat As String = "Sign in to SharePoint for {0}."
    Private Const DotNetComponentBannerFormat As String = "The .NET component {0} signs in to SharePoint."
    Private Const ComponentBannerFormat As String = "The component {0} signs in to SharePoint."

    Private Function DefaultIntegrationInfoText() As String
        Return "Sign in to SharePoint."
    End Function

    Private Function DefaultDialogTitle() As String
        Return "SharePoint Login"
    End Function

    Private Function DefaultBannerText() As String
        Return "SharePoint Login"
    End Function

    Private Function DialogTitlePrefix() As String
        Return "SharePoint Login - "
    End Function

    ''' <summary>
    ''' Fills the profile list and shows the chosen profile with its stored password's mask.
    ''' </summary>
    Private Sub SharePointLoginDialog_Shown(ByVal sender As Object, ByVal e As EventArgs)
        LoadAllAuthenticationProfile()
        If Not String.IsNullOrEmpty(selectedProfileName) AndAlso ProfileManagerBase.IsProfileExists(selectedProfileName) Then
            SelectSpecificItem(ProfileList, selectedProfileName)
            PasswordTextBox.Text = PASSWORD_MASK
            PasswordTextBox.Tag = PASSWORD_TOKEN
        End If
    End Sub

End Class

''' <summary>Characters that separate the domain from the user in a user name.</summary>
Friend NotInheritable Class SpecialCharacters
    Friend Const Backslash As String = "\"
    Friend Const At As String = "@"
End Class

End Namespace
