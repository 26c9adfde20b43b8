Imports QuanoVex

Public Class ScheduleDialogTests
    Inherits DialogTest

    ' OK asks for the run-as account's password and registers the weekly schedule with the
    ' task scheduler, writing the schedule details file whole.
    <Fact>
    Public Sub OkSavesTheWeeklySchedule()
        Dim taskFolder = Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "Import A")
        Directory.CreateDirectory(taskFolder)
        Using dialog As New Global.TaskManager.CreateScheduleTaskDialog("Import A", "Import")
            dialog.Show()
            Field(Of ComboBox)(dialog, "cmbScheduledTask").SelectedIndex = 1
            Field(Of NumericUpDown)(dialog, "nudWeek").Value = 2
            Field(Of CheckBox)(dialog, "chkFri").Checked = True
            ClickScheduleOk(dialog, "secret")
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Assert.Equal("secret", dialog.ScheduleSettings.Password)
        End Using

        Dim saved = New ScheduleTaskSettings().LoadScheduleSettings("Import A")
        Dim trigger = Assert.Single(saved.Triggers)
        Assert.Equal(ScheduleTaskRunType.RunWeekly, trigger.ScheduleRunType)
        Assert.Equal(2, trigger.WeeksInterval)
        Assert.Contains("Monday", trigger.SelectedWeekDays)
        Assert.Contains("Friday", trigger.SelectedWeekDays)
        Assert.EndsWith("""Import A""", Assert.Single(saved.Actions).ScheduleTaskRunnerArguments)
        Using details = File.OpenRead(Path.Combine(taskFolder, "ScheduleDetails.xml"))
            Dim written = CType(New Xml.Serialization.XmlSerializer(GetType(ScheduleTaskSettings)).Deserialize(details), ScheduleTaskSettings)
            Assert.Equal("MONDAY|FRIDAY", Assert.Single(written.Triggers).SelectedWeekDays)
        End Using
    End Sub

    Private Shared Function OpenDialog() As Global.TaskManager.CreateScheduleTaskDialog
        Directory.CreateDirectory(Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "Import A"))
        Dim dialog As New Global.TaskManager.CreateScheduleTaskDialog("Import A", "Import")
        dialog.Show()
        Return dialog
    End Function

    ' A saved schedule reopens on its own kind: kinds up to monthly by their number, later ones one
    ' place lower, as both monthly kinds share one entry.
    <Theory>
    <InlineData(1)>
    <InlineData(3)>
    <InlineData(5)>
    Public Sub ReopenedScheduleShowsItsKind(index As Integer)
        Using dialog = OpenDialog()
            Field(Of ComboBox)(dialog, "cmbScheduledTask").SelectedIndex = index
            Field(Of CheckBox)(dialog, "chkFri").Checked = True
            ClickScheduleOk(dialog, "secret")
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using

        Using dialog As New Global.TaskManager.CreateScheduleTaskDialog("Import A", "Import")
            dialog.Show()
            Application.DoEvents()
            Assert.Equal(index, Field(Of ComboBox)(dialog, "cmbScheduledTask").SelectedIndex)
        End Using
    End Sub

    ' A monthly schedule by day of month is kept only when the day falls in one of the months the
    ' task's schedule runs in.
    <Theory>
    <InlineData("JANUARY|MARCH", True)>
    <InlineData("FEBRUARY|APRIL", False)>
    Public Sub MonthlyDayMustFallInAScheduledMonth(months As String, kept As Boolean)
        Dim monthly As New ScheduleTrigger With {.ScheduleRunType = ScheduleTaskRunType.RunMonthly, .EnableSchedule = True,
            .SelectedMonths = months, .DaysOfMonth = "1", .StartDateTime = DateTime.Now}
        Dim schedule As New ScheduleTaskSettings With {.ScheduleTaskName = "Import A", .UserName = "tester", .RunOnlyWhenUserIsLoggedOn = True, .EnableSchedule = True,
            .Triggers = New List(Of ScheduleTrigger) From {monthly}, .Actions = New List(Of ScheduleTaskAction)}
        Assert.True(schedule.SaveSettings(""))

        Using dialog = OpenDialog()
            Field(Of NumericUpDown)(dialog, "nudMonthDay").Value = 31
            ClickScheduleOk(dialog, "secret")
            Assert.Equal(kept, dialog.DialogResult = DialogResult.OK)
        End Using
        Assert.Equal(If(kept, "31", "1"), Assert.Single(New ScheduleTaskSettings().LoadScheduleSettings("Import A").Triggers).DaysOfMonth.Trim())
    End Sub

    ' A stored schedule with no trigger is saved with the one the dialog builds.
    <Fact>
    Public Sub ScheduleWithoutTriggerGetsTheChosenOne()
        Dim schedule As New ScheduleTaskSettings With {.ScheduleTaskName = "Import A", .UserName = "tester", .RunOnlyWhenUserIsLoggedOn = True, .EnableSchedule = True,
            .Triggers = New List(Of ScheduleTrigger), .Actions = New List(Of ScheduleTaskAction)}
        Assert.True(schedule.SaveSettings(""))

        Using dialog = OpenDialog()
            ClickScheduleOk(dialog, "secret")
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
        Assert.Equal(ScheduleTaskRunType.RunDaily, Assert.Single(New ScheduleTaskSettings().LoadScheduleSettings("Import A").Triggers).ScheduleRunType)
    End Sub

    ' A weekly schedule with no day chosen is refused and nothing is registered.
    <Fact>
    Public Sub WeeklyScheduleWithoutDaysIsRefused()
        Using dialog = OpenDialog()
            Field(Of ComboBox)(dialog, "cmbScheduledTask").SelectedIndex = 1
            For Each day In {"chkMon", "chkTue", "chkWed", "chkThu", "chkFri", "chkSat", "chkSun"}
                Field(Of CheckBox)(dialog, day).Checked = False
            Next
            DismissingMessages(Sub() Click(dialog, "cmdOK_Click"))
            Assert.NotEqual(DialogResult.OK, dialog.DialogResult)
        End Using
        Assert.False(New ScheduleTaskSettings().IsTaskExists("Import A"))
    End Sub

End Class
