Public Class ServerConnectionDialogTests

    ' J010-1: a stored profile picked in the server connection dialog gives its stored account.
    <Fact>
    Public Sub PickedProfileGivesItsStoredCredential()
        ProfileManagerBase.ProfilesFilePath = Path.Combine(Path.GetTempPath(), "profiles-" & Guid.NewGuid().ToString("N") & ".xml")
        ProfileManagerBase.AddProfile("CONTOSO\migrator", "secret")

        Using dialog As New b.bvRbTZ()
            dialog.Show()
            dialog.ProfileList.SelectedIndex = dialog.ProfileList.FindStringExact("CONTOSO\migrator")

            Assert.Equal("CONTOSO\migrator", dialog.ProfileName)
            Dim credential = CType(dialog.NetConnectivity, NetworkCredential)
            Assert.Equal("migrator", credential.UserName)
            Assert.Equal("CONTOSO", credential.Domain)
            Assert.Equal("secret", credential.Password)
        End Using
    End Sub

End Class
