Imports System.Reflection
Imports System.Windows.Forms

' Both dialogs are Windows Forms; Mono's text layout is not safe across test threads, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SharePointLoginDialogTests

    ' OK with a user name, password and sign-in mode stores the profile and closes with OK.
    <Fact>
    Public Sub OkStoresTheTypedAccount()
        ProfileManagerBase.ProfilesFilePath = Path.Combine(Path.GetTempPath(), "profiles-" & Guid.NewGuid().ToString("N") & ".xml")

        Using dialog As New SharePointLogin.SharePointLoginDialog()
            dialog.Show()
            dialog.ProfileList.Text = "CONTOSO\ann"
            dialog.PasswordTextBox.Text = "secret"
            dialog.AuthenticationMode = SPAuthenticationMode.WebSso
            GetType(SharePointLogin.SharePointLoginDialog).GetMethod("OKButton_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, {dialog, EventArgs.Empty})

            Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Assert.Equal(SPAuthenticationMode.WebSso, dialog.AuthenticationMode)
        End Using
        Assert.True(ProfileManagerBase.IsProfileExists("CONTOSO\ann"))
        Assert.Equal("secret", ProfileManagerBase.GetNetworkCredential("CONTOSO\ann").Password)
    End Sub

    Private Shared Sub ClickOk(dialog As SharePointLogin.SharePointLoginDialog)
        GetType(SharePointLogin.SharePointLoginDialog).GetMethod("OKButton_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, {dialog, EventArgs.Empty})
    End Sub

    ' A missing user name, a name ending in a separator, or a missing password is refused with a
    ' message: the dialog stays open and nothing is stored.
    <Theory>
    <InlineData("", "secret")>
    <InlineData("CONTOSO\", "secret")>
    <InlineData("CONTOSO\ann", "")>
    Public Sub BadLoginIsRefused(user As String, password As String)
        ProfileManagerBase.ProfilesFilePath = Path.Combine(Path.GetTempPath(), "profiles-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim shown = 0
        Using dialog As New SharePointLogin.SharePointLoginDialog(), timer As New Timer With {.Interval = 100}
            dialog.Show()
            dialog.ProfileList.Text = user
            dialog.PasswordTextBox.Text = password
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                           shown += 1
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            ClickOk(dialog)
            Assert.NotEqual(DialogResult.OK, dialog.DialogResult)
        End Using
        Assert.Equal(1, shown)
        Assert.Empty(ProfileManagerBase.GetProfiles(False))
    End Sub

    ' A picked profile shows its password masked and keeps it on OK; a retyped password replaces it.
    <Theory>
    <InlineData(Nothing, "secret")>
    <InlineData("changed", "changed")>
    Public Sub PickedProfileKeepsOrReplacesItsPassword(typed As String, stored As String)
        ProfileManagerBase.ProfilesFilePath = Path.Combine(Path.GetTempPath(), "profiles-" & Guid.NewGuid().ToString("N") & ".xml")
        ProfileManagerBase.AddProfile("CONTOSO\ann", "secret")

        Using dialog As New SharePointLogin.SharePointLoginDialog()
            dialog.Show()
            dialog.ProfileList.SelectedIndex = dialog.ProfileList.FindStringExact("CONTOSO\ann")
            If typed IsNot Nothing Then dialog.PasswordTextBox.Text = typed
            ClickOk(dialog)
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
        Assert.Equal(stored, ProfileManagerBase.GetNetworkCredential("CONTOSO\ann").Password)
    End Sub

    ' OK with the current user's context and no stored profile keeps no profile with the mask as password.
    <Fact>
    Public Sub CurrentUserContextStoresNoMask()
        ProfileManagerBase.ProfilesFilePath = Path.Combine(Path.GetTempPath(), "profiles-" & Guid.NewGuid().ToString("N") & ".xml")

        Using dialog As New SharePointLogin.SharePointLoginDialog()
            dialog.Show()
            dialog.ProfileList.Text = "CONTOSO\bob"
            dialog.UseCurrentUserContext = True
            ClickOk(dialog)
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
        Assert.False(ProfileManagerBase.IsProfileExists("CONTOSO\bob"))
    End Sub

End Class
