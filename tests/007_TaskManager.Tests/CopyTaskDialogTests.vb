Public Class CopyTaskDialogTests
    Inherits DialogTest

    ' OK copies the task's settings under the new name, and the files of its folder.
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

    ' A source task that is no longer there is not reported as copied.
    <Fact>
    Public Sub CopyOfAMissingTaskIsNotShownAsDone()
        Using dialog As New Global.TaskManager.Dialogs.CopyTaskDialog("Shares A", "Dockit.Import")
            Field(Of TextBox)(dialog, "txtDestinationName").Text = "Shares B"
            Click(dialog, "cmdOK_Click")
            Assert.NotEqual(DialogResult.OK, dialog.DialogResult)
        End Using
        Assert.False(Pelvera.DMS.TaskManager.IsTaskExists("Shares B"))
    End Sub

    ' The copy of a scheduled task is scheduled to run the copy, not its source.
    <Fact>
    Public Sub CopyOfAScheduledTaskRunsTheCopy()
        Call New Pelvera.Dockit.Importing.Model.TaskSettings("Shares A", "Dockit.Import").Save(False)
        Using schedule As New Global.TaskManager.CreateScheduleTaskDialog("Shares A", "Dockit.Import")
            schedule.Show()
            ClickScheduleOk(schedule, "secret")
            Assert.Equal(DialogResult.OK, schedule.DialogResult)
        End Using

        Using dialog As New Global.TaskManager.Dialogs.CopyTaskDialog("Shares A", "Dockit.Import")
            Field(Of TextBox)(dialog, "txtDestinationName").Text = "Shares B"
            Field(Of TextBox)(dialog, "txtPassword").Text = "secret"
            Click(dialog, "cmdOK_Click")
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using

        Dim copied = New QuanoVex.ScheduleTaskSettings().LoadScheduleSettings("Shares B")
        Assert.Equal("""Shares B""", Assert.Single(copied.Actions).ScheduleTaskRunnerArguments)
        Assert.Equal("""Shares A""", Assert.Single(New QuanoVex.ScheduleTaskSettings().LoadScheduleSettings("Shares A").Actions).ScheduleTaskRunnerArguments)
    End Sub

    ' A copy is refused for an empty name, the source's own name in any case, a
    ' name that leaves the tasks folder, a task that exists, or a scheduled source with no password.
    <Theory>
    <InlineData("", False)>
    <InlineData("shares a", False)>
    <InlineData("a..b", False)>
    <InlineData("Existing", False)>
    <InlineData("Shares B", True)>
    Public Sub BadCopyIsRefused(name As String, scheduled As Boolean)
        Call New Pelvera.Dockit.Importing.Model.TaskSettings("Shares A", "Dockit.Import").Save(False)
        Call New Pelvera.Dockit.Importing.Model.TaskSettings("Existing", "Dockit.Import").Save(False)
        If scheduled Then
            Dim schedule As New QuanoVex.ScheduleTaskSettings With {.ScheduleTaskName = "Shares A", .UserName = "tester", .RunOnlyWhenUserIsLoggedOn = True, .EnableSchedule = True,
                .Triggers = New List(Of QuanoVex.ScheduleTrigger), .Actions = New List(Of QuanoVex.ScheduleTaskAction)}
            Assert.True(schedule.SaveSettings(""))
        End If

        Using dialog As New Global.TaskManager.Dialogs.CopyTaskDialog("Shares A", "Dockit.Import")
            dialog.Show()
            Field(Of TextBox)(dialog, "txtDestinationName").Text = name
            DismissingMessages(Sub() Click(dialog, "cmdOK_Click"))
            Assert.NotEqual(DialogResult.OK, dialog.DialogResult)
        End Using
        Assert.False(Pelvera.DMS.TaskManager.IsTaskExists("Shares B"))
    End Sub

    ' A source whose schedule is turned off is copied without the run-as account and password,
    ' whose boxes stay disabled.
    <Fact>
    Public Sub CopyOfAnUnscheduledSourceNeedsNoAccount()
        Call New Pelvera.Dockit.Importing.Model.TaskSettings("Shares A", "Dockit.Import").Save(False)
        Dim schedule As New QuanoVex.ScheduleTaskSettings With {.ScheduleTaskName = "Shares A", .UserName = "tester", .RunOnlyWhenUserIsLoggedOn = True,
            .Triggers = New List(Of QuanoVex.ScheduleTrigger), .Actions = New List(Of QuanoVex.ScheduleTaskAction)}
        Assert.True(schedule.SaveSettings(""))

        Using dialog As New Global.TaskManager.Dialogs.CopyTaskDialog("Shares A", "Dockit.Import")
            dialog.Show()
            Field(Of TextBox)(dialog, "txtDestinationName").Text = "Shares B"
            DismissingMessages(Sub() Click(dialog, "cmdOK_Click"))
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
        Assert.True(Pelvera.DMS.TaskManager.IsTaskExists("Shares B"))
    End Sub
End Class
