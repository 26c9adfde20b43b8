Imports System.IO

' Rules a saved schedule rests on: duration text, day-of-month masks and the logon choice.
<Collection("TaskScheduler folder")>
Public Class ScheduleRuleTests
    Inherits SchedulerFolderTest

    Private Shared Function Task(name As String, trigger As ScheduleTrigger) As ScheduleTaskSettings
        Dim settings As New ScheduleTaskSettings With {.ScheduleTaskName = name, .UserName = "tester", .EnableSchedule = True, .RunOnlyWhenUserIsLoggedOn = True}
        settings.Triggers = New List(Of ScheduleTrigger) From {trigger}
        settings.Actions = New List(Of ScheduleTaskAction) From {New ScheduleTaskAction With {.ActionType = ScheduleTaskActionType.ExecAction, .ScheduleTaskRunnerAbsolutePath = "/bin/true"}}
        Return settings
    End Function

    Private Shared Function Daily() As ScheduleTrigger
        Return New ScheduleTrigger With {.ScheduleRunType = ScheduleTaskRunType.RunDaily, .EnableSchedule = True, .DaysInterval = 1, .StartDateTime = New Date(2030, 1, 1, 8, 0, 0)}
    End Function

    ' UI durations become XSD durations when registered (minutes and hours after "PT", days after "P")
    ' and read back in UI form; text with no known unit leaves no limit at all.
    <Theory>
    <InlineData("45 Minutes", "45 Minutes")>
    <InlineData("2 Hours", "2 Hours")>
    <InlineData("3 Days", "3 Days")>
    <InlineData("soon", "")>
    Public Sub TimeLimitKeepsItsUnit(limit As String, expected As String)
        Dim settings = Task("Limit", Daily())
        settings.IsStopTaskLongExec = True
        settings.StopTaskLongExecTime = limit
        Assert.True(settings.SaveSettings(""))

        Dim loaded = New ScheduleTaskSettings().LoadScheduleSettings("Limit")
        Assert.Equal(expected, loaded.StopTaskLongExecTime)
    End Sub

    ' A monthly trigger sums one bit per day; "Last" lies above the Integer range and must not
    ' wipe out the other days. Reading back lists the numbered days only.
    <Fact>
    Public Sub MonthlyTriggerKeepsItsDaysAndMonths()
        Dim monthly As New ScheduleTrigger With {.ScheduleRunType = ScheduleTaskRunType.RunMonthly, .EnableSchedule = True,
            .DaysOfMonth = "1|15|Last", .SelectedMonths = "January|July", .StartDateTime = New Date(2030, 1, 1, 9, 0, 0)}
        Assert.True(Task("Monthly", monthly).SaveSettings(""))

        Dim trigger = Assert.Single(New ScheduleTaskSettings().LoadScheduleSettings("Monthly").Triggers)
        Assert.Equal(ScheduleTaskRunType.RunMonthly, trigger.ScheduleRunType)
        Assert.Equal("1 , 15 ", trigger.DaysOfMonth)
        Assert.Equal("January | July | ", trigger.SelectedMonths)
    End Sub

    ' Run only when logged on registers an interactive token; otherwise the password is kept, or
    ' with "do not store password" the task runs as S4U. Only the first loads back as logged on.
    <Theory>
    <InlineData(True, False, "InteractiveToken")>
    <InlineData(False, False, "InteractiveTokenOrPassword")>
    <InlineData(False, True, "S4U")>
    Public Sub LogonChoiceDecidesHowTheTaskRuns(loggedOn As Boolean, doNotStore As Boolean, logonType As String)
        Dim settings = Task("Logon", Daily())
        settings.RunOnlyWhenUserIsLoggedOn = loggedOn
        settings.DoNotStorePassword = doNotStore
        settings.Password = "secret"
        Assert.True(settings.SaveSettings(""))

        Dim registered = XDocument.Load(Path.Combine(_folder, "Logon.xml"))
        Assert.Equal(logonType, registered.Descendants().First(Function(e) e.Name.LocalName = "LogonType").Value)
        Assert.Equal(loggedOn, New ScheduleTaskSettings().LoadScheduleSettings("Logon").RunOnlyWhenUserIsLoggedOn)
    End Sub

    ' Importing a schedule file registers the task it names, keeping its logon choice; a missing
    ' or unreadable file registers nothing and reports False without throwing.
    <Theory>
    <InlineData("exported", True)>
    <InlineData("missing", False)>
    <InlineData("corrupt", False)>
    Public Sub ImportedFileRegistersItsTask(kind As String, registered As Boolean)
        Dim file = Path.Combine(_folder, "import.xml")
        Dim settings = Task("Imported", Daily())
        settings.RunOnlyWhenUserIsLoggedOn = False
        settings.DoNotStorePassword = True
        Assert.True(settings.SaveSettings(""))
        Directory.CreateDirectory(_folder)
        If kind = "exported" Then settings.SaveTaskSettingsToXMLFile(file)
        If kind = "corrupt" Then IO.File.WriteAllText(file, "<TaskSettings><Registration>")
        settings.DeleteTask("Imported")

        Assert.Equal(registered, New ScheduleTaskSettings().ImportTaskSettingsFromFileAndSave(file, ""))
        Assert.Equal(registered, New ScheduleTaskSettings().IsTaskExists("Imported"))
        If registered Then
            Dim xml = XDocument.Load(Path.Combine(_folder, "Imported.xml"))
            Assert.Equal("S4U", xml.Descendants().First(Function(e) e.Name.LocalName = "LogonType").Value)
        End If
    End Sub

End Class
