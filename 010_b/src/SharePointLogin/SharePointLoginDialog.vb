' A Windows Forms dialog that collects SharePoint connection details: a user or profile name
' chosen or typed in a combo of stored authentication profiles, a password, an optional URL and an
' authentication mode. The password box's Tag serves as a marker. Selecting a profile, or asking
' for the current user context, shows a mask and sets Tag to a token, and any later edit clears
' Tag through TextChanged. On OK the input is validated, the profile store is written only when
' the password was edited, and the dialog closes. Callers configure it through DialogSettings and
' DialogBannerText and read the result through the interface properties.
Imports Pelvera.Windows.Application.Forms
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.RequestManagement

Imports Pelvera.XPlica

Namespace SharePointLogin
''' <summary>
''' Provides a user interface that can be used by the user to enter 
''' SharePoint connection details such as username and password.  
''' </summary>
Public Class SharePointLoginDialog
    Inherits System.Windows.Forms.Form
    Implements ISPCredentialInput

    Private selectedProfileName As String
    Private storeCurrentUserCredentialValue As Boolean
    Private credentialChangedValue As Boolean

    Public Sub New()
        InitializeComponent()
        ' The Shown handler is attached here rather than through a Handles clause.
        AddHandler Me.Shown, AddressOf SharePointLoginDialog_Shown
    End Sub

    Private Sub ProfileList_KeyPress( _
ByVal sender As System.Object, _
ByVal e As System.Windows.Forms.KeyPressEventArgs) _
Handles ProfileList.KeyPress
        ' Typing in the name box discards the masked password. Clearing the text fires
        ' TextChanged, which drops the token, so a new name cannot silently reuse the previous
        ' profile's stored password.
        PasswordTextBox.Text = String.Empty
    End Sub

    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ProfileList.SelectedIndexChanged
        SelectSpecificItem(ProfileList, ProfileList.Text)
        ' Text must be set before Tag, because setting Text raises TextChanged, which empties Tag.
        ' In the reverse order the token would be lost at once.
        PasswordTextBox.Text = PASSWORD_MASK
        PasswordTextBox.Tag = PASSWORD_TOKEN
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ProfileList.SelectionChangeCommitted
        ' A user-committed selection leaves the password empty, and TextChanged clears the token
        ' as well.
        PasswordTextBox.Text = String.Empty
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles PasswordTextBox.TextChanged
        ' Any change, whether typed or set in code, marks the password as edited by removing the
        ' token.
        PasswordTextBox.Tag = String.Empty
    End Sub

    Private Sub ProfileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
        Using dlg As New ProfileManagerDialog()
            ' The profile manager runs modally, and the Using block disposes it when it closes.
            ' The list is then reloaded so that added or removed profiles appear.
            dlg.ShowDialog(Me)
        End Using
        LoadAllAuthenticationProfile()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' On failure DialogResult stays unset, so the form remains open for correction.
        If Not ValidateCredentials() Then Return
        StoreCredentials()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Function ValidateCredentials() As Boolean
        ' The trimmed text is checked. For example, "DOMAIN\" and "@host" are both rejected
        ' because a separator sits at an end. A masked password is non-empty, so a selected stored
        ' profile passes the password check.
        Dim username As String = ProfileList.Text.Trim()
        If String.IsNullOrEmpty(username) Then
            MessageBox.Show(UserNameRequiredMessage, "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        ElseIf username.StartsWith(SpecialCharacters.Backslash) Or _
            username.EndsWith(SpecialCharacters.Backslash) Or _
            username.StartsWith(SpecialCharacters.At) Or _
            username.EndsWith(SpecialCharacters.At) Then
            MessageBox.Show(InvalidUserNameMessage, InvalidUserNameCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        If String.IsNullOrEmpty(PasswordTextBox.Text) Then
            MessageBox.Show(PasswordRequiredMessage, "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        Return True
    End Function

    Private Sub SelectSpecificItem(ByVal cbo As ComboBox, ByVal strt As String)
        Try
            Dim idx As Integer
            ' FindStringExact returns -1 when there is no exact match. Assigning -1 clears the
            ' selection instead of throwing, and the Count check avoids touching an empty list.
            idx = cbo.FindStringExact(strt)
            If cbo.Items.Count > 0 Then
                cbo.SelectedIndex = idx
            End If
        Catch ex As Exception
            ' Failures are logged and swallowed, so a selection problem never aborts the event
            ' that triggered it.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SharePointLoginDialog", "SelectSpecificItem", ex.Message)
        End Try
    End Sub

#Region " Authentication Profiles Handling "

    Private Sub LoadAllAuthenticationProfile()
        ProfileList.Items.Clear()
        ' The list is rebuilt from the profile store each time. Clearing it first prevents
        ' duplicate entries after repeated browsing.
        ProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(False))
    End Sub

    Private Sub StoreCredentials()
        Dim username As String = ProfileList.Text.Trim()
        Dim password As String = PasswordTextBox.Text
        ' UpdateProfile runs only when the profile exists and the password was edited (the tag is
        ' not the token). AddProfile runs only for an edited password on a new profile.
        If ProfileManagerBase.IsProfileExists(username) AndAlso _
            String.Compare(PASSWORD_TOKEN, CStr(PasswordTextBox.Tag), StringComparison.InvariantCultureIgnoreCase) <> 0 Then
            ProfileManagerBase.UpdateProfile(username, password)
        ElseIf String.Compare(PASSWORD_TOKEN, CStr(PasswordTextBox.Tag), StringComparison.InvariantCultureIgnoreCase) <> 0 Then
            ProfileManagerBase.AddProfile(username, password)
        End If
    End Sub

#End Region

#Region " ISPCredentialInput "

#Region " Properties "

#Region " ISPUsernameInput "
    Public Property UserName() As String Implements ISDMSCredentialInput.UserName
        Get
            ' This returns the editable text, which may be a name that matches no stored profile.
            Return ProfileList.Text
        End Get
        Set(ByVal value As String)
            ProfileList.Text = value
        End Set
    End Property

    Public Property ProfileName() As String
        Get
            ' The getter gives the selected list item, which is Nothing when the typed text
            ' matches no entry. It can therefore differ from UserName.
            Return CStr(ProfileList.SelectedItem)
        End Get
        Set(ByVal value As String)
            selectedProfileName = value
        End Set
    End Property

#End Region

#Region " ISDMSUrlInput "

    Public Property Url() As String Implements ISDMSUrlInput.Url
        Get
            Return UrlTextBox.Text
        End Get
        Set(ByVal value As String)
            UrlTextBox.Text = value
        End Set
    End Property

#End Region

#Region " ISPUseCurrentCredentialInput "

    Public Property UseCurrentUserContext() As Boolean Implements ISDMSUseCurrentUserContextInput.UseCurrentUserContext
        Get
            Dim currentUserName As String = String.Concat( _
            Environment.UserDomainName, SpecialCharacters.Backslash, Environment.UserName)
            ' The current context counts only while the password is untouched. Editing the
            ' password after a matching name turns this result False.
            If (String.Compare(currentUserName, ProfileList.Text, StringComparison.InvariantCultureIgnoreCase) = 0 AndAlso _
                String.Compare(CStr(PasswordTextBox.Tag), PASSWORD_TOKEN, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                PasswordTextBox.Text = PASSWORD_MASK
                ' The token is set after the mask for the same TextChanged reason as in profile
                ' selection. In the False branch, clearing the text removes the token through
                ' TextChanged.
                PasswordTextBox.Tag = PASSWORD_TOKEN
            Else
                PasswordTextBox.Text = String.Empty
            End If
        End Set
    End Property

#End Region

#End Region

#Region " Methods "

    Public WriteOnly Property DialogBannerText() As String Implements ISDMSDialogBannerText.DialogBannerText
        Set(ByVal value As String)
            BannerLabel.Text = value
        End Set
    End Property

    Public Sub DialogSettings(ByVal className As String, ByVal implementationName As String, ByVal defaultUrl As String, ByVal integrationName As String, ByVal isDotNetComponent As Boolean) Implements ISDMSDialogUrlSetting.DialogSettings
        Dim infoText As String = String.Empty
        If String.IsNullOrWhiteSpace(integrationName) Then
            infoText = DefaultIntegrationInfoText()
        Else
            infoText = String.Format(IntegrationInfoFormat, integrationName)
        End If
        ' A blank className selects the default title and banner. Otherwise the title gets the
        ' class name, and the banner format depends on whether the component is a .NET one.
        If String.IsNullOrWhiteSpace(className) Then
            Me.Text = DefaultDialogTitle()
            BannerLabel.Text = DefaultBannerText()
        ElseIf isDotNetComponent Then
            Me.Text = String.Concat(DialogTitlePrefix(), className)
            BannerLabel.Text = String.Format(DotNetComponentBannerFormat, className)
        Else
            Me.Text = String.Concat(DialogTitlePrefix(), className)
            BannerLabel.Text = String.Format(ComponentBannerFormat, className)
        End If
        ' The URL panel is shown only when both defaultUrl and className are non-blank. For
        ' example, className "Orders" with a blank URL hides the panel and empties the box, so Url
        ' then returns an empty string.
        If String.IsNullOrWhiteSpace(defaultUrl) OrElse String.IsNullOrWhiteSpace(className) Then
            UrlPanel.Visible = False
            UrlTextBox.Text = String.Empty
        Else
            UrlPanel.Visible = True
            UrlTextBox.Text = defaultUrl
        End If
    End Sub

#End Region

#Region " ISPAuthenticationModeInput "
    Public Property AuthenticationMode() As SPAuthenticationMode Implements ISPAuthenticationModeInput.AuthenticationMode
        Get
            ' Combo positions 0 to 2 map to NTLM, Forms and WebSso. No selection (-1) or any other
            ' index yields None.
            Select Case AuthenticationCombo.SelectedIndex
                Case 0 : Return SPAuthenticationMode.Ntlm
                Case 1 : Return SPAuthenticationMode.Forms
                Case 2 : Return SPAuthenticationMode.WebSso
                Case Else : Return SPAuthenticationMode.None
            End Select
        End Get
        Set(ByVal value As SPAuthenticationMode)
            ' None, or any unlisted mode, leaves the combo's current selection unchanged.
            Select Case value
                Case SPAuthenticationMode.Ntlm
                    AuthenticationCombo.SelectedIndex = 0
                Case SPAuthenticationMode.Forms
                    AuthenticationCombo.SelectedIndex = 1
                Case SPAuthenticationMode.WebSso
                    AuthenticationCombo.SelectedIndex = 2
            End Select
        End Set
    End Property

#End Region

#Region " ISPCredentialStorageOptionInput "

    Public Property StoreCurrentUserCredential() As Boolean Implements ISPCredentialStorageOptionInput.StoreCurrentUserCredential
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            storeCurrentUserCredentialValue = value
        End Set
    End Property

#End Region

#Region " ISPEditCredentialInput "
    Public Property CredentialChanged() As Boolean Implements ISPEditCredentialInput.CredentialChanged
        Get
            Return credentialChangedValue
        End Get
        Set(ByVal value As Boolean)
            credentialChangedValue = value
        End Set
    End Property

#End Region

#End Region

    Private Sub ProfileList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles ProfileList.KeyDown
        ' Closing the drop-down on every key press means typing edits the text instead of browsing
        ' the list.
        ProfileList.DroppedDown = False
    End Sub
End Class
End Namespace
