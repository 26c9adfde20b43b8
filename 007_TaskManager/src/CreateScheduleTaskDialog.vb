' Lets the user set up or edit the schedule for one named task and saves it. The constructor loads
' any saved ScheduleTaskSettings for the task and fills the controls with defaults. OnShown then
' overwrites those defaults from the first saved trigger. Most control events rebuild the readable
' summary through DisplayScheduleDescription. On OK the dialog validates the input and may ask for
' a password, then copies the controls back into the same settings object. It then calls
' SaveSettings on that object and writes it as XML into the task's folder. The password and month
' dialogs receive that same settings instance.
Imports TaskManager.Dialogs
Imports Pelvera.Windows.Application
Imports System.IO
Imports System.Xml.Serialization
Imports QuanoVex
''' <summary>
''' Nearly all state lives in _scheduleSettings, and only its first trigger is ever read or edited
''' here.
''' </summary>
Public Class CreateScheduleTaskDialog

	''' <summary>
	''' The order matters: settings are loaded before the controls exist, and the defaults need both
	''' the loaded settings and the created controls.
	''' </summary>
	Public Sub New(ByVal taskName As String, ByVal tasktype As String)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitialiseOrLoad(taskName, tasktype)
		InitializeComponent()
		'Add any initialization after the InitializeComponent() call

		Me._taskName = taskName
        Me._taskType = tasktype
        ' This needs _scheduleSettings from InitialiseOrLoad and the controls from
        ' InitializeComponent, so it has to run last.
        InitializeDefaultScheduleSettings()

	End Sub

#Region "Private Variables"
    ''' <summary>
    ''' The next two fields hold the constructor arguments; _userName keeps the run-as account that
    ''' was last shown, so ValidateSchedule can tell when it was edited.
    ''' </summary>
    Private _taskType As String
    Private _taskName As String = String.Empty
    Private _userName As String
    Private _scheduleSettings As QuanoVex.ScheduleTaskSettings
    Private _IncrementalTask As Boolean
    Private _isFedAuthTask As Boolean

    ''' <summary>
    ''' Title used for every validation warning that ValidateSchedule shows.
    ''' </summary>
    Private messageBoxTitle As String = DialogResources.DeleteTitleStr
    ''' <summary>
    ''' Field initializers run right after MyBase.New and before InitializeComponent, so this keeps
    ''' whatever grpScheduleDaily refers to at that moment; InvalidateScheduleSettings checks for
    ''' Nothing before hiding it.
    ''' </summary>
    Private currentGroup As GroupBox = grpScheduleDaily
    Private scheduleDetailsFilePath As String = String.Empty
    Private _taskAccountName As String = String.Empty
#End Region

#Region "Protected/Private Methods"
    ''' <summary>
    ''' Runs after the constructor's defaults are in place, so the saved trigger values loaded here
    ''' win over the defaults.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)

        Me.TaskNameTextBox.Text = Me._taskName
        InitializeScheduleSettings()
    End Sub

    ''' <summary>
    ''' Returns the live object, not a copy made here; the child dialogs and the caller all see the
    ''' edits this dialog makes.
    ''' </summary>
    Public ReadOnly Property ScheduleSettings() As ScheduleTaskSettings
        Get
            Return Me._scheduleSettings
        End Get
    End Property

    Public ReadOnly Property IncrementalTask() As Boolean
        Get
            Return _IncrementalTask
        End Get
    End Property

    ''' <summary>
    ''' When True, InitializeScheduleSettings makes the run-as box read-only, so set it before the
    ''' form is shown.
    ''' </summary>
    Public Property FederatedTask() As Boolean
        Get
            Return _isFedAuthTask
        End Get
        Set(ByVal value As Boolean)
            _isFedAuthTask = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the settings as XML when the schedule is enabled and deletes the file when it is not.
    ''' Failures in either branch are logged and swallowed, so the caller never sees an exception.
    ''' </summary>
    Protected Sub SerializeScheduleTaskSettings(ByVal absoluteFilePath As String)

        If Me.ScheduleSettings.EnableSchedule Then
            ' An existing file is opened with Truncate so that an older, longer XML body leaves no
            ' trailing bytes. A missing file uses CreateNew. An empty path fails the FileStream
            ' constructor and is only logged.
            Try
                'If the file is exist, open it in edit mode else in create new file mode
                Dim fileMode As System.IO.FileMode = If(File.Exists(absoluteFilePath), FileMode.Truncate, FileMode.CreateNew)
                Using fileStream As System.IO.FileStream = New System.IO.FileStream(absoluteFilePath, fileMode)

                    'Get the serializer for ScheduleTaskSettings and serialize the file
                    Dim repoXmlSerializer As XmlSerializer = New XmlSerializer(GetType(QuanoVex.ScheduleTaskSettings))
                    repoXmlSerializer.Serialize(fileStream, Me._scheduleSettings)
                    fileStream.Close()
                End Using
            Catch ex As Exception
                'Log error message
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(DialogResources.ModuleName, DialogResources.CatchScheduleTaskSerializationFailure_51decde7_9b1d_4e0d_ac7e_8a85e2e0f638, DialogResources.SerializeSettingsSource, ex.Message, ex.StackTrace)
            End Try
        Else
            'Since the schedule setting is not enable, then if the corresponding file is exist, then delete it.
            Try
                ' When the schedule is disabled, any stale details file is removed so that no
                ' outdated schedule is left on disk.
                If File.Exists(absoluteFilePath) Then
                    File.Delete(absoluteFilePath)
                End If
            Catch ex As Exception
                'Log error message
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(DialogResources.ModuleName, DialogResources.CatchScheduleTaskSerializationFailure_51decde7_9b1d_4e0d_ac7e_8a85e2e0f638, DialogResources.DeleteSettingsSource, ex.Message, ex.StackTrace)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Builds _scheduleSettings for the task from whatever LoadScheduleSettings returns for that
    ''' name. Any exception is logged and construction continues.
    ''' </summary>
    Private Sub InitialiseOrLoad(ByVal taskName As String, ByVal tasktype As String)

        Dim taskNameAfterTransformation As String = String.Empty
        Try
            GetScheduleDetailsFilePath(taskName)
            _scheduleSettings = New ScheduleTaskSettings()
            _scheduleSettings.ScheduleTaskName = taskName
            ' If LoadScheduleSettings throws, this assignment never happens, so _scheduleSettings
            ' stays the fresh object that carries only the task name.
            _scheduleSettings = _scheduleSettings.LoadScheduleSettings(taskName)
            _scheduleSettings.ScheduleTaskDescription = DialogResources.DeleteTitleStr
            ' The loaded name is compared case-insensitively with the invariant culture, so
            ' "Backup" against "BACKUP" shows no message. An empty loaded name is taken as nothing
            ' saved and gets no message. Any other mismatch is reported and then replaced by the
            ' requested name.
            If Not String.IsNullOrEmpty(_scheduleSettings.ScheduleTaskName) AndAlso String.Compare(_scheduleSettings.ScheduleTaskName, taskName, True, System.Globalization.CultureInfo.InvariantCulture) <> 0 Then
                MessageBox.Show(DialogResources.OneLogicalVolumePerTaskStr & Pelvera.Windows.Application.Text.StringFormat.Quotes(taskName) & DialogResources.ReplacedWithStr, DialogResources.InformationStr, MessageBoxButtons.OK, MessageBoxIcon.Information)
                _scheduleSettings.ScheduleTaskName = taskName
            End If
        Catch ex As Exception
            'Log Error message
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(DialogResources.TaskModuleName, DialogResources.CatchFailedToInitializeTaskDetails_5bbcc260_eea2_4558_a2f7_b669a46c73e1, DialogResources.NewTaskInfoStr, DialogResources.TaskFailedToInitializeStr)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the runner action and the controls to a new-task state; OnShown later overwrites the
    ''' controls from a saved trigger if one exists.
    ''' </summary>
    Private Sub InitializeDefaultScheduleSettings()

        'Create default schedule option
        Dim scheduleTaskActions As List(Of ScheduleTaskAction) = New System.Collections.Generic.List(Of ScheduleTaskAction)()
        Dim scheduleTaskAction As ScheduleTaskAction = New ScheduleTaskAction()
        ' The runner gets the task name wrapped on both sides by the ScheduleSetting resource, and
        ' the runner path is the application folder plus the runner file name.
        ' SaveScheduleSettings rebuilds the same single action, replacing any list that was
        ' loaded.
        scheduleTaskAction.ScheduleTaskRunnerArguments = DialogResources.ScheduleSetting & _scheduleSettings.ScheduleTaskName & DialogResources.ScheduleSetting
        scheduleTaskAction.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & DialogResources.ScheduleTaskRunner
        scheduleTaskActions.Add(scheduleTaskAction)
        _scheduleSettings.Actions = scheduleTaskActions

        txtRunAs.Text = Environ(DialogResources.USERDOMAIN) & DialogResources.DomainUserSeparator & Environ(DialogResources.USERNAME)
        ' _userName mirrors the text box so that an unedited default does not count as a change in
        ' ValidateSchedule.
        _userName = Environ(DialogResources.USERDOMAIN) & DialogResources.DomainUserSeparator & Environ(DialogResources.USERNAME)

        ' Changing the index raises SelectedIndexChanged, which runs InvalidateScheduleSettings
        ' and shows the daily group.
        cmbScheduledTask.SelectedIndex = 0
        ' The default start is five minutes (300 seconds) from now.
        dtpStartTime.Value = DateAdd(DateInterval.Second, 300, DateTime.Now)
        nudDay.Value = CDec(CStr(1))
        nudWeek.Value = CDec(CStr(1))
        chkMon.Checked = True
        chkTue.Checked = False
        chkWed.Checked = False
        chkThu.Checked = False
        chkFri.Checked = False
        chkSat.Checked = False
        chkSun.Checked = False
        optDay.Checked = True
        nudMonthDay.Value = CDec(CStr(1))
        cmbWeekPart.SelectedIndex = 0
        cmbDayOfWeek.SelectedIndex = 0
        dtpOnce.Value = Now
        nudIdle.Value = CDec(CStr(10))

    End Sub

    ''' <summary>
    ''' Builds TasksFolderPath\taskName\ScheduleDetailsFile; for a task named "Backup" that is the
    ''' Backup subfolder of the tasks folder plus the details file name.
    ''' </summary>
    Private Function GetScheduleDetailsFilePath(ByVal taskName As String) As String

        Dim scheduleDetailsFilePath As String = Pelvera.DMS.TaskManager.TasksFolderPath
        Try
            scheduleDetailsFilePath = System.IO.Path.Combine(scheduleDetailsFilePath, taskName)
            scheduleDetailsFilePath = System.IO.Path.Combine(scheduleDetailsFilePath, DialogResources.ScheduleDetailsFile)
        Catch ex As Exception
            'Log Error message
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(DialogResources.ModuleName, DialogResources.CatchFailedToGetScheduleDetailsFilePath_dddb1bf1_c499_4ffd_8f91_4aa481c34f3e, scheduleDetailsFilePath, ex.Message)
            ' If combining throws (for example on a Nothing task name) the error is logged and an
            ' empty path is returned, which SerializeScheduleTaskSettings then fails on and logs.
            scheduleDetailsFilePath = String.Empty
        End Try

        Return scheduleDetailsFilePath
    End Function

    ''' <summary>
    ''' Parses a time string using the resource format and the invariant culture, reading the result
    ''' as local time.
    ''' </summary>
    Private Function ParseStartTime(ByVal timeValue As String) As DateTime
        Dim d As DateTime = DateTime.Now
        Try
            ' Any parse failure falls back to the current time instead of throwing.
            d = DateTime.ParseExact(timeValue, DialogResources.StartTimeParseFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeLocal)
        Catch ex As Exception
            d = DateTime.Now
        End Try
        Return d
    End Function

    ''' <summary>
    ''' Moves the first saved trigger into the controls. All exceptions are logged, so a partly
    ''' filled form may still be shown.
    ''' </summary>
    Private Sub InitializeScheduleSettings()
        Try
            ' Or evaluates both sides. The flag is True when the schedule is disabled or when the
            ' OS major version is 6 or higher (Windows Vista or later).
            _scheduleSettings.HasPasswordChanged = ((Not _scheduleSettings.EnableSchedule) Or (System.Environment.OSVersion.Version.Major >= 6))

            If _scheduleSettings.Triggers IsNot Nothing Then
                If _scheduleSettings.Triggers.Count > 0 Then

                    ' Only the first trigger is shown; any others are left untouched.
                    Dim scheduleTaskTrigger As QuanoVex.ScheduleTrigger = _scheduleSettings.Triggers.FirstOrDefault()

                    If scheduleTaskTrigger IsNot Nothing Then
                        Dim StartTime As Object = scheduleTaskTrigger.StartDateTime

                        ' A disabled schedule is shown as run-once, whatever type was stored.
                        If _scheduleSettings.EnableSchedule = False Then
                            scheduleTaskTrigger.ScheduleRunType = ScheduleTaskRunType.RunOnce
                        End If

                        txtRunAs.Text = _scheduleSettings.UserName
                        ' _userName gets the loaded account as well, so only edits made after
                        ' loading trigger the password prompt.
                        txtRunAs.ReadOnly = FederatedTask
                        _userName = _scheduleSettings.UserName

                        ' Run types after RunMonthly are shifted down by one, so the value right
                        ' after RunMonthly lands on the same combo entry as RunMonthly. For
                        ' example, if RunMonthly were 2, values 2 and 3 both select index 2, and 4
                        ' selects index 3.
                        If (scheduleTaskTrigger.ScheduleRunType > ScheduleTaskRunType.RunMonthly) Then
                            cmbScheduledTask.SelectedIndex = CInt(scheduleTaskTrigger.ScheduleRunType) - 1
                        Else
                            cmbScheduledTask.SelectedIndex = scheduleTaskTrigger.ScheduleRunType
                        End If

                        ' The start time is set after the combo index, because changing the index
                        ' re-enables or disables this picker.
                        dtpStartTime.Value = CDate(StartTime)

                        Select Case scheduleTaskTrigger.ScheduleRunType
                            Case ScheduleTaskRunType.RunDaily
                                nudDay.Value = CDec(scheduleTaskTrigger.DaysInterval)

                            Case ScheduleTaskRunType.RunWeekly
                                'Set intervals
                                nudWeek.Value = CDec(scheduleTaskTrigger.WeeksInterval)
                                'Set Weekdays
                                Dim selectedWeekdays As String = scheduleTaskTrigger.SelectedWeekDays.ToUpper()
                                ' Each day is matched by looking for its upper-cased checkbox
                                ' caption inside the stored day string. With the stored days "SUN"
                                ' and "MON", only the boxes captioned Sun and Mon end up checked.
                                chkMon.Checked = selectedWeekdays.IndexOf(chkMon.Text.ToUpper()) > -1
                                chkTue.Checked = selectedWeekdays.IndexOf(chkTue.Text.ToUpper()) > -1
                                chkWed.Checked = selectedWeekdays.IndexOf(chkWed.Text.ToUpper()) > -1
                                chkThu.Checked = selectedWeekdays.IndexOf(chkThu.Text.ToUpper()) > -1
                                chkFri.Checked = selectedWeekdays.IndexOf(chkFri.Text.ToUpper()) > -1
                                chkSat.Checked = selectedWeekdays.IndexOf(chkSat.Text.ToUpper()) > -1
                                chkSun.Checked = selectedWeekdays.IndexOf(chkSun.Text.ToUpper()) > -1

                            Case ScheduleTaskRunType.RunMonthly
                                optDay.Checked = True
                                ' Called explicitly so that the enabled state of the day spinner
                                ' and the week-part combos is correct even when optDay was already
                                ' checked and raised no event.
                                InvalidateScheduleTaskMonthly()
                                nudMonthDay.Value = CDec(scheduleTaskTrigger.DaysOfMonth)

                            Case ScheduleTaskRunType.RunMonthlyDayOfWeek
                                optWeekPart.Checked = True
                                InvalidateScheduleTaskMonthly()

                                ' The separator is stripped so the stored text can be matched as a
                                ' single value in each combo.
                                Dim weekPart As Object = scheduleTaskTrigger.SelectedWeekParts.Replace(DialogResources.ScheduleSeparator, String.Empty)
                                Dim weekDay As Object = scheduleTaskTrigger.SelectedWeekDays.Replace(DialogResources.ScheduleSeparator, String.Empty)
                                cmbWeekPart.SelectedValue = weekPart
                                cmbDayOfWeek.SelectedValue = weekDay

                            Case ScheduleTaskRunType.RunOnce
                                dtpOnce.Value = CDate(StartTime)

                            Case ScheduleTaskRunType.RunOnIdle
                                nudIdle.Value = CDec(_scheduleSettings.IdleInterval)

                        End Select

                    End If
                End If

                ' Runs whenever a trigger list exists, even an empty one, so the label always
                ' reflects the current controls.
                DisplayScheduleDescription()
            End If

        Catch ex As Exception
            'Log error
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(DialogResources.ModuleName, DialogResources.CatchFailedToInitializeScheduleSettings_5fd8161b_d452_4875_b2b4_4df69c950625, ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the group for the selected run type and hides the previously shown one, so only one
    ''' group is visible at a time.
    ''' </summary>
    Private Sub InvalidateScheduleSettings()
        Dim e As Boolean = True
        ' Hiding happens before currentGroup is reassigned; otherwise the old group would stay on
        ' screen.
        If (Me.currentGroup IsNot Nothing) Then
            Me.currentGroup.Visible = False
        End If
        Select Case cmbScheduledTask.SelectedIndex
            Case 0
                currentGroup = grpScheduleDaily
            Case 1
                currentGroup = grpScheduleWeekly
            Case 2
                currentGroup = grpScheduleMonthly
            Case 3
                currentGroup = grpScheduleOnce
            ' Indices 4 and 5 have no options group, so nothing is shown after the old group is
            ' hidden.
            Case 4, 5
                currentGroup = Nothing
            Case 6
                currentGroup = grpScheduleIdle
        End Select

        ' Start time and the advanced button apply only to indices 0 to 3. If SelectedIndex is -1
        ' or above 6, neither Select matches, so the old group is shown again and the controls
        ' stay enabled.
        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2, 3
                e = True
            Case 4, 5, 6
                e = False
        End Select
        lblStartTime.Enabled = e
        dtpStartTime.Enabled = e
        cmdAdvanced.Enabled = e

        If (currentGroup IsNot Nothing) Then
            currentGroup.Visible = True
            currentGroup.BringToFront()
            currentGroup.Enabled = True
        End If

        DisplayScheduleDescription()

    End Sub

    ''' <summary>
    ''' Checks, in order: run-as account, weekly days, monthly day, then the password. The first
    ''' failure shows a warning and returns False.
    ''' </summary>
    Private Function ValidateSchedule() As Boolean

        If txtRunAs.Text.Trim.Length = 0 Then
            MessageBox.Show(DialogResources.UserNameEmptyStr, messageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' if any one of the date, week, month validation without days team completes return false.
        If Not (ValidateWeeklySettings() <> 0) Then
            MessageBox.Show(DialogResources.WeekDayMustBeSelectedStr, messageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' Both helper results use -1 for "not this run type", 0 for "failed" and 1 for "passed",
        ' so only 0 rejects here.
        If Not (ValidateMonthlySettings() <> 0) Then
            MessageBox.Show(DialogResources.MonthStr, messageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' The password dialog opens when the run-as text was edited, when the stored account
        ' differs from the last one shown, or when no password is stored. Its OK or Cancel result
        ' becomes the validation result.
        If ((txtRunAs.Text.Trim <> _userName) Or (_scheduleSettings.UserName <> _userName) Or (String.IsNullOrEmpty(_scheduleSettings.Password))) Then
            Using SchedulePasswordDialog As SchedulePasswordDialog = New SchedulePasswordDialog(Me._scheduleSettings)
                If SchedulePasswordDialog.ShowDialog(Me.FindForm()) = DialogResult.OK Then
                    Return True
                Else
                    Return False
                End If
            End Using
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns -1 unless Weekly is selected; otherwise returns 1 if at least one day is checked and
    ''' 0 if none is.
    ''' </summary>
    Private Function ValidateWeeklySettings() As Integer
        If cmbScheduledTask.Text = DialogResources.ScheduleTaskRunTypeWeekly Then
            Return CInt(IIf(chkMon.Checked OrElse chkTue.Checked OrElse chkWed.Checked OrElse chkThu.Checked OrElse chkFri.Checked OrElse chkSat.Checked OrElse chkSun.Checked, 1, 0))
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns -1 unless the monthly day-of-month option is selected. Otherwise it returns 1 if the
    ''' chosen day is a real date in at least one selected month of the current year. It returns 0
    ''' when no month fits, or when there is no trigger or no month list.
    ''' </summary>
    Private Function ValidateMonthlySettings() As Integer
        If cmbScheduledTask.Text = DialogResources.ScheduleTaskRunTypeMonthly And optDay.Checked Then
            Dim booleanWeek As Boolean = True
            If _scheduleSettings.Triggers IsNot Nothing AndAlso _scheduleSettings.Triggers.Count > 0 Then
                Dim scheduleTaskTrigger As Object = _scheduleSettings.Triggers(0)
                If scheduleTaskTrigger.SelectedMonths IsNot Nothing Then
                    ' Months come from the first trigger and are split on "|".
                    Dim monthsArray As String() = scheduleTaskTrigger.SelectedMonths.Split(New Char() {"|"c})
                    Dim monthnumber As Integer
                    For monthnumber = 0 To monthsArray.Length - 1 Step 1
                        ' The test is culture-dependent IsDate on "<day> <month> <current year>".
                        ' Day 31 with only February and April selected fails; adding January
                        ' passes. Day 29 with only February passes only in a leap year.
                        If IsDate(Me.nudMonthDay.Text + DialogResources.SpaceString + Trim(monthsArray(monthnumber)) + DialogResources.SpaceString + CStr(Year(Now))) Then
                            Exit For
                        End If
                    Next monthnumber
                    ' After Exit For the counter is below the length; after a full loop it equals
                    ' the length, which means no month matched.
                    If monthnumber > monthsArray.Length - 1 Then
                        booleanWeek = False
                    End If
                    Return CInt(IIf(booleanWeek, 1, 0))
                End If
            End If
        Else
            Return -1
        End If
        ' Reached when monthly-by-day has no trigger or no month list, so ValidateSchedule rejects
        ' it.
        Return 0
    End Function

    ''' <summary>
    ''' Refreshes the summary, then enables either the day spinner or the week-part and weekday
    ''' combos, never both.
    ''' </summary>
    Private Sub InvalidateScheduleTaskMonthly()
        Dim day As Boolean = Me.optDay.Checked
        DisplayScheduleDescription()

        Me.nudMonthDay.Enabled = day

        Me.cmbDayOfWeek.Enabled = Not day
        ' Disabled combos also get the Control background so they look greyed out; enabled ones
        ' get the Window background.
        Me.cmbDayOfWeek.BackColor = CType(IIf(Not day, SystemColors.Window, SystemColors.Control), Color)

        Me.cmbWeekPart.Enabled = Not day
        Me.cmbWeekPart.BackColor = CType(IIf(Not day, SystemColors.Window, SystemColors.Control), Color)
    End Sub

    ''' <summary>
    ''' Rebuilds lblScheduleDescription from the first trigger's repeat, month and end-date data
    ''' plus the current control values. With no trigger list the label is cleared; with an empty
    ''' list it is also cleared.
    ''' </summary>
    Private Sub DisplayScheduleDescription()
        Try
            Dim selectedText As String
            Dim scheduleDescription As String = ""

            If _scheduleSettings.Triggers IsNot Nothing Then
                If _scheduleSettings.Triggers.Count > 0 Then
                    Dim scheduleTaskTrigger As QuanoVex.ScheduleTrigger = _scheduleSettings.Triggers(0)
                    ' The time prefix is built only for indices 0 to 3; the idle, logon and
                    ' idle-time texts below replace it completely.
                    If cmbScheduledTask.SelectedIndex < 4 Then
                        If scheduleTaskTrigger.IsRepeated Then
                            'Either once in given time interval or incremental daily/monthly/weekly.
                            scheduleDescription = DialogResources.ReexecutesEveryText
                            ' The repeat values are treated as minutes. 120 is shown as "2" plus
                            ' the hour text, while 90 stays "90" plus the minute text.
                            If CDbl(scheduleTaskTrigger.RepeatCount) Mod 60 = 0 Then
                                scheduleDescription &= CType(CDbl(scheduleTaskTrigger.RepeatCount) / 60, String) & DialogResources.HourStr
                            Else
                                scheduleDescription &= scheduleTaskTrigger.RepeatCount & DialogResources.MinuteStr
                            End If
                            scheduleDescription &= DialogResources.StarInExecutingScheduleTasksOn
                            scheduleDescription &= Me.dtpStartTime.Value.ToShortTimeString & DialogResources.ScheduleExecutionDuration
                            If CDbl(scheduleTaskTrigger.RepeatDuration) Mod 60 = 0 Then
                                scheduleDescription = scheduleDescription & CType(CDbl(scheduleTaskTrigger.RepeatDuration) / 60, String) & DialogResources.HourStr
                            Else
                                scheduleDescription = scheduleDescription & scheduleTaskTrigger.RepeatDuration & DialogResources.MinuteStr
                            End If
                        Else
                            ' Without repetition the prefix is just the run-at text plus the start
                            ' time in the resource format.
                            scheduleDescription = DialogResources.RunAtStr
                            Dim dateTime As String = dtpStartTime.Value.ToString(DialogResources.TimeFormatUppercaseH)
                            scheduleDescription = scheduleDescription + dateTime
                        End If
                    End If

                    ' Branches on the visible combo text, so the resource strings must match the
                    ' combo items exactly.
                    Select Case cmbScheduledTask.Text
                        Case DialogResources.ScheduleTaskRunTypeDaily
                            scheduleDescription = scheduleDescription + DialogResources.EveryStr
                            ' Day interval 1 uses the singular text; 3 gives "3" plus the plural
                            ' days text.
                            If (Val(nudDay.Value) = 1) Then
                                scheduleDescription = scheduleDescription + DialogResources.SingleDayStr
                            Else
                                scheduleDescription = scheduleDescription + CStr(Val(nudDay.Value)) + DialogResources.DaysStr
                            End If
                        Case DialogResources.ScheduleTaskRunTypeWeekly
                            selectedText = String.Empty

                            ' Checked captions are joined from Sunday to Saturday, with the
                            ' separator added only after the first. If no day is checked, nothing
                            ' is appended.
                            selectedText = IIf(chkSun.Checked, chkSun.Text, "")
                            selectedText = selectedText & IIf(chkMon.Checked, IIf(Not (selectedText = String.Empty), DialogResources.TaskDescriptionString, "") & chkMon.Text, "")
                            selectedText = selectedText & IIf(chkTue.Checked, IIf(Not (selectedText = String.Empty), DialogResources.TaskDescriptionString, "") & chkTue.Text, "")
                            selectedText = selectedText & IIf(chkWed.Checked, IIf(Not (selectedText = String.Empty), DialogResources.TaskDescriptionString, "") & chkWed.Text, "")
                            selectedText = selectedText & IIf(chkThu.Checked, IIf(Not (selectedText = String.Empty), DialogResources.TaskDescriptionString, "") & chkThu.Text, "")
                            selectedText = selectedText & IIf(chkFri.Checked, IIf(Not (selectedText = String.Empty), DialogResources.TaskDescriptionString, "") & chkFri.Text, "")
                            selectedText = selectedText & IIf(chkSat.Checked, IIf(Not (selectedText = String.Empty), DialogResources.TaskDescriptionString, "") & chkSat.Text, "")

                            If selectedText <> "" Then
                                scheduleDescription = scheduleDescription & DialogResources.EveryStr & selectedText & DialogResources.WeeksStr
                                If (Val(nudWeek.Value) = 1) Then
                                    scheduleDescription = scheduleDescription & DialogResources.WeekStr
                                Else
                                    scheduleDescription = scheduleDescription + CStr(Val(nudWeek.Value)) & DialogResources.ScheduleIntervalWeeks
                                End If
                            End If

                        Case DialogResources.ScheduleTaskRunTypeMonthly
                            scheduleDescription = scheduleDescription + DialogResources.EveryMonthStr
                            If optDay.Checked = True Then
                                scheduleDescription = scheduleDescription + DialogResources.DayStr + CStr(Val(nudMonthDay.Value))
                            ElseIf optWeekPart.Checked = True Then
                                scheduleDescription = scheduleDescription + DialogResources.TheStr + LCase(cmbWeekPart.Text) + DialogResources.OnStr + cmbDayOfWeek.Text.Substring(0, 3)
                            End If
                            ' The all-months text is the default. A list with fewer than 12
                            ' entries is replaced by the proper-cased first three letters of each
                            ' name, so "JANUARY|MARCH" becomes "Jan" and "Mar" joined by the
                            ' separator.
                            selectedText = DialogResources.OfRowStr
                            Dim selectedMonths As String() = scheduleTaskTrigger.SelectedMonths.Split("|"c)
                            If (selectedMonths.Length < 12) Then
                                selectedText = String.Empty
                                For Each month As String In selectedMonths
                                    If Not (String.IsNullOrWhiteSpace(month)) Then
                                        ' A month entry shorter than three characters throws here;
                                        ' the outer handler logs it and the label keeps its
                                        ' previous text.
                                        selectedText = selectedText & (IIf(Not (selectedText = String.Empty), DialogResources.TaskDescriptionString, "") & StrConv(month.Trim.Substring(0, 3), VbStrConv.ProperCase))
                                    End If
                                Next
                            End If
                            scheduleDescription = scheduleDescription + DialogResources.InStr + selectedText

                        Case DialogResources.ScheduleTaskRunTypeOnce
                            scheduleDescription = scheduleDescription & DialogResources.At + dtpOnce.Value.ToShortDateString()

                        ' These three run types overwrite the whole description with a fixed
                        ' resource text.
                        Case DialogResources.ScheduleTaskRunTypeIdle
                            scheduleDescription = DialogResources.TaskStartsEveryIdleTime

                        Case DialogResources.ScheduleTaskRunTypeLogon
                            scheduleDescription = DialogResources.TaskScheduledToRunIfLogonDescription

                        Case DialogResources.ScheduleTaskRunTypeIdleTime
                            scheduleDescription = DialogResources.TaskRunsAfterIdleTimeDescription
                    End Select

                    ' The date suffix has its own handler, so a failure here is logged while the
                    ' text built so far is still shown.
                    Try

                        ' Only daily, weekly and monthly get the start date and end date appended.
                        If cmbScheduledTask.SelectedIndex < 3 Then

                            If Not (scheduleTaskTrigger.StartDateTime.ToString = "") Then
                                Dim dtStartTime As String = scheduleTaskTrigger.StartDateTime.ToString(DialogResources.TimeFormatUppercaseH)
                                scheduleDescription = scheduleDescription + DialogResources.At + scheduleTaskTrigger.StartDateTime.ToShortDateString()
                            End If

                            If Not (scheduleTaskTrigger.StartDateTime.ToString = "") Then
                                ' An end date is appended only when HasEndDate is set and
                                ' EndDateTime is neither empty nor the zero date. It must also
                                ' fall on or after the start day, so an end on the start day
                                ' itself still shows.
                                If scheduleTaskTrigger.HasEndDate And Not scheduleTaskTrigger.EndDateTime = Nothing And Not scheduleTaskTrigger.EndDateTime = CDate(DialogResources.ZeroString) Then
                                    If DateDiff(DateInterval.Day, scheduleTaskTrigger.StartDateTime, scheduleTaskTrigger.EndDateTime) >= 0 And scheduleTaskTrigger.HasEndDate Then
                                        Dim dtEndTime As String = scheduleTaskTrigger.EndDateTime.ToString(DialogResources.TimeFormatUppercaseH)
                                        scheduleDescription = scheduleDescription + DialogResources.UntilStr + dtEndTime
                                    End If
                                End If
                            End If

                        End If
                    Catch ex As Exception
                        'Log Error message
                        Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(DialogResources.ModuleName, DialogResources.CatchScheduleTaskDescriptionGenerationFailure_9204fea0_1eef_4cb6_a832_49a54178f23b, DialogResources.DisplayDescriptionSource, ex.Message)
                    End Try

                End If
            End If

            ' Assigned once at the end, so an exception earlier in the outer block leaves the
            ' previous text in place.
            lblScheduleDescription.Text = scheduleDescription
        Catch ex As Exception
            'Log Error message
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(DialogResources.ModuleName, DialogResources.CatchScheduleTaskDescriptionGenerationFailure_9204fea0_1eef_4cb6_a832_49a54178f23b, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the controls into _scheduleSettings and its first trigger. It always marks the
    ''' schedule as enabled, so the later EnableSchedule checks in cmdOK_Click and
    ''' SerializeScheduleTaskSettings are always true on that path.
    ''' </summary>
    Private Sub SaveScheduleSettings()

        Dim selectedWeekDays As String

        Dim scheduleTaskActions As List(Of ScheduleTaskAction) = New List(Of ScheduleTaskAction)
        Dim scheduleTaskAction As ScheduleTaskAction = New ScheduleTaskAction()
        scheduleTaskAction.ScheduleTaskRunnerArguments = DialogResources.ScheduleSetting & _scheduleSettings.ScheduleTaskName & DialogResources.ScheduleSetting
        scheduleTaskAction.ScheduleTaskRunnerAbsolutePath = Application.StartupPath & DialogResources.ScheduleTaskRunner
        scheduleTaskActions.Add(scheduleTaskAction)
        _scheduleSettings.Actions = scheduleTaskActions

        _scheduleSettings.EnableSchedule = True

        ' A blank run-as box keeps the previously stored account.
        If txtRunAs.Text <> "" Then
            _scheduleSettings.UserName = txtRunAs.Text
        End If

        Dim scheduleTaskTriggers As List(Of ScheduleTrigger) = New List(Of ScheduleTrigger)
        Dim scheduleTaskTrigger As ScheduleTrigger = New ScheduleTrigger()
        ' The existing first trigger is reused so that fields this form does not edit, such as
        ' months, repeat and end date, are kept.
        If _scheduleSettings.Triggers IsNot Nothing AndAlso _scheduleSettings.Triggers.Count > 0 Then
            scheduleTaskTrigger = _scheduleSettings.Triggers(0)
        End If

        scheduleTaskTrigger.EnableSchedule = True

        Select Case cmbScheduledTask.Text

            Case DialogResources.ScheduleTaskRunTypeDaily
                scheduleTaskTrigger.ScheduleRunType = ScheduleTaskRunType.RunDaily
                scheduleTaskTrigger.DaysInterval = CInt(Val(nudDay.Value))

            Case DialogResources.ScheduleTaskRunTypeWeekly
                scheduleTaskTrigger.ScheduleRunType = ScheduleTaskRunType.RunWeekly

                scheduleTaskTrigger.WeeksInterval = Convert.ToInt32(nudWeek.Value)

                selectedWeekDays = String.Empty

                ' Days are stored as resource abbreviations joined by ScheduleSeparator and
                ' upper-cased. InitializeScheduleSettings reads them back by matching checkbox
                ' captions.
                selectedWeekDays = IIf(chkSun.Checked, DialogResources.SunStr, "")

                selectedWeekDays = selectedWeekDays & IIf(chkMon.Checked, IIf(Not (selectedWeekDays = String.Empty), DialogResources.ScheduleSeparator, "") & DialogResources.MonStr, "")
                selectedWeekDays = selectedWeekDays & IIf(chkTue.Checked, IIf(Not (selectedWeekDays = String.Empty), DialogResources.ScheduleSeparator, "") & DialogResources.TueStr, "")
                selectedWeekDays = selectedWeekDays & IIf(chkWed.Checked, IIf(Not (selectedWeekDays = String.Empty), DialogResources.ScheduleSeparator, "") & DialogResources.WedStr, "")
                selectedWeekDays = selectedWeekDays & IIf(chkThu.Checked, IIf(Not (selectedWeekDays = String.Empty), DialogResources.ScheduleSeparator, "") & DialogResources.ThuStr, "")
                selectedWeekDays = selectedWeekDays & IIf(chkFri.Checked, IIf(Not (selectedWeekDays = String.Empty), DialogResources.ScheduleSeparator, "") & DialogResources.FriStr, "")
                selectedWeekDays = selectedWeekDays & IIf(chkSat.Checked, IIf(Not (selectedWeekDays = String.Empty), DialogResources.ScheduleSeparator, "") & DialogResources.SatStr, "")

                scheduleTaskTrigger.SelectedWeekDays = selectedWeekDays.ToUpper

            Case DialogResources.ScheduleTaskRunTypeMonthly
                ' optDay saves a day number; otherwise the week-part and weekday texts are saved
                ' instead.
                If optDay.Checked Then
                    scheduleTaskTrigger.ScheduleRunType = ScheduleTaskRunType.RunMonthly
                    scheduleTaskTrigger.DaysOfMonth = CStr(Val(nudMonthDay.Value))
                Else
                    scheduleTaskTrigger.ScheduleRunType = ScheduleTaskRunType.RunMonthlyDayOfWeek
                    scheduleTaskTrigger.SelectedWeekParts = cmbWeekPart.Text
                    scheduleTaskTrigger.SelectedWeekDays = cmbDayOfWeek.Text
                End If

            Case DialogResources.ScheduleTaskRunTypeOnce
                scheduleTaskTrigger.ScheduleRunType = ScheduleTaskRunType.RunOnce
                scheduleTaskTrigger.StartDateTime = dtpOnce.Value

            Case DialogResources.ScheduleTaskRunTypeIdle
                scheduleTaskTrigger.ScheduleRunType = ScheduleTaskRunType.RunAtStartup

            Case DialogResources.ScheduleTaskRunTypeLogon
                scheduleTaskTrigger.ScheduleRunType = ScheduleTaskRunType.RunAtLogon

            Case DialogResources.ScheduleTaskRunTypeIdleTime
                scheduleTaskTrigger.ScheduleRunType = ScheduleTaskRunType.RunOnIdle
                _scheduleSettings.IdleInterval = CStr(nudIdle.Value)

        End Select

        ' The start is rebuilt from a date plus the time in dtpStartTime. Indices 4 to 6 keep
        ' whatever StartDateTime the trigger already had.
        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2

                Dim todayDate As Date = Date.Today.Date
                Dim selectedDate As String = dtpStartTime.Value.ToString(DialogResources.TimeFormatUppercaseH)

                ' The time string is formatted with the resource format and parsed with
                ' Convert.ToDateTime under the current culture. For daily, weekly and monthly the
                ' date part is always today.
                Dim dateTimeObject As Date = Convert.ToDateTime(String.Format(DialogResources.DateTimeFormat, todayDate.ToShortDateString, selectedDate))
                scheduleTaskTrigger.StartDateTime = dateTimeObject

            ' For run-once this overwrites the value set above: the date comes from dtpOnce and
            ' the time from dtpStartTime. A dtpOnce of 09:00 with a start time of 14:30 stores
            ' dtpOnce's day at 14:30.
            Case 3
                Dim todayDate As Date = dtpOnce.Value.Date
                Dim selectedDate As String = dtpStartTime.Value.ToString(DialogResources.TimeFormatUppercaseH)

                Dim dateTimeObject As Date = Convert.ToDateTime(String.Format(DialogResources.DateTimeFormat, todayDate.ToShortDateString, selectedDate))
                scheduleTaskTrigger.StartDateTime = dateTimeObject

        End Select

        ' The list is replaced only when it was missing or empty; otherwise the edits were made on
        ' the object taken from Triggers(0), and the list is not replaced.
        If _scheduleSettings.Triggers Is Nothing OrElse _scheduleSettings.Triggers.Count = 0 Then
            scheduleTaskTriggers.Add(scheduleTaskTrigger)
            _scheduleSettings.Triggers = scheduleTaskTriggers
        End If

    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Validates, saves, serializes and closes with OK. Any exception is shown in a message box and
    ''' the dialog stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try
            If ValidateSchedule() Then
                ' A password must be on the settings by now, set either earlier or through the
                ' password dialog in ValidateSchedule.
                If Not String.IsNullOrWhiteSpace(_scheduleSettings.Password) Then
                    _scheduleSettings.ScheduleTaskName = Me._taskName
                    SaveScheduleSettings()

                    Dim erroMessage As Object = String.Empty
                    If _scheduleSettings.EnableSchedule Then

                        ' SaveSettings reports problems through erroMessage. A non-empty message
                        ' is shown, but the flow still goes on to write the file and close.
                        _scheduleSettings.SaveSettings(erroMessage)
                        If Not System.String.IsNullOrEmpty(erroMessage) Then
                            MessageBox.Show(DialogResources.RegisterTaskScheduleFailure + erroMessage, DialogResources.InformationStr, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If

                    End If

                    ' The details path is rebuilt from the task name that was passed to the
                    ' constructor.
                    SerializeScheduleTaskSettings(GetScheduleDetailsFilePath(Me._taskName))

                    ' Setting DialogResult on a modal form closes it.
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK

                Else
                    MessageBox.Show(DialogResources.IncorrectPswdUserNameStr, DialogResources.MessageTitleStr, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

        Catch ex As Exception
            ' The exception text is shown with the information icon, and DialogResult is not set.
            MessageBox.Show(ex.Message, DialogResources.ErrorStr, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Lets the user enter a password without validating; on OK the settings are marked as having a
    ''' changed password.
    ''' </summary>
    Private Sub cmdPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPassword.Click

        Using SchedulePasswordDialog As SchedulePasswordDialog = New SchedulePasswordDialog(Me._scheduleSettings)
            If SchedulePasswordDialog.ShowDialog(Me.FindForm()) = DialogResult.OK Then
                Me.Refresh()
                _scheduleSettings.HasPasswordChanged = True
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Every run-type change re-selects the visible group and refreshes the summary.
    ''' </summary>
    Private Sub cmbScheduledTask_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
        InvalidateScheduleSettings()
    End Sub

    ''' <summary>
    ''' The month dialog works on the same settings object.
    ''' </summary>
    Private Sub cmdSelectMonths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click

        Using ScheduleMonthOptionsDialog As ScheduleMonthOptionsDialog = New ScheduleMonthOptionsDialog(Me._scheduleSettings)
            ' DoDataExchange is called with True before the dialog is shown, and with False only
            ' after OK; Cancel skips both the second call and the summary refresh.
            ScheduleMonthOptionsDialog.DoDataExchange(True)

            If ScheduleMonthOptionsDialog.ShowDialog(Me.FindForm()) = DialogResult.OK Then
                ScheduleMonthOptionsDialog.DoDataExchange(False)
                DisplayScheduleDescription()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Checking or unchecking any weekday only refreshes the summary; the trigger is not updated
    ''' until OK.
    ''' </summary>
    Private Sub WeekDayCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFri.CheckedChanged, chkMon.CheckedChanged, chkSat.CheckedChanged, chkSun.CheckedChanged, chkThu.CheckedChanged, chkTue.CheckedChanged, chkWed.CheckedChanged
        DisplayScheduleDescription()
    End Sub

    Private Sub nudOptions_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudWeek.ValueChanged, nudIdle.ValueChanged, nudMonthDay.ValueChanged, nudDay.ValueChanged
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Reads Text and DecimalPlaces late-bound through the Object parameter.
    ''' </summary>
    Private Sub nudDay_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudWeek.KeyPress, nudIdle.KeyPress, nudMonthDay.KeyPress, nudDay.KeyPress
        ' A digit is swallowed when the text length equals DecimalPlaces. With DecimalPlaces 2 and
        ' the text "12", another digit key is ignored.
        If sender.Text.Length = sender.DecimalPlaces And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If

    End Sub

    Private Sub dtpStartTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpStartTime.ValueChanged
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Also refreshes when a key is released, as well as on ValueChanged.
    ''' </summary>
    Private Sub dtpStartTime_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStartTime.KeyUp
        DisplayScheduleDescription()
    End Sub

    Private Sub cmbWeekPartDay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDayOfWeek.SelectedIndexChanged, cmbWeekPart.SelectedIndexChanged
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Either radio button toggles which monthly controls are enabled.
    ''' </summary>
    Private Sub optWeekPartDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWeekPart.CheckedChanged, optDay.CheckedChanged
        InvalidateScheduleTaskMonthly()
    End Sub
#End Region

End Class
