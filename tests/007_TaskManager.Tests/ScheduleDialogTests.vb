Imports QuanoVex

Public Class ScheduleDialogTests
    Inherits DialogTest

    ' J007-3: OK registers the weekly schedule with the task scheduler and writes the schedule details file.
    <Fact>
    Public Sub OkSavesTheWeeklySchedule()
        Dim taskFolder = Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "Import A")
        Directory.CreateDirectory(taskFolder)
        Using dialog As New Global.TaskManager.CreateScheduleTaskDialog("Import A", "Import")
            Field(Of ComboBox)(dialog, "cmbScheduledTask").SelectedIndex = 1
            Field(Of NumericUpDown)(dialog, "nudWeek").Value = 2
            Field(Of CheckBox)(dialog, "chkFri").Checked = True
            dialog.ScheduleSettings.UserName = Field(Of TextBox)(dialog, "txtRunAs").Text
            dialog.ScheduleSettings.Password = "secret"
            Click(dialog, "cmdOK_Click")
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using

        Dim saved = New ScheduleTaskSettings().LoadScheduleSettings("Import A")
        Dim trigger = Assert.Single(saved.Triggers)
        Assert.Equal(ScheduleTaskRunType.RunWeekly, trigger.ScheduleRunType)
        Assert.Equal(2, trigger.WeeksInterval)
        Assert.Contains("Monday", trigger.SelectedWeekDays)
        Assert.Contains("Friday", trigger.SelectedWeekDays)
        Assert.EndsWith("""Import A""", Assert.Single(saved.Actions).ScheduleTaskRunnerArguments)
        Assert.True(File.Exists(Path.Combine(taskFolder, "ScheduleDetails.xml")))
    End Sub

End Class
