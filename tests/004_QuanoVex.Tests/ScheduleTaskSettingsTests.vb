Imports System.IO
Imports System.Threading

<Collection("TaskScheduler folder")>
Public Class ScheduleTaskSettingsTests
    Inherits SchedulerFolderTest

    Private Shared Function NewSettings(name As String, command As String, arguments As String, trigger As ScheduleTrigger) As ScheduleTaskSettings
        Dim settings As New ScheduleTaskSettings With {.ScheduleTaskName = name, .ScheduleTaskDescription = "nightly import", .Author = "tester",
            .UserName = "tester", .EnableSchedule = True, .RunOnlyWhenUserIsLoggedOn = True}
        settings.Triggers = New List(Of ScheduleTrigger) From {trigger}
        settings.Actions = New List(Of ScheduleTaskAction) From {New ScheduleTaskAction With {.ActionType = ScheduleTaskActionType.ExecAction,
            .ScheduleTaskRunnerAbsolutePath = command, .ScheduleTaskRunnerArguments = arguments}}
        Return settings
    End Function

    Private Shared Function Weekly() As ScheduleTrigger
        Return New ScheduleTrigger With {.ScheduleRunType = ScheduleTaskRunType.RunWeekly, .EnableSchedule = True, .WeeksInterval = 2,
            .SelectedWeekDays = "Monday|Friday", .StartDateTime = New Date(2030, 5, 6, 21, 30, 0)}
    End Function

    ' A saved weekly task is registered and loads back with its trigger and action.
    <Fact>
    Public Sub SavedTaskLoadsBackFromTheScheduler()
        Dim err As String = ""
        Assert.True(NewSettings("Import A", "/bin/true", "-x", Weekly()).SaveSettings(err), err)

        Dim loaded = New ScheduleTaskSettings().LoadScheduleSettings("Import A")
        Assert.Equal("Import A", loaded.ScheduleTaskName)
        Assert.Equal("nightly import", loaded.ScheduleTaskDescription)
        Assert.Equal("tester", loaded.UserName)
        Dim trigger = Assert.Single(loaded.Triggers)
        Assert.Equal(ScheduleTaskRunType.RunWeekly, trigger.ScheduleRunType)
        Assert.Equal(2, trigger.WeeksInterval)
        Assert.Equal(New Date(2030, 5, 6, 21, 30, 0), trigger.StartDateTime)
        Assert.Contains("Monday", trigger.SelectedWeekDays)
        Assert.Contains("Friday", trigger.SelectedWeekDays)
        Assert.DoesNotContain("Sunday", trigger.SelectedWeekDays)
        Assert.Equal("/bin/true", Assert.Single(loaded.Actions).ScheduleTaskRunnerAbsolutePath)
    End Sub

    ' Calendar triggers are matched to the task XML by position: the second one must read its own months.
    <Fact>
    Public Sub EachCalendarTriggerReadsItsOwnDays()
        Dim settings = NewSettings("Import B", "/bin/true", "", New ScheduleTrigger With {.ScheduleRunType = ScheduleTaskRunType.RunDaily,
            .EnableSchedule = True, .DaysInterval = 3, .StartDateTime = New Date(2030, 1, 1, 8, 0, 0)})
        settings.Triggers.Add(New ScheduleTrigger With {.ScheduleRunType = ScheduleTaskRunType.RunMonthlyDayOfWeek, .EnableSchedule = True,
            .SelectedMonths = "March|June", .SelectedWeekParts = "Second", .SelectedWeekDays = "Tuesday", .StartDateTime = New Date(2030, 1, 1, 8, 0, 0)})
        settings.Triggers.Add(New ScheduleTrigger With {.ScheduleRunType = ScheduleTaskRunType.RunMonthlyDayOfWeek, .EnableSchedule = True,
            .SelectedMonths = "May", .SelectedWeekParts = "First|Last", .SelectedWeekDays = "Friday", .StartDateTime = New Date(2030, 1, 1, 8, 0, 0)})
        Assert.True(settings.SaveSettings(""))

        Dim loaded = New ScheduleTaskSettings().LoadScheduleSettings("Import B")
        Assert.Equal(3, loaded.Triggers(0).DaysInterval)
        Dim monthly = loaded.Triggers(1)
        Assert.Equal(ScheduleTaskRunType.RunMonthlyDayOfWeek, monthly.ScheduleRunType)
        Assert.Equal("March | June | ", monthly.SelectedMonths)
        Assert.Equal("Second | ", monthly.SelectedWeekParts)
        Assert.Equal("Tuesday | ", monthly.SelectedWeekDays)
        Assert.Equal("First | Last | ", loaded.Triggers(2).SelectedWeekParts)
    End Sub

    ' Start runs the task's action as a process; Stop ends it; Delete removes the task.
    <Fact>
    Public Sub StartRunsTheActionAndDeleteRemovesTheTask()
        Dim marker = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim settings = NewSettings("Import C", "/bin/sh", "-c ""touch '" & marker & "'; sleep 30""", Weekly())
        Assert.True(settings.SaveSettings(""))
        Assert.True(settings.IsTaskExists("Import C"))

        settings.Start("Import C")
        Dim waited = 0
        While Not File.Exists(marker) AndAlso waited < 100
            Thread.Sleep(100) : waited += 1
        End While
        Assert.True(File.Exists(marker))
        Assert.Equal("Running", settings.LoadScheduleSettings("Import C").CurrentState)
        settings.StopTask("Import C")
        Assert.Equal("Ready", settings.LoadScheduleSettings("Import C").CurrentState)
        File.Delete(marker)

        settings.DeleteTask("Import C")
        Assert.False(settings.IsTaskExists("Import C"))
    End Sub

    ' Start runs the task once, so each of its actions runs one time.
    <Fact>
    Public Sub StartRunsEachActionOnce()
        Dim runs = Path.Combine(_folder, "runs.txt")
        Dim settings = NewSettings("Import E", "/bin/sh", "-c ""echo run >> '" & runs & "'""", Weekly())
        settings.Actions.Add(New ScheduleTaskAction With {.ActionType = ScheduleTaskActionType.ExecAction,
            .ScheduleTaskRunnerAbsolutePath = "/bin/sh", .ScheduleTaskRunnerArguments = "-c ""echo run >> '" & runs & "'"""})
        Assert.True(settings.SaveSettings(""))

        settings.Start("Import E")
        Dim waited = 0
        While settings.LoadScheduleSettings("Import E").CurrentState = "Running" AndAlso waited < 100
            Thread.Sleep(100) : waited += 1
        End While
        Assert.Equal(2, File.ReadAllLines(runs).Length)
    End Sub

    ' A task that was never registered is reported missing, loads with default values, cannot be
    ' started, stopped or deleted, and exports nothing over an existing file.
    <Fact>
    Public Sub MissingTaskIsNotFound()
        Dim settings As New ScheduleTaskSettings()
        Assert.False(settings.IsTaskExists("nothing here"))
        Assert.Null(settings.LoadScheduleSettings("nothing here").ScheduleTaskName)
        Assert.ThrowsAny(Of Exception)(Sub() settings.Start("nothing here"))
        Assert.ThrowsAny(Of Exception)(Sub() settings.StopTask("nothing here"))
        Assert.ThrowsAny(Of Exception)(Sub() settings.DeleteTask("nothing here"))

        Dim export = Path.Combine(_folder, "export.xml")
        File.WriteAllText(export, "kept")
        settings.ScheduleTaskName = "nothing here"
        settings.SaveTaskSettingsToXMLFile(export)
        Assert.Equal("kept", File.ReadAllText(export))
    End Sub

    ' A registered task exported to XML imports into a new settings object.
    <Fact>
    Public Sub ExportedSettingsImportBack()
        Dim settings = NewSettings("Import D", "/bin/true", "-q", Weekly())
        settings.IsStopTaskLongExec = True
        settings.StopTaskLongExecTime = "2 Hours"
        settings.RunOnlyOnNetworkAvailable = True
        settings.TaskInstance = ScheduleTaskMultipleInstance.TaskInstanceParallel
        Assert.True(settings.SaveSettings(""))
        Dim file = Path.Combine(_folder, "export.xml")
        settings.SaveTaskSettingsToXMLFile(file)

        Dim imported As New ScheduleTaskSettings()
        imported.ImportTaskSettingsFromFile(file)
        Assert.Equal("Import D", imported.ScheduleTaskName)
        Assert.Equal("2 Hours", imported.StopTaskLongExecTime)
        Assert.True(imported.RunOnlyOnNetworkAvailable)
        Assert.Equal(ScheduleTaskMultipleInstance.TaskInstanceParallel, imported.TaskInstance)
        Assert.Equal(ScheduleTaskRunType.RunWeekly, Assert.Single(imported.Triggers).ScheduleRunType)
        Assert.Equal("Monday|Friday", imported.Triggers(0).SelectedWeekDays)
        Assert.Equal("-q", Assert.Single(imported.Actions).ScheduleTaskRunnerArguments)
    End Sub

End Class
