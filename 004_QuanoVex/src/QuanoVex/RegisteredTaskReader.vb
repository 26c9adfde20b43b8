' Reads a registered Windows Task Scheduler task through the TaskScheduler COM interop and copies
' its state, settings, actions, triggers and principal into a ScheduleTaskSettings object, turning
' COM enum values into the program's own enums or display text. ReadTaskSettings is the entry
' point: it clears the cached calendar-trigger XML, fills the top-level fields, calls the
' settings, action and trigger readers in that order, and then reads the principal. Trigger
' reading uses two sources together: the late-bound Triggers collection and the task's XML. The
' XML's CalendarTrigger elements are cached in lstCalendarTriggers and matched by position to
' daily, weekly and monthly triggers. ReadCalenderTrigger hands its month, weekday, week-part and
' day lists back through module-level fields that the caller reads right after each call. Every
' Sub here swallows exceptions, so a failure keeps whatever fields were filled before it.
Imports TaskScheduler

Namespace QuanoVex
Module RegisteredTaskReader

    ''' <summary>
    ''' Holds each CalendarTrigger element of the current task's XML as a string, in document order.
    ''' ReadXMLText appends to it, ReadCalenderTrigger indexes it, and only ReadTaskSettings clears
    ''' it, so calling ReadTaskTriggerSettingsInformation on its own adds to any entries left from
    ''' an earlier task.
    ''' </summary>
    Private lstCalendarTriggers As New List(Of String)

    ''' <summary>
    ''' Output of ReadCalenderTrigger, shared by every call. Each is reset to empty at the start of
    ''' that call and built as names followed by " | ", e.g. "January | March | ", so a caller must
    ''' copy what it needs before the next call overwrites them.
    ''' </summary>
    Private selectedMonths, selectedWeekDays, selectedWeekParts, selectedDayOfMonths As String

#Region "Read Task Scheduler Task Settings"
    ''' <summary>
    ''' Maps a COM trigger type to ScheduleTaskRunType; with no As clause the result comes back as
    ''' Object. A type with no Case here, such as TASK_TRIGGER_EVENT, returns the enum's default
    ''' value, which the trigger loop then handles as whichever member has that value.
    ''' </summary>
    Private Function ReadScheduleType(type As _TASK_TRIGGER_TYPE2)

        Dim tasktype As ScheduleTaskRunType

        Select Case type
            Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_DAILY
                tasktype = ScheduleTaskRunType.RunDaily

            Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_TIME
                tasktype = ScheduleTaskRunType.RunOnce

            Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_MONTHLY
                tasktype = ScheduleTaskRunType.RunMonthly

            Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_MONTHLYDOW
                tasktype = ScheduleTaskRunType.RunMonthlyDayOfWeek

            Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_WEEKLY
                tasktype = ScheduleTaskRunType.RunWeekly

            Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_IDLE
                tasktype = ScheduleTaskRunType.RunOnIdle

            Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_BOOT
                tasktype = ScheduleTaskRunType.RunAtStartup

            Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_LOGON
                tasktype = ScheduleTaskRunType.RunAtLogon

            Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_REGISTRATION
                tasktype = ScheduleTaskRunType.RunOnCreationORModification

            Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_SESSION_STATE_CHANGE
                tasktype = ScheduleTaskRunType.RunOnSessionChangeState

        End Select
        Return tasktype
    End Function

    ''' <summary>
    ''' Maps a COM action type to ScheduleTaskActionType for ReadTaskActionSettingsInformation. An
    ''' unlisted type returns the enum's default value, so that action is then treated as whichever
    ''' member has that value.
    ''' </summary>
    Public Function ReadTaskActionType(ByVal type As _TASK_ACTION_TYPE)
        Dim tasktype As ScheduleTaskActionType
        Select Case type
            Case _TASK_ACTION_TYPE.TASK_ACTION_EXEC
                tasktype = ScheduleTaskActionType.ExecAction

            Case _TASK_ACTION_TYPE.TASK_ACTION_SEND_EMAIL
                tasktype = ScheduleTaskActionType.EmailAction

            Case _TASK_ACTION_TYPE.TASK_ACTION_SHOW_MESSAGE
                tasktype = ScheduleTaskActionType.MessageAction
        End Select

        Return tasktype
    End Function

    ''' <summary>
    ''' Turns a COM task state into display text; a state without a Case here returns the empty
    ''' string it starts with.
    ''' </summary>
    Private Function ReadTaskState(ByVal State As _TASK_STATE)
        Dim TaskState As String = ""
        Select Case State
            Case _TASK_STATE.TASK_STATE_UNKNOWN
                TaskState = "Unknown"
            Case _TASK_STATE.TASK_STATE_READY
                TaskState = "Ready"
            Case _TASK_STATE.TASK_STATE_QUEUED
                TaskState = "Queued"
            Case _TASK_STATE.TASK_STATE_RUNNING
                TaskState = "Running"
            Case _TASK_STATE.TASK_STATE_DISABLED
                TaskState = "Disabled"
        End Select
        Return TaskState
    End Function

    ''' <summary>
    ''' Fills objScheduleSettings from one registered task. The calendar cache is cleared first
    ''' because trigger matching reads it by index, and entries left from an earlier task would
    ''' shift every index. Passing the settings ByRef lets the caller's variable see the updates
    ''' even if ScheduleTaskSettings is a value type. Any exception ends the Sub silently, leaving
    ''' later fields at their previous values.
    ''' </summary>
    Public Sub ReadTaskSettings(ByVal objRegisterTask As IRegisteredTask, ByRef objScheduleSettings As ScheduleTaskSettings)
        Try
            If Not IsNothing(lstCalendarTriggers) Then
                lstCalendarTriggers.Clear()
            End If
            objScheduleSettings.mblnEnableSchedule = objRegisterTask.Enabled
            objScheduleSettings.strLastRunTime = objRegisterTask.LastRunTime
            objScheduleSettings.strNextRunTime = objRegisterTask.NextRunTime
            objScheduleSettings.mstrScheduleTaskName = objRegisterTask.Name
            objScheduleSettings.intNoofmissedRuns = objRegisterTask.NumberOfMissedRuns
            objScheduleSettings.strCurrentState = ReadTaskState(objRegisterTask.State)
            ' Held as Object so the calls below are late-bound and resolved at run time, which
            ' lets the helper Subs read members such as xmlText, Triggers and Actions without
            ' typed interfaces.
            Dim objRegisterTaskDefinition As Object = objRegisterTask.Definition

            ' Each helper has its own Try, so a failure inside one still lets the following
            ' helpers and the principal reading run.
            ReadRegisteredTaskSettingsInformation(objScheduleSettings, objRegisterTaskDefinition)

            ReadTaskActionSettingsInformation(objScheduleSettings, objRegisterTaskDefinition)

            'For the Triggers
            ReadTaskTriggerSettingsInformation(objScheduleSettings, objRegisterTaskDefinition)

            'read the User of the Task
            Dim objRegisterPrincipal As TaskScheduler.IPrincipal = objRegisterTaskDefinition.Principal
            '520 – The windows user who must run the Scheduler Task
            objScheduleSettings.mstrAuthor = objRegisterTaskDefinition.RegistrationInfo.Author

            ' Description is copied only when present, so a task without one keeps the field's
            ' earlier value.
            If Not IsNothing(objRegisterTaskDefinition.RegistrationInfo.Description) Then
                '540 – The Windows user description
                objScheduleSettings.strScheduleTaskDescription = objRegisterTaskDefinition.RegistrationInfo.Description
            End If
            ' Only the interactive-token logon type sets this flag, and nothing here sets it back
            ' to False, so for other logon types the field keeps whatever value the object already
            ' had.
            If objRegisterPrincipal.LogonType = _TASK_LOGON_TYPE.TASK_LOGON_INTERACTIVE_TOKEN Then
                '560 – Run Only When User is Logged In
                objScheduleSettings.RunOnlyWhenUserIsLoggedOn = True
            End If
            '570 – Windows user account 
            objScheduleSettings.strUserName = objRegisterPrincipal.UserId

            ' Unlike the logged-on flag, this one is written in both branches, so it always
            ' reflects the task's run level once this line is reached.
            If objRegisterPrincipal.RunLevel = _TASK_RUNLEVEL.TASK_RUNLEVEL_HIGHEST Then
                '590 – Run with Highest Privileges
                objScheduleSettings.blnRunHighestPrivileges = True
            Else
                objScheduleSettings.blnRunHighestPrivileges = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds one ScheduleTrigger per entry in the late-bound Triggers collection, replacing
    ''' mlstTriggers with a new list. The task XML is parsed first so that calendar-based triggers
    ''' can take their month, weekday and day lists from it. iCount indexes lstCalendarTriggers and
    ''' advances only for daily, weekly, monthly and monthly day-of-week triggers. For Triggers
    ''' [Boot, Daily, Weekly], Boot leaves iCount at 0, Daily moves it to 1, and Weekly reads
    ''' lstCalendarTriggers(1). An exception on any trigger ends the loop, keeping only the triggers
    ''' already added.
    ''' </summary>
    Public Sub ReadTaskTriggerSettingsInformation(ByRef objScheduleSettings As ScheduleTaskSettings, ByVal objRegisterTaskDefinition As Object)
        Dim strXML As String = ""
        Dim iCount As Integer = 0
        Dim strSelectedMonths As String = ""
        Dim strSelectedWeekDays As String = ""
        Try
            strXML = objRegisterTaskDefinition.xmlText
            ' Must run before the loop, since ReadCalenderTrigger indexes the list this fills.
            ReadXMLText(strXML)
            Dim objScheduleTrigger As ScheduleTrigger
            objScheduleSettings.mlstTriggers = New List(Of ScheduleTrigger)

            For Each objTrigger In objRegisterTaskDefinition.Triggers
                objScheduleTrigger = New ScheduleTrigger
                ' The converted type picks which branch below fills the trigger; a type matching
                ' none of them is still added with only ScheduleRunType set.
                objScheduleTrigger.ScheduleRunType = ReadScheduleType(objTrigger.Type)
                If objScheduleTrigger.ScheduleRunType = ScheduleTaskRunType.RunMonthlyDayOfWeek Then
                    'Monthly day of week Trigger
                    objScheduleTrigger.EnableSchedule = objTrigger.Enabled
                    ' StartBoundary text is converted implicitly into StartDateTime; if that
                    ' conversion throws, the Catch below ends the whole loop.
                    objScheduleTrigger.StartDateTime = objTrigger.StartBoundary
                    'read the Calendar Trigger and set the selected DaysOfWeek, DaysOfMonth, SelectedWeekDays, SelectedWeekParts, Selectedmonths
                    ReadCalenderTrigger(iCount, "ScheduleByMonthDayOfWeek")
                    objScheduleTrigger.SelectedMonths = selectedMonths
                    objScheduleTrigger.SelectedWeekParts = selectedWeekParts
                    objScheduleTrigger.SelectedWeekDays = selectedWeekDays
                    'Do the necessary changes in this trigger
                    ReadAdvancedScheduleTaskSettings(objTrigger, objScheduleTrigger)
                    ' Turns the pipe list into commas: "January | March | " becomes "January ,
                    ' March , ", Trim drops the trailing space and TrimEnd removes the last comma,
                    ' giving "January , March ".
                    strSelectedMonths = selectedMonths.Replace("|", ",")
                    strSelectedMonths = strSelectedMonths.Trim.TrimEnd(",")
                    ' Week parts, not weekday names, go into strSelectedWeekDays here; e.g. "First
                    ' | Last | " ends as "First , Last ".
                    strSelectedWeekDays = selectedWeekParts.Replace("|", ",")
                    strSelectedWeekDays = strSelectedWeekDays.Trim.TrimEnd(",")
                    ' Weekday names go in with their pipe separators, so for week part First,
                    ' weekday Monday and month January the text reads "Runs on the First   Monday
                    ' | ,  each January ,starting " followed by the short date in the current
                    ' culture.
                    objScheduleTrigger.TriggerDescription = "Runs on the " & strSelectedWeekDays & "  " & selectedWeekDays & ",  each " & strSelectedMonths & ",starting " & objScheduleTrigger.StartDateTime.ToShortDateString()
                    ' Moves past this trigger's CalendarTrigger element so the next calendar-based
                    ' trigger reads the following one.
                    iCount += 1
                ElseIf objScheduleTrigger.ScheduleRunType = ScheduleTaskRunType.RunAtStartup Then
                    'Run at startup trigger
                    objScheduleTrigger.StartDateTime = objTrigger.StartBoundary
                    objScheduleTrigger.EnableSchedule = objTrigger.Enabled
                    objScheduleTrigger.TriggerDescription = "At System Startup"
                    ReadAdvancedScheduleTaskSettings(objTrigger, objScheduleTrigger)

                ElseIf objScheduleTrigger.ScheduleRunType = ScheduleTaskRunType.RunAtLogon Then
                    'run at logon trigger
                    objScheduleTrigger.StartDateTime = objTrigger.StartBoundary
                    objScheduleTrigger.EnableSchedule = objTrigger.Enabled
                    objScheduleTrigger.TriggerDescription = "At Logon"
                    ReadAdvancedScheduleTaskSettings(objTrigger, objScheduleTrigger)
                ElseIf objScheduleTrigger.ScheduleRunType = ScheduleTaskRunType.RunDaily Then
                    'run daily trigger
                    objScheduleTrigger.EnableSchedule = objTrigger.Enabled
                    objScheduleTrigger.StartDateTime = objTrigger.StartBoundary
                    ' DaysInterval comes from the COM trigger, not the XML; this trigger's
                    ' CalendarTrigger entry is not parsed but is still counted below.
                    objScheduleTrigger.DaysInterval = objTrigger.DaysInterval

                    If objScheduleTrigger.DaysInterval > 1 Then
                        ' "hh:mm:tt" gives a 12-hour time with a colon before the AM/PM
                        ' designator, e.g. 14:05 becomes "02:05:PM" in an English culture. An
                        ' interval of 1 or less uses the "every Day" wording.
                        objScheduleTrigger.TriggerDescription = "At " & objScheduleTrigger.StartDateTime.ToString("hh:mm:tt") & " every " & objScheduleTrigger.DaysInterval & " Days"
                    Else
                        objScheduleTrigger.TriggerDescription = "At " & objScheduleTrigger.StartDateTime.ToString("hh:mm:tt") & " every Day"
                    End If
                    ReadAdvancedScheduleTaskSettings(objTrigger, objScheduleTrigger)
                    'a daily trigger is also stored as a calendar trigger
                    iCount += 1

                ElseIf objScheduleTrigger.ScheduleRunType = ScheduleTaskRunType.RunMonthly Then
                    'monthly schedule trigger
                    objScheduleTrigger.EnableSchedule = objTrigger.Enabled
                    objScheduleTrigger.StartDateTime = objTrigger.StartBoundary
                    ' Loads selectedMonths and selectedDayOfMonths from the XML element at iCount;
                    ' if the index is out of range, both stay empty.
                    ReadCalenderTrigger(iCount, "ScheduleByMonth")
                    objScheduleTrigger.SelectedMonths = selectedMonths
                    ' selectedDayOfMonths is rewritten in place, so the module field itself holds
                    ' the comma form afterwards; e.g. "1 | 15 | " becomes "1 , 15 ".
                    selectedDayOfMonths = selectedDayOfMonths.Replace("|", ",")
                    selectedDayOfMonths = selectedDayOfMonths.Trim.TrimEnd(",")
                    objScheduleTrigger.DaysOfMonth = selectedDayOfMonths
                    strSelectedMonths = selectedMonths.Replace("|", ",")
                    strSelectedMonths = strSelectedMonths.Trim.TrimEnd(",")
                    ReadAdvancedScheduleTaskSettings(objTrigger, objScheduleTrigger)
                    ' Produces e.g. "At 09:00:AM on day 1 , 15  of January ,starting " plus the
                    ' short date.
                    objScheduleTrigger.TriggerDescription = "At " & objScheduleTrigger.StartDateTime.ToString("hh:mm:tt") & " on day " & objScheduleTrigger.DaysOfMonth.ToString & " of " & strSelectedMonths & ",starting " & objScheduleTrigger.StartDateTime.ToShortDateString()
                    iCount += 1

                ElseIf objScheduleTrigger.ScheduleRunType = ScheduleTaskRunType.RunOnce Then 'RunOnce

                    objScheduleTrigger.EnableSchedule = objTrigger.Enabled
                    objScheduleTrigger.StartDateTime = objTrigger.StartBoundary
                    ' A one-time trigger shows only its start time and date, e.g. "At 09:00:AM On
                    ' " followed by the short date.
                    objScheduleTrigger.TriggerDescription = "At " & objScheduleTrigger.StartDateTime.ToString("hh:mm:tt") & " On " & objScheduleTrigger.StartDateTime.ToShortDateString()
                    ReadAdvancedScheduleTaskSettings(objTrigger, objScheduleTrigger)

                ElseIf objScheduleTrigger.ScheduleRunType = ScheduleTaskRunType.RunWeekly Then
                    'connect with the xml and select the days of week(Saturday, Sunday …)
                    objScheduleTrigger.EnableSchedule = objTrigger.Enabled
                    objScheduleTrigger.StartDateTime = objTrigger.StartBoundary
                    ' WeeksInterval comes from the COM trigger; only the weekday names come from
                    ' the XML.
                    objScheduleTrigger.WeeksInterval = objTrigger.WeeksInterval
                    ' The calendar index counts this trigger too, so weekly triggers must appear
                    ' in Triggers in the same relative order as their CalendarTrigger elements in
                    ' the XML.
                    ReadCalenderTrigger(iCount, "ScheduleByWeek")
                    objScheduleTrigger.SelectedWeekDays = selectedWeekDays
                    strSelectedWeekDays = selectedWeekDays.Replace("|", ",")
                    strSelectedWeekDays = strSelectedWeekDays.Trim.TrimEnd(",")
                    ReadAdvancedScheduleTaskSettings(objTrigger, objScheduleTrigger)
                    ' With weekdays Monday and Friday and an interval of 2, this gives "At
                    ' 09:00:AM every Monday , Friday  every 2 Weeks ,starting " plus the date.
                    If objScheduleTrigger.WeeksInterval > 1 Then
                        objScheduleTrigger.TriggerDescription = "At " & objScheduleTrigger.StartDateTime.ToString("hh:mm:tt") & " every " & strSelectedWeekDays & " every " & objScheduleTrigger.WeeksInterval & " Weeks ,starting " & objScheduleTrigger.StartDateTime.ToShortDateString()
                    Else
                        objScheduleTrigger.TriggerDescription = "At " & objScheduleTrigger.StartDateTime.ToString("hh:mm:tt") & " every " & strSelectedWeekDays & " of every Week ,starting " & objScheduleTrigger.StartDateTime.ToShortDateString()
                    End If
                    iCount += 1

                ElseIf objScheduleTrigger.ScheduleRunType = ScheduleTaskRunType.RunOnIdle Then
                    'run on idle
                    objScheduleTrigger.EnableSchedule = objTrigger.Enabled
                    ' Idle triggers are the only kind here that skip
                    ' ReadAdvancedScheduleTaskSettings, so their time limit, delay and repetition
                    ' fields stay at their defaults.
                    objScheduleTrigger.StartDateTime = objTrigger.StartBoundary
                    objScheduleTrigger.TriggerDescription = "When computer is idle"

                ElseIf objScheduleTrigger.ScheduleRunType = ScheduleTaskRunType.RunOnCreationORModification Then
                    'generated RegistrationTrigger
                    objScheduleTrigger.EnableSchedule = objTrigger.Enabled
                    objScheduleTrigger.StartDateTime = objTrigger.StartBoundary
                    objScheduleTrigger.TriggerDescription = "At Task Creation/Modification"
                    ReadAdvancedScheduleTaskSettings(objTrigger, objScheduleTrigger)

                ElseIf objScheduleTrigger.ScheduleRunType = ScheduleTaskRunType.RunOnSessionChangeState Then
                    'generated SessionStateTrigger
                    objScheduleTrigger.EnableSchedule = objTrigger.Enabled
                    objScheduleTrigger.StartDateTime = objTrigger.StartBoundary
                    ' ReadSessionStateOfTaskSettings returns the enum's default for any change
                    ' type it has no Case for.
                    objScheduleTrigger.SessionStateChange = ReadSessionStateOfTaskSettings(objTrigger.StateChange)
                    ' Only Nothing means any user; an empty UserId string still counts as a
                    ' specific user.
                    If Not IsNothing(objTrigger.UserId) Then
                        objScheduleTrigger.UserId = objTrigger.UserId
                        objScheduleTrigger.IsSpecificUser = True
                    Else
                        objScheduleTrigger.IsAnyUser = True
                    End If
                    ReadAdvancedScheduleTaskSettings(objTrigger, objScheduleTrigger)
                End If
                ' Added after the branch, so each trigger processed without an exception yields
                ' one entry, in collection order.
                objScheduleSettings.mlstTriggers.Add(objScheduleTrigger)

            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds lstActions from the late-bound Actions collection, one ScheduleTaskAction per
    ''' action, copying the members that belong to its type. An exception stops the loop and keeps
    ''' the actions added so far.
    ''' </summary>
    Public Sub ReadTaskActionSettingsInformation(ByRef objScheduleSettings As ScheduleTaskSettings, ByVal objRegisterTaskDefinition As Object)
        Try
            Dim objScheduleTaskAction As ScheduleTaskAction
            objScheduleSettings.lstActions = New List(Of ScheduleTaskAction)

            For Each objAction In objRegisterTaskDefinition.Actions
                objScheduleTaskAction = New ScheduleTaskAction
                '270 – Narrative names for task action
                objScheduleTaskAction.ActionType = ReadTaskActionType(objAction.Type)
                If objScheduleTaskAction.ActionType = ScheduleTaskActionType.ExecAction Then

                    ' Path and Arguments are read only for exec actions, because those members
                    ' belong to that action type.
                    objScheduleTaskAction.ScheduleTaskRunnerAbsolutePath = objAction.Path
                    objScheduleTaskAction.ScheduleTaskRunnerArguments = objAction.Arguments

                ElseIf objScheduleTaskAction.ActionType = ScheduleTaskActionType.EmailAction Then
                    objScheduleTaskAction.SMTPServer = objAction.Server
                    objScheduleTaskAction.MailTo = objAction.To
                    objScheduleTaskAction.MailFrom = objAction.From
                    ' Optional parts are copied only when present, so a missing Body or Subject
                    ' leaves the field at its existing value.
                    If Not IsNothing(objAction.Body) Then
                        objScheduleTaskAction.MailBody = objAction.Body
                    End If
                    If Not IsNothing(objAction.Subject) Then
                        objScheduleTaskAction.MailSubject = objAction.Subject
                    End If
                    ' And evaluates both sides, which still works here because
                    ' String.IsNullOrEmpty accepts Nothing; empty Bcc and Cc strings are not
                    ' copied.
                    If Not IsNothing(objAction.Bcc) And Not String.IsNullOrEmpty(objAction.Bcc) Then
                        objScheduleTaskAction.MailBCC = objAction.Bcc
                    End If
                    If Not IsNothing(objAction.Cc) And Not String.IsNullOrEmpty(objAction.Cc) Then
                        objScheduleTaskAction.MailCC = objAction.Cc
                    End If
                    If Not IsNothing(objAction.Attachments) Then
                        objScheduleTaskAction.MailAttachment = objAction.Attachments.ToList()
                    End If
                ElseIf objScheduleTaskAction.ActionType = ScheduleTaskActionType.MessageAction Then
                    If Not IsNothing(objAction.MessageBody) Then
                        objScheduleTaskAction.MessageBody = objAction.MessageBody
                    End If
                    ' Title is copied even when it is Nothing, unlike MessageBody above.
                    objScheduleTaskAction.MessageTitle = objAction.Title

                End If
                objScheduleSettings.lstActions.Add(objScheduleTaskAction)
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies the task-wide ITaskSettings into objScheduleSettings. Durations arrive as ISO 8601
    ''' text and are turned into "n Days/Hours/Minutes" by FindAndGetDurationFormat, which cannot
    ''' take Nothing, so each one is checked with IsNothing first. An empty string passes that
    ''' check, so, for example, an empty ExecutionTimeLimit sets blnIsStopTaskLongExec True with
    ''' empty duration text.
    ''' </summary>
    Public Sub ReadRegisteredTaskSettingsInformation(ByRef objScheduleSettings As ScheduleTaskSettings, ByVal objRegisterTaskDefinition As Object)
        Try
            Dim objRegisterTaskSettings As TaskScheduler.ITaskSettings = objRegisterTaskDefinition.Settings
            objScheduleSettings.blnAllowDemandOnStart = objRegisterTaskSettings.AllowDemandStart
            objScheduleSettings.mblnHiddenTask = objRegisterTaskSettings.Hidden
            objScheduleSettings.blnIsRunOnIdleOnly = objRegisterTaskSettings.RunOnlyIfIdle
            ' The Disallow flag is stored unchanged, so True in this field means starting on
            ' batteries is not allowed.
            objScheduleSettings.blnAllowStartIfonBatteries = objRegisterTaskSettings.DisallowStartIfOnBatteries
            objScheduleSettings.blnStopIfGoingOnBatteries = objRegisterTaskSettings.StopIfGoingOnBatteries
            objScheduleSettings.blnWakeToRun = objRegisterTaskSettings.WakeToRun
            'used to look for the idle settings
            If Not IsNothing(objRegisterTaskSettings.IdleSettings.IdleDuration) Then
                objScheduleSettings.strIdleInterval = FindAndGetDurationFormat(objRegisterTaskSettings.IdleSettings.IdleDuration)
                objScheduleSettings.blnStopOnIdleEnd = objRegisterTaskSettings.IdleSettings.StopOnIdleEnd
                objScheduleSettings.blnIdleRestart = objRegisterTaskSettings.IdleSettings.RestartOnIdle
            End If
            If Not IsNothing(objRegisterTaskSettings.IdleSettings.WaitTimeout) Then
                objScheduleSettings.strIdleWaitTimeOut = FindAndGetDurationFormat(objRegisterTaskSettings.IdleSettings.WaitTimeout)
            End If
            If Not IsNothing(objRegisterTaskSettings.DeleteExpiredTaskAfter) Then
                objScheduleSettings.blnIsDeleteTaskAfterExpires = True
                objScheduleSettings.strDeleteTaskExpiredDuration = FindAndGetDurationFormat(objRegisterTaskSettings.DeleteExpiredTaskAfter)
            Else
                objScheduleSettings.blnIsDeleteTaskAfterExpires = False
                objScheduleSettings.strDeleteTaskExpiredDuration = ""
            End If
            If Not IsNothing(objRegisterTaskSettings.RestartInterval) Then
                objScheduleSettings.strRepeatInterval = FindAndGetDurationFormat(objRegisterTaskSettings.RestartInterval)
                objScheduleSettings.blnIsRepeatTask = True
            Else
                objScheduleSettings.strRepeatInterval = ""
                objScheduleSettings.blnIsRepeatTask = False
            End If
            ' RestartCount is an Integer, and IsNothing on a value type is always False, so this
            ' value is always copied.
            If Not IsNothing(objRegisterTaskSettings.RestartCount) Then
                objScheduleSettings.intRestartCount = objRegisterTaskSettings.RestartCount
            End If
            If Not IsNothing(objRegisterTaskSettings.ExecutionTimeLimit) Then
                objScheduleSettings.blnIsStopTaskLongExec = True
                objScheduleSettings.strStopTaskLongExecTime = FindAndGetDurationFormat(objRegisterTaskSettings.ExecutionTimeLimit)
            Else
                objScheduleSettings.blnIsStopTaskLongExec = False
                objScheduleSettings.strStopTaskLongExecTime = ""
            End If

            ' Only a True value is copied; when the network condition is off, both the flag and
            ' the network name keep their earlier values.
            If objRegisterTaskSettings.RunOnlyIfNetworkAvailable Then
                objScheduleSettings.blnRunOnlyOnNetworkAvailable = objRegisterTaskSettings.RunOnlyIfNetworkAvailable
                'used to look for the network profile name settings
                If Not IsNothing(objRegisterTaskSettings.NetworkSettings.Name) Then
                    objScheduleSettings.strNetworkName = objRegisterTaskSettings.NetworkSettings.Name
                End If

            End If

            objScheduleSettings.blnIsStartTaskAfterMissed = objRegisterTaskSettings.StartWhenAvailable
            objScheduleSettings.ScheduleTaskInstance = ReadInstanceOfTaskSettings(objRegisterTaskSettings.MultipleInstances)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Maps the multiple-instances policy to ScheduleTaskMultipleInstance; a policy without a Case
    ''' returns the enum's default value.
    ''' </summary>
    Private Function ReadInstanceOfTaskSettings(ByVal InstanceType As _TASK_INSTANCES_POLICY)
        Dim strInstanceType As ScheduleTaskMultipleInstance
        Select Case InstanceType
            Case _TASK_INSTANCES_POLICY.TASK_INSTANCES_IGNORE_NEW
                'Do not start a new instance is the task is already running
                strInstanceType = ScheduleTaskMultipleInstance.TaskInstanceIgnoreNew
            Case _TASK_INSTANCES_POLICY.TASK_INSTANCES_PARALLEL
                'Run a new instance of the task simultaneously with existing instances
                strInstanceType = ScheduleTaskMultipleInstance.TaskInstanceParallel
            Case _TASK_INSTANCES_POLICY.TASK_INSTANCES_QUEUE
                'Add a new instance of the task to the end of the instance queue
                strInstanceType = ScheduleTaskMultipleInstance.TaskInstanceQueue
            Case _TASK_INSTANCES_POLICY.TASK_INSTANCES_STOP_EXISTING
                'Stop any running instances of the task and then run a new instance
                strInstanceType = ScheduleTaskMultipleInstance.TaskInstanceStopExisting
        End Select
        Return strInstanceType
    End Function
    ''' <summary>
    ''' Copies a trigger's own time limit, random delay and repetition pattern onto objTrigger as
    ''' display durations. Nothing leaves the matching trigger fields as they were. A value that
    ''' FindAndGetDurationFormat cannot read, such as "PT30S", clears the text and turns the
    ''' matching flag off. If Repetition is Nothing, reading its members throws and the Catch skips
    ''' the rest.
    ''' </summary>
    Public Sub ReadAdvancedScheduleTaskSettings(ByVal objTriggerDefinition As Object, ByRef objTrigger As ScheduleTrigger)
        Dim strStopTaskTimeLimit As String = ""
        Dim strDelayStartTimeLimit As String = ""
        Dim objTriggerRepetition As TaskScheduler.IRepetitionPattern
        Dim strRepeatDurationTimeLimit As String = ""
        Dim strRepeatIntervalTimeLimit As String = ""
        Try
            If Not IsNothing(objTriggerDefinition.ExecutionTimeLimit) Then
                strStopTaskTimeLimit = FindAndGetDurationFormat(objTriggerDefinition.ExecutionTimeLimit)
                If Not String.IsNullOrEmpty(strStopTaskTimeLimit) Then
                    objTrigger.StopTaskTimeLimit = strStopTaskTimeLimit
                    objTrigger.IsStopLongerRun = True
                Else
                    objTrigger.StopTaskTimeLimit = ""
                    objTrigger.IsStopLongerRun = False
                End If
                '200 – Stop task that runs longer than
            End If
            If Not IsNothing(objTriggerDefinition.RandomDelay) Then
                strDelayStartTimeLimit = FindAndGetDurationFormat(objTriggerDefinition.RandomDelay)
                If Not String.IsNullOrEmpty(strDelayStartTimeLimit) Then
                    objTrigger.DelayStartCount = strDelayStartTimeLimit
                    objTrigger.IsDelayStart = True
                Else
                    objTrigger.DelayStartCount = ""
                    objTrigger.IsDelayStart = False
                End If
                '190 – Delay Up To(random delay)
            End If


            ' Repetition is read once, and its Interval, Duration and StopAtDurationEnd are used
            ' below.
            objTriggerRepetition = objTriggerDefinition.Repetition
            If Not IsNothing(objTriggerRepetition.Interval) Then
                strRepeatIntervalTimeLimit = FindAndGetDurationFormat(objTriggerRepetition.Interval)
                If Not String.IsNullOrEmpty(strRepeatIntervalTimeLimit) Then
                    objTrigger.IsRepeated = True
                    ' RepeatCount receives the interval text, e.g. "PT15M" becomes "15 Minutes".
                    objTrigger.RepeatCount = strRepeatIntervalTimeLimit
                Else
                    objTrigger.IsRepeated = False
                    objTrigger.RepeatCount = ""
                End If
                '100 – check whether the user setting repeat task button is enabled(true) or not (false)
            End If

            If Not IsNothing(objTriggerRepetition.Duration) Then
                strRepeatDurationTimeLimit = FindAndGetDurationFormat(objTriggerRepetition.Duration)
                If Not String.IsNullOrEmpty(strRepeatDurationTimeLimit) Then
                    objTrigger.RepeatDuration = strRepeatDurationTimeLimit
                Else
                    objTrigger.RepeatDuration = ""

                End If
                ' 110 – Duration
            End If

            ' StopAtDurationEnd is written both ways, so this flag always follows the repetition
            ' pattern once reached.
            If objTriggerRepetition.StopAtDurationEnd Then
                objTrigger.StopTaskIfStillRunning = True
                '120 – Stop Task if It runs longer than user provided duration: for ending the task when repeat cycle is finished
            Else
                objTrigger.StopTaskIfStillRunning = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Converts a single-unit ISO 8601 duration to display text: "P2D" gives "2 Days", "PT1H" gives
    ''' "1 Hours", and "PT30M" gives "30 Minutes". Anything else, including seconds such as "PT45S"
    ''' and an empty string, returns "". Days are checked first, so a value starting with P and
    ''' ending with D always takes that branch. Nothing as input throws, so callers test IsNothing
    ''' before calling.
    ''' </summary>
    Private Function FindAndGetDurationFormat(ByVal strInputValue As String) As String
        Dim strTimeLimit As String = ""
        Dim strTime As String = ""
        If strInputValue.StartsWith("P") And strInputValue.EndsWith("D") Then
            strTime = strInputValue.Replace("P", "")
            strTime = strTime.Replace("D", "")
            strTimeLimit = strTime & " Days"
        ElseIf strInputValue.Contains("PT") And strInputValue.EndsWith("H") Then
            strTime = strInputValue.Replace("PT", "")
            strTime = strTime.Replace("H", "")
            strTimeLimit = strTime & " Hours"
        ElseIf strInputValue.Contains("PT") And strInputValue.EndsWith("M") Then
            strTime = strInputValue.Replace("PT", "")
            strTime = strTime.Replace("M", "")
            strTimeLimit = strTime & " Minutes"
        End If
        Return strTimeLimit

    End Function

    'Read XML text for the calender Trigger
    Private Sub ReadXMLText(ByVal strInputText As String)
        Try
            ' Cuts the text from the first "<Triggers>" up to, but not including, the last
            ' "</Triggers>", removes every space, and re-adds the closing tag so the fragment
            ' parses as XML. Parsing only this fragment means no namespace declared on an
            ' enclosing element applies, so the unqualified name "CalendarTrigger" matches. If
            ' "<Triggers>" is absent, IndexOf gives -1, Substring throws, and the list stays as it
            ' was.
            Dim strXmlTrigger As String = strInputText.Substring(strInputText.IndexOf("<Triggers>"), strInputText.LastIndexOf("</Triggers>") - strInputText.IndexOf("<Triggers>"))
            strXmlTrigger = strXmlTrigger.Replace(" ", "")
            strXmlTrigger = strXmlTrigger + "</Triggers>"
            Dim reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(strXmlTrigger))
            Dim doc As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(reader)

            ' Descendants returns elements in document order, so list index n is the n-th
            ' CalendarTrigger in the XML, which the trigger loop relies on.
            Dim elements = doc.Descendants("CalendarTrigger")
            ' Add all result XElements to the List(of XElement), convert them to strings
            For Each stris In elements
                lstCalendarTriggers.Add(stris.ToString())
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Parses lstCalendarTriggers(iCount) and fills the module fields for the chosen schedule kind.
    ''' strScheduleType must be exactly "ScheduleByMonth", "ScheduleByMonthDayOfWeek" or
    ''' "ScheduleByWeek"; otherwise nothing is read. The fields are reset before the list is
    ''' indexed, so an out-of-range iCount throws into the Catch and leaves all four empty.
    ''' </summary>
    Private Sub ReadCalenderTrigger(ByVal iCount As Integer, ByVal strScheduleType As String)
        Try
            Dim strTrigger As String
            selectedDayOfMonths = ""
            selectedMonths = ""
            selectedWeekDays = ""
            selectedWeekParts = ""
            strTrigger = lstCalendarTriggers(iCount)

            Dim reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(strTrigger))
            If strScheduleType = "ScheduleByMonth" Then
                Dim doc As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(reader)
                Dim elements = doc.Descendants("ScheduleByMonth")
                For Each stris In elements
                    Dim reader1 As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(stris.ToString()))
                    ' Read moves to the root element and ReadStartElement steps inside it, so the
                    ' loop below walks its child elements.
                    reader1.Read()
                    reader1.ReadStartElement("ScheduleByMonth")
                    ' MoveToContent skips whitespace between children; the loop ends at the
                    ' closing tag or the end of input. This relies on DaysOfMonth coming before
                    ' Months, because the Months case reads to the end of the fragment.
                    While reader1.MoveToContent() = System.Xml.XmlNodeType.Element


                        Select Case reader1.LocalName
                            Case "DaysOfMonth"

                                'Get the days
                                reader1.Read()
                                Dim lstDays As New List(Of Integer)
                                While (reader1.MoveToContent() = System.Xml.XmlNodeType.Element)
                                    If reader1.LocalName = "Day" Then
                                        Dim strDay As String
                                        strDay = reader1.ReadElementContentAsString()
                                        ' "Last" is accepted but adds nothing. A non-numeric day
                                        ' makes Integer.Parse throw, ending the whole Sub with the
                                        ' days read so far.
                                        If strDay.Equals("Last", StringComparison.InvariantCultureIgnoreCase) Then

                                        Else
                                            Dim iDay As Integer
                                            iDay = Integer.Parse(strDay)
                                            ' Days outside 1 to 31 are dropped; each kept day is
                                            ' appended as, e.g., "15 | ".
                                            If iDay >= 1 And iDay <= 31 Then
                                                selectedDayOfMonths = selectedDayOfMonths & iDay.ToString() & " | "
                                            End If
                                        End If


                                    End If
                                End While

                                ' Consumes the DaysOfMonth end tag so the outer loop sees the next
                                ' sibling.
                                reader1.ReadEndElement()

                            Case "Months"
                                ' Reads to the end of the fragment and records every start
                                ' element's name, e.g. <January /> adds "January | "; nothing
                                ' after Months is examined.
                                While reader1.Read
                                    If reader1.IsStartElement() Then
                                        selectedMonths = selectedMonths & reader1.Name & " | "
                                    End If
                                End While

                        End Select



                    End While
                Next
            ElseIf strScheduleType = "ScheduleByMonthDayOfWeek" Then
                Dim doc As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(reader)
                Dim elments = doc.Descendants("ScheduleByMonthDayOfWeek")
                For Each stris In elments
                    Dim reader1 As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(stris.ToString()))
                    reader1.Read()
                    reader1.ReadStartElement("ScheduleByMonthDayOfWeek")
                    ' Expected child order is Weeks, DaysOfWeek, Months. DaysOfWeek stops on the
                    ' Months element and leaves the reader there, so the next pass takes the
                    ' Months case, which reads to the end.
                    While reader1.MoveToContent() = System.Xml.XmlNodeType.Element
                        Select Case reader1.LocalName

                            Case "Weeks"
                                'Get the WeekParts
                                reader1.Read()
                                Dim lstWeekNumber As New List(Of Integer)
                                While (reader1.MoveToContent() = System.Xml.XmlNodeType.Element)
                                    If reader1.LocalName = "Week" Then
                                        Dim strWeek As String
                                        strWeek = reader1.ReadElementContentAsString()
                                        ' Week numbers 1 to 4 and "Last" get a name. Any other
                                        ' value is skipped without error.
                                        If (strWeek = "1") Then
                                            selectedWeekParts = selectedWeekParts & "First | "
                                        ElseIf (strWeek = "2") Then
                                            selectedWeekParts = selectedWeekParts & "Second | "
                                        ElseIf (strWeek = "3") Then
                                            selectedWeekParts = selectedWeekParts & "Third | "
                                        ElseIf (strWeek = "4") Then
                                            selectedWeekParts = selectedWeekParts & "Fourth | "
                                        ElseIf (strWeek = "Last") Then
                                            selectedWeekParts = selectedWeekParts & "Last | "
                                        End If
                                    End If
                                End While
                                ' Consumes the Weeks end tag so the reader stands on the next
                                ' sibling element.
                                reader1.ReadEndElement()
                            Case "DaysOfWeek"
                                While reader1.Read()
                                    ' Stopping on Months without reading past it hands that
                                    ' element to the outer loop.
                                    If Not reader1.LocalName = "Months" Then
                                        If reader1.LocalName = "Monday" Or reader1.LocalName = "Tuesday" Or reader1.LocalName = "Wednesday" Or reader1.LocalName = "Thursday" Or reader1.LocalName = "Friday" Or reader1.LocalName = "Saturday" Or reader1.LocalName = "Sunday" Then
                                            ' IsStartElement excludes end tags, so a day written
                                            ' as an open and close pair is recorded once.
                                            If reader1.IsStartElement() Then
                                                selectedWeekDays = selectedWeekDays & reader1.Name & " | "
                                            End If

                                        End If
                                    Else
                                        Exit While

                                    End If
                                End While
                            Case "Months"

                                While reader1.Read()
                                    If reader1.IsStartElement() Then
                                        selectedMonths = selectedMonths & reader1.Name & " | "

                                    End If

                                End While
                        End Select

                    End While

                Next
            ElseIf strScheduleType = "ScheduleByWeek" Then
                Dim doc As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(reader)
                Dim elments = doc.Descendants("ScheduleByWeek")
                For Each stris In elments
                    Dim reader1 As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(stris.ToString()))
                    ' Scans every node of the ScheduleByWeek fragment and keeps only weekday
                    ' element names, so WeeksInterval and other children are ignored; e.g. <Monday
                    ' /> and <Friday /> give "Monday | Friday | ".
                    While reader1.Read()
                        If reader1.LocalName = "Monday" Or reader1.LocalName = "Tuesday" Or reader1.LocalName = "Wednesday" Or reader1.LocalName = "Thursday" Or reader1.LocalName = "Friday" Or reader1.LocalName = "Saturday" Or reader1.LocalName = "Sunday" Then
                            If reader1.IsStartElement() Then
                                selectedWeekDays = selectedWeekDays & reader1.Name & " | "
                            End If
                        End If
                    End While
                Next

            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps a session state change type to ScheduleTaskSessionChangeState; a type without a Case
    ''' returns the enum's default value.
    ''' </summary>
    Private Function ReadSessionStateOfTaskSettings(ByVal InstanceType As _TASK_SESSION_STATE_CHANGE_TYPE)
        Dim strSessionChangeState As ScheduleTaskSessionChangeState
        Select Case InstanceType
            Case _TASK_SESSION_STATE_CHANGE_TYPE.TASK_CONSOLE_CONNECT
                strSessionChangeState = ScheduleTaskSessionChangeState.ConsoleConnect
            Case _TASK_SESSION_STATE_CHANGE_TYPE.TASK_CONSOLE_DISCONNECT
                strSessionChangeState = ScheduleTaskSessionChangeState.ConsoleDisconnect
            Case _TASK_SESSION_STATE_CHANGE_TYPE.TASK_REMOTE_CONNECT
                strSessionChangeState = ScheduleTaskSessionChangeState.RemoteConnect
            Case _TASK_SESSION_STATE_CHANGE_TYPE.TASK_REMOTE_DISCONNECT
                strSessionChangeState = ScheduleTaskSessionChangeState.RemoteDisconnect
            Case _TASK_SESSION_STATE_CHANGE_TYPE.TASK_SESSION_LOCK
                strSessionChangeState = ScheduleTaskSessionChangeState.SessionLock
            Case _TASK_SESSION_STATE_CHANGE_TYPE.TASK_SESSION_UNLOCK
                strSessionChangeState = ScheduleTaskSessionChangeState.SessionUnlock
        End Select
        Return strSessionChangeState
    End Function
#End Region

End Module
End Namespace
