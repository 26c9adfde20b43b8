Imports System.Reflection
Imports System.Windows.Forms

' Both dialogs are Windows Forms; Mono's text layout is not safe across test threads, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SharePointLoginDialogTests

    ' J010-2: OK with a user name, password and sign-in mode stores the profile and closes with OK.
    <Fact>
    Public Sub OkStoresTheTypedAccount()
        ProfileManagerBase.ProfilesFilePath = Path.Combine(Path.GetTempPath(), "profiles-" & Guid.NewGuid().ToString("N") & ".xml")

        Using dialog As New d.SharePointLoginDialog()
            dialog.Show()
            dialog.ProfileList.Text = "CONTOSO\ann"
            dialog.PasswordTextBox.Text = "secret"
            dialog.AuthenticationMode = SPAuthenticationMode.WebSso
            GetType(d.SharePointLoginDialog).GetMethod("OKButton_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, {dialog, EventArgs.Empty})

            Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Assert.Equal(SPAuthenticationMode.WebSso, dialog.AuthenticationMode)
        End Using
        Assert.True(ProfileManagerBase.IsProfileExists("CONTOSO\ann"))
        Assert.Equal("secret", ProfileManagerBase.GetNetworkCredential("CONTOSO\ann").Password)
    End Sub

End Class
