Public Class AboutDialogTests
    Inherits DialogTest

    ' With no licence, as the refusing licence library leaves the product, About says so
    ' and shows the program's data folder.
    <Fact>
    Public Sub AboutShowsNoLicenceAndTheDataFolder()
        Dim aboutType = GetType(Global.TaskManager.Dialogs.CopyTaskDialog).Assembly.GetType("TaskManager.Dialogs.AboutDialog")
        Using dialog = CType(Activator.CreateInstance(aboutType, True), Form)
            Assert.StartsWith("No license installed!", Field(Of RichTextBox)(dialog, "txtLicenseInfo").Text)
            Assert.Equal(Pelvera.DMS.TaskManager.CommonAppDataPath, Field(Of TextBox)(dialog, "ProgramDataTextBox").Text)
        End Using
    End Sub
End Class
