Imports Pelvera.DMS

Public Class ProfileDialogTests
    Inherits DialogTest

    ' A profile added through the profile dialog is listed by the profile manager, whose
    ' OK hands back the chosen name, and the SharePoint load dialog signs in with its account.
    <Fact>
    Public Sub AddedProfileIsListedAndChosen()
        ProfileManagerBase.ProfilesFilePath = Path.Combine(Folder, "Profiles.xml")
        Using dialog As New Global.TaskManager.Dialogs.ProfileDialog()
            Field(Of TextBox)(dialog, "txtUserName").Text = "CONTOSO\ann"
            Field(Of TextBox)(dialog, "txtPassword").Text = "secret"
            Field(Of TextBox)(dialog, "txtConfirmPassword").Text = "secret"
            Click(dialog, "cmdOK_Click")
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
        Assert.Equal("secret", ProfileManagerBase.GetNetworkCredential("CONTOSO\ann").Password)

        Using manager As New Global.TaskManager.Dialogs.ProfileManagerDialog()
            manager.Show()
            Dim list = Field(Of ListBox)(manager, "ProfileList")
            Assert.Equal({"CONTOSO\ann"}, list.Items.Cast(Of String)())
            list.SelectedIndex = 0
            Click(manager, "cmdOK_Click")
            Assert.Equal("CONTOSO\ann", manager.UserName)
            manager.Close()
        End Using

        Using load As New Global.TaskManager.Dialogs.LoadFromSPDialog()
            load.Show()
            Field(Of ComboBox)(load, "ProfileList").SelectedItem = "CONTOSO\ann"
            Field(Of TextBox)(load, "SharePointURLTextBox").Text = " http://localhost/sites/docs "
            Click(load, "cmdOK_Click")
            Assert.Equal("http://localhost/sites/docs", load.URL)
            Dim credential = CType(load.Credentials, Net.NetworkCredential)
            Assert.Equal({"CONTOSO", "ann", "secret"}, {credential.Domain, credential.UserName, credential.Password})
            load.Close()
        End Using
    End Sub
End Class
