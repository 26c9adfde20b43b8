' Collects a connection profile (an account name), a password and an authentication mode, and
' turns them into an ICredentials for server requests. The password box's Tag records whether the
' box still holds the placeholder for a saved password (Constants.StoredPasswordTag). The profile
' list and password handlers keep that Tag in step: choosing a listed profile sets it, and any
' edit clears it. NetConnectivity reads the Tag to choose among the default Windows credentials, a
' saved profile credential, or one built from the typed password. Profiles come from
' ProfileManagerBase on first show and after browsing, and OK closes the dialog only once
' ValidateProfile passes.
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DMS

Namespace ServerConnection
Public Class ServerConnectionDialog

    Public Property Password As Boolean
        Get
            Dim currUserNameandDomain As String

            currUserNameandDomain = Environment.UserDomainName & Constants.Backslash & Environment.UserName

            ' True only when the profile is the signed-in Windows account (domain, Constants.Backslash,
            ' user name) and the password box still holds the untouched placeholder.
            If String.Compare(currUserNameandDomain, ProfileName, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                If String.Compare(txtPassword.Tag, Constants.StoredPasswordTag, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                txtPassword.Text = My.Resources.vd_msgPT
                ' The Tag is assigned after the Text because the text change runs
                ' txtPassword_TextChanged, which empties the Tag.
                txtPassword.Tag = Constants.StoredPasswordTag
            Else
                ' Emptying the text also empties the Tag through txtPassword_TextChanged, so the
                ' getter then reports False.
                txtPassword.Text = String.Empty
            End If
        End Set
    End Property

    Public Property ProfileName As String
        Get
            Return ProfileList.Text.Trim
        End Get
        Set(ByVal value As String)
            ProfileList.Text = value
        End Set
    End Property

    Public ReadOnly Property NetConnectivity As ICredentials
        Get
            If Password Then
                Return CredentialCache.DefaultCredentials
            Else
                Dim userName As String = String.Empty
                Dim domainName As String = String.Empty

                Dim passwordText = txtPassword.Text
                ' The box still shows the placeholder, so ProfileManagerBase supplies the
                ' credential saved for the profile instead of using the placeholder text as a
                ' password.
                If (String.Compare(txtPassword.Tag, Constants.StoredPasswordTag, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                    Return ProfileManagerBase.GetNetworkCredential(ProfileList.Text)
                Else
                    ' The profile text is split into user and domain and paired with the typed
                    ' password. If the split fails, the failure is logged and the default
                    ' credentials are returned instead.
                    If (ProfileManagerBase.GetUserAndDomainName(ProfileList.Text, userName, domainName) = True) Then
                        Return New NetworkCredential(userName, passwordText, domainName)
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ServerConnectionDialog", My.Resources.vd_problemdecryptingpassword, My.Resources.vd_pleaseReEnterPass)
                        Return CredentialCache.DefaultCredentials
                    End If
                End If
            End If
        End Get
    End Property


    ' The mode each position of the list names: anonymous sign-in sends no account (None); basic
    ' and Windows authentication both send the account with each request (Windows).
    Private Shared ReadOnly ListModes() As SPAuthenticationMode = {SPAuthenticationMode.None, SPAuthenticationMode.Windows, SPAuthenticationMode.Windows}

    Public Property Authmode As SPAuthenticationMode
        Get

            ' With nothing selected this yields -1.
            Return If(AuthenticationCombobox.SelectedIndex < 0, CType(-1, SPAuthenticationMode), ListModes(AuthenticationCombobox.SelectedIndex))
        End Get
        Set(ByVal value As SPAuthenticationMode)
            ' Windows selects "Windows Authentication"; a mode the list does not name selects nothing.
            AuthenticationCombobox.SelectedIndex = Array.LastIndexOf(ListModes, value)
        End Set
    End Property

    Private Sub ProfileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click

        Dim newProfileDialog As New ProfileManagerDialog
        Dim selectedProfile As String

        ' On OK the profile chosen in the manager is used. Otherwise the current name is kept,
        ' captured here so it survives the list reload below.
        If (newProfileDialog.ShowDialog(Me) = DialogResult.OK) Then
            selectedProfile = newProfileDialog.UserName
        Else
            selectedProfile = ProfileList.Text
        End If
        newProfileDialog.Dispose()

        ' The list is reloaded because profiles may have been added or removed in the manager
        ' dialog.
        RefreshProfileList()

        SelectProfile(ProfileList, selectedProfile)
    End Sub

    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If (ValidateProfile()) Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub MyBase_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The Static flag belongs to this dialog instance, so the list loads and the password is
        ' set up on the first Shown event only.
        Static preLoaded As Boolean = False

        Refresh()

        If (Not preLoaded) Then

            RefreshProfileList()

            preLoaded = True

            Dim currUserNameandDomain As String
            currUserNameandDomain = Environment.UserDomainName & Constants.Backslash & Environment.UserName

            ' The signed-in account, or no profile at all, gets the placeholder. The password is
            ' then not retyped, because NetConnectivity sends the default credentials.
            If String.Compare(currUserNameandDomain, ProfileName, StringComparison.InvariantCultureIgnoreCase) = 0 Or String.IsNullOrEmpty(ProfileName) Then
                Password = True
            Else
                Password = False

                ' A saved profile is selected and shown with the placeholder so that its stored
                ' credential is used. An unknown name stays as typed text, and focus moves to the
                ' password box for entry.
                If (ProfileManagerBase.IsProfileExists(ProfileList.Text)) Then
                    SelectProfile(ProfileList, ProfileName)
                    txtPassword.Text = My.Resources.vd_msgPT
                    txtPassword.Tag = Constants.StoredPasswordTag
                Else
                    ProfileList.Text = ProfileName
                    txtPassword.Focus()
                End If
            End If

        End If
    End Sub

    Private Function ValidateProfile() As Boolean
        Dim valid As Boolean

        Dim validatingProfile = ProfileList.Text.Trim()
        If String.IsNullOrEmpty(validatingProfile) Then
            MessageBox.Show(My.Resources.vd_pleaseSelectSrvr, "Dockit: Server connection details", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf (validatingProfile.StartsWith(Constants.Backslash) Or validatingProfile.EndsWith(Constants.Backslash) Or validatingProfile.StartsWith(Constants.At) Or validatingProfile.EndsWith(Constants.At)) Then
            MessageBox.Show(My.Resources.vd_msgPW, My.Resources.vd_msgPX, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            valid = True
        End If

        Return valid
    End Function

    Private Sub SelectProfile(ByVal ProfileList As ComboBox, ByVal profile As String)
        Try
            ' FindStringExact gives -1 when no item matches, and setting that index clears the
            ' selection. The count check skips an empty list.
            Dim index = ProfileList.FindStringExact(profile)
            If ProfileList.Items.Count > 0 Then
                ProfileList.SelectedIndex = index
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.vd_UIComText, My.Resources.vd_initializingproilefailed, ex.Message)
        End Try
    End Sub

    Private Sub RefreshProfileList()
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(False))
    End Sub

    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        ' Typing a profile name empties the password and, through TextChanged, its Tag. A typed
        ' profile therefore needs a typed password.
        txtPassword.Text = ""
    End Sub

    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        SelectProfile(ProfileList, ProfileList.Text)
        ' Picking a listed profile marks the box as holding the saved password. The Tag again
        ' follows the Text so the TextChanged handler cannot wipe it.
        txtPassword.Text = My.Resources.vd_msgPT
        txtPassword.Tag = Constants.StoredPasswordTag
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        txtPassword.Text = ""
    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        ' Every text change clears the marker, including changes made in code, so code that sets
        ' the placeholder must set the Tag afterwards.
        txtPassword.Tag = ""
    End Sub

    Public Sub New(Optional ByVal append As Boolean = False)

        InitializeComponent()

        ' With the optional flag set, the title and banner take alternative resource texts.
        ' Otherwise the designer texts stay.
        If append Then

            Me.Text = My.Resources.IrZIY

            BannerLabel.Text = My.Resources.TERhX

        End If

    End Sub

End Class
End Namespace
