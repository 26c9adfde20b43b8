Public Class ServerConnectionDialogTests

    ' A stored profile picked in the server connection dialog gives its stored account.
    <Fact>
    Public Sub PickedProfileGivesItsStoredCredential()
        ProfileManagerBase.ProfilesFilePath = Path.Combine(Path.GetTempPath(), "profiles-" & Guid.NewGuid().ToString("N") & ".xml")
        ProfileManagerBase.AddProfile("CONTOSO\migrator", "secret")

        Using dialog As New ServerConnection.ServerConnectionDialog()
            dialog.Show()
            dialog.ProfileList.SelectedIndex = dialog.ProfileList.FindStringExact("CONTOSO\migrator")

            Assert.Equal("CONTOSO\migrator", dialog.ProfileName)
            Dim credential = CType(dialog.NetConnectivity, NetworkCredential)
            Assert.Equal("migrator", credential.UserName)
            Assert.Equal("CONTOSO", credential.Domain)
            Assert.Equal("secret", credential.Password)
        End Using
    End Sub

    ' Each position of the dialog's sign-in list gives the mode it names, and a given mode
    ' selects its own entry.
    <Fact>
    Public Sub EachAuthenticationChoiceGivesTheModeItNames()
        Using dialog As New ServerConnection.ServerConnectionDialog()
            dialog.AuthenticationCombobox.SelectedItem = "AnonymousAuthentication"
            Assert.Equal(Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.None, dialog.Authmode)
            dialog.AuthenticationCombobox.SelectedItem = "Windows Authentication"
            Assert.Equal(Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Windows, dialog.Authmode)

            dialog.Authmode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.None
            Assert.Equal("AnonymousAuthentication", CStr(dialog.AuthenticationCombobox.SelectedItem))
        End Using
    End Sub

End Class
