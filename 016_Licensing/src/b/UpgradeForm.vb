Namespace b

    ''' <summary>
    ''' The register/upgrade dialog of LicenseManager.ShowRegisterDialog: tells the version on
    ''' offer and opens the registration form.
    ''' </summary>
    Public Class UpgradeForm
        Inherits Form

        Private ReadOnly manager As LicenseManager
        Private ReadOnly messageLabel As New Label()
        Private ReadOnly registerButton As New Button()
        Private ReadOnly closeButton As New Button()

        Public Sub New(ByVal owner As LicenseManager, ByVal isUpdateVersion As Boolean, ByVal newBuildId As Object, ByVal upgradeVersion As String, ByVal dataFilePath As String,
                       ByVal oldAppDataPath As String, ByVal newAppDataPath As String, ByVal canUpgradeAccount As Boolean,
                       ByVal appDataDirChanged As LicenseManager.AppDataPathChangedHandler, ByVal licenseActivated As LicenseManager.LicenseActivatedHandler,
                       ByVal upgradeModule As LicenseManager.UpgradeAvailableHandler, ByVal dataFolderPath As Short)
            manager = owner
            Text = ActivationModule.ApplicationTitle
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(360, 100)
            messageLabel.SetBounds(12, 12, 336, 40)
            messageLabel.Text = If(isUpdateVersion, upgradeVersion & " " & CStr(newBuildId), String.Empty)
            registerButton.SetBounds(192, 65, 75, 23)
            registerButton.Text = "&Register..."
            closeButton.SetBounds(273, 65, 75, 23)
            closeButton.Text = "&Close"
            closeButton.DialogResult = DialogResult.Cancel
            CancelButton = closeButton
            AddHandler registerButton.Click, AddressOf registerButton_Click
            Controls.AddRange(New Control() {messageLabel, registerButton, closeButton})
        End Sub

        Private Sub registerButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            manager.ShowRegistrationForm()
            If manager.IsLicensed Then DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
