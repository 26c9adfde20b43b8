Public Class CopyTaskDialogTests
    Inherits DialogTest

    ' J007-4: OK copies the task's settings under the new name, and the files of its folder.
    <Fact>
    Public Sub OkCopiesTheTask()
        Dim source As New Pelvera.Dockit.Importing.Model.TaskSettings("Shares A", "Dockit.Import")
        source.Site.URL = "http://127.0.0.1:8080/sites/docs"
        source.Save(False)
        Dim sourceFolder = Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "Shares A")
        Directory.CreateDirectory(sourceFolder)
        File.WriteAllText(Path.Combine(sourceFolder, "report.csv"), "a,b")

        Using dialog As New Global.TaskManager.Dialogs.CopyTaskDialog("Shares A", "Dockit.Import")
            Field(Of TextBox)(dialog, "txtDestinationName").Text = "Shares B"
            Click(dialog, "cmdOK_Click")
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using

        Assert.True(Pelvera.DMS.TaskManager.IsTaskExists("Shares B"))
        Dim copy As New Pelvera.Dockit.Importing.Model.TaskSettings("Shares B", String.Empty)
        Assert.Equal("Dockit.Import", copy.TaskType)
        Assert.Equal("Shares A", copy.SourceTaskName)
        Assert.Equal("http://127.0.0.1:8080/sites/docs", copy.Site.URL)
        Assert.True(File.Exists(Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "Shares B", "report.csv")))
    End Sub
End Class
