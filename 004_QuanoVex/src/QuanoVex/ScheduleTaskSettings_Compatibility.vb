' Copies the same task settings between this object and an XML file, and reads a registered task
' back into a new object. Export fills serializable RegistrationInfo, Settings, Trigger, Actions
' and Principals objects from this object's properties and writes them as one TaskSettings
' document. Import deserializes that document and copies each part back into the properties, and
' one variant then calls SaveSettings. Durations stay in UI text such as "2 Hours" in the file;
' the conversion to PT2H happens only when SaveSettings builds the COM definition. Most helpers
' swallow their own exceptions, so an error ends only the helper it occurs in and is not reported.
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.Serialization

Namespace QuanoVex
Partial Public Class ScheduleTaskSettings
#Region "Public Function"

	''' <summary>
	''' Saves the Setting Information into a File
	''' </summary>
	''' <param name="XMLPath">XML File to hold the Settings</param>
	''' <remarks>Reads the scheduled task and writes it to an XML file</remarks>
	Public Sub SaveTaskSettingsToXMLFile(ByVal XMLPath As String)
		Dim xmlser As New XmlSerializer(GetType(TaskSettings))
		' The writer is opened only after the existence check, so XMLPath is left untouched when
		' the task is not registered.
		Dim xmlwrite As IO.StreamWriter = Nothing
		Dim objTaskSettings As New TaskSettings
		Dim mlstTrigger As New List(Of Trigger)
		Dim mlsActions As New List(Of Actions)
		Try
			' Only the existence of the registered task is checked; the content written comes from
			' this object's properties, not from the scheduler.
			If IsTaskExists(Me.ScheduleTaskName) = True Then
				xmlwrite = New IO.StreamWriter(XMLPath)
				Dim objRegInfo As New RegistrationInfo
				Dim objSettings As New Settings
				Dim objPrincipals As New Principals

				' Each Write helper fills its object in place; a failure inside one leaves that
				' part partly filled, and the file is still written.
				WriteRegistrationInfo(objRegInfo)
				WriteSettingInfo(objSettings)
				WriteTriggerInformation(mlstTrigger)
				WriteActionInformation(mlsActions)
				WritePrincipalInfo(objPrincipals)

				objTaskSettings.Principal = objPrincipals
				objTaskSettings.Registration = objRegInfo
				objTaskSettings.Action = mlsActions.ToArray
				objTaskSettings.Setting = objSettings
				objTaskSettings.Trigger = mlstTrigger.ToArray
				' Triggers and actions are written as arrays built from the lists filled above.
				xmlser.Serialize(xmlwrite, objTaskSettings)
				xmlwrite.Close()
			End If
		Catch ex As Exception
		Finally
			' Runs even after the Close inside the Try; closing a StreamWriter twice does no harm.
			If Not IsNothing(xmlwrite) Then xmlwrite.Close()
		End Try
	End Sub
	''' <summary>
	''' Take the Principal Information and write into the file
	''' </summary>
	''' <param name="objPrincipal">Principal info</param>
	Private Sub WritePrincipalInfo(ByRef objPrincipal As Principals)
		Try
			' Logon types are stored as the texts GetPrincipalInformation matches, chosen by the
			' same branches as SaveSettings; the password is not written.
			objPrincipal.UserName = Me.UserName
			If RunOnlyWhenUserIsLoggedOn Then
				objPrincipal.LogonType = "Interactive Token"
			Else
				If DoNotStorePassword Then
					objPrincipal.LogonType = "S4U"
				Else
					objPrincipal.LogonType = "Interactive OR Password Token"
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Write the Registration information into the file 
	''' </summary>
	''' <param name="objRegistrationInfo">Writes Registration from any variables</param>
	Private Sub WriteRegistrationInfo(ByRef objRegistrationInfo As RegistrationInfo)
		Try
			' The task name is exported, so a later import registers under the same name.
			objRegistrationInfo.Author = Me.Author
			objRegistrationInfo.Description = Me.ScheduleTaskDescription
			objRegistrationInfo.TaskName = Me.ScheduleTaskName
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Writes the Scheduler Settings into a file
	''' </summary>
	''' <param name="objSettings">Settings that holds the Schedule Information</param>
	Private Sub WriteSettingInfo(ByRef objSettings As Settings)
		Try
			' Durations below are stored in their UI text form, such as "10 Minutes", and
			' GetSettingsInformation reads them back unchanged.
			objSettings.Enabled = Me.EnableSchedule
			objSettings.Hidden = Me.HiddenTask
			objSettings.IsRunOnIdleOnly = Me.IsRunOnIdleOnly
			If Not String.IsNullOrEmpty(Me.IdleInterval) Then
				Dim objIdle As New IdleSettings
				objIdle.Duration = Me.IdleInterval
				objIdle.StopOnIdleEnd = Me.StopOnIdleEnd
				objIdle.RestartOnIdle = Me.IdleRestart
				objIdle.WaitTimeout = Me.IdleWaitTimeOut
				objSettings.IdleSetting = objIdle
			End If
			objSettings.AllowStartOnDemand = Me.AllowDemandOnStart
			' Written only when expiry deletion is on.
			If Me.IsDeleteTaskAfterExpires Then objSettings.DeleteExpiredTaskAfter = Me.DeleteTaskExpiredDuration
			If Me.IsStopTaskLongExec Then
				If Not String.IsNullOrEmpty(Me.StopTaskLongExecTime) Then
					objSettings.ExecutionTimeLimit = Me.StopTaskLongExecTime
				End If
			End If
			If Me.IsRepeatTask Then
				' Restart is created only for IsRepeatTask, and import turns IsRepeatTask back on
				' when it finds this element.
				objSettings.Restart = New RestartOnFailure
				If Not String.IsNullOrEmpty(Me.RepeatInterval) Then
					objSettings.Restart.Interval = Me.RepeatInterval
				End If
				objSettings.Restart.Count = Me.RestartCount
			End If
			If Me.RunOnlyOnNetworkAvailable Then
				' The network element exists in the file only when RunOnlyOnNetworkAvailable is
				' True.
				objSettings.network = New NetworkDetails
				objSettings.network.RunOnlyIfNetworkAvailable = Me.RunOnlyOnNetworkAvailable
				If Not String.IsNullOrEmpty(Me.NetworkName) Then
					objSettings.network.NetworkName = Me.NetworkName
				End If
			End If
			objSettings.StartWhenAvailable = Me.IsStartTaskAfterMissed
			' Stored as the name of the TaskScheduler policy, such as TASK_INSTANCES_QUEUE for
			' TaskInstanceQueue; GetSettingsInformation maps the name back by trying each
			' ScheduleTaskMultipleInstance value.
			objSettings.TaskInstance = Me.MapMultipleInstance(Me.TaskInstance).ToString
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Writes the Trigger Information into a file
	''' </summary>
	''' <param name="lstTrigger">Trigger on the UI is stored in the list for writing into a file</param>
	Private Sub WriteTriggerInformation(ByRef lstTrigger As List(Of Trigger))
		Dim objTrigger As Trigger
		Try
			' A Nothing Triggers list or any failure ends the loop silently; triggers added before
			' the failure stay in the list.
			For Each imsesttrigger As ScheduleTrigger In Me.Triggers
				objTrigger = New Trigger
				' The run type is written as its enum member name, which ReadScheduleType matches
				' exactly on import.
				If imsesttrigger.ScheduleRunType = ScheduleTaskRunType.RunMonthlyDayOfWeek Then
					objTrigger.ScheduleRunType = imsesttrigger.ScheduleRunType.ToString
					objTrigger.EnableSchedule = imsesttrigger.EnableSchedule
					' StartDateTime goes through its default ToString and back to Date, using the
					' current culture for both conversions.
					objTrigger.StartDateTime = CType(imsesttrigger.StartDateTime.ToString, Date)
					objTrigger.SelectedMonths = imsesttrigger.SelectedMonths
					objTrigger.SelectedWeekParts = imsesttrigger.SelectedWeekParts
					objTrigger.SelectedWeekDays = imsesttrigger.SelectedWeekDays
					Me.WriteAdvancedTriggerInformation(objTrigger, imsesttrigger)
				ElseIf imsesttrigger.ScheduleRunType = ScheduleTaskRunType.RunAtStartup Then
					objTrigger.ScheduleRunType = imsesttrigger.ScheduleRunType.ToString
					objTrigger.StartDateTime = CType(imsesttrigger.StartDateTime.ToString, Date)
					Me.WriteAdvancedTriggerInformation(objTrigger, imsesttrigger)
					objTrigger.EnableSchedule = imsesttrigger.EnableSchedule
				ElseIf imsesttrigger.ScheduleRunType = ScheduleTaskRunType.RunAtLogon Then
					objTrigger.ScheduleRunType = imsesttrigger.ScheduleRunType.ToString
					objTrigger.StartDateTime = CDate(imsesttrigger.StartDateTime.ToString)
					Me.WriteAdvancedTriggerInformation(objTrigger, imsesttrigger)
					objTrigger.EnableSchedule = imsesttrigger.EnableSchedule
				ElseIf imsesttrigger.ScheduleRunType = ScheduleTaskRunType.RunDaily Then
					objTrigger.ScheduleRunType = imsesttrigger.ScheduleRunType.ToString
					objTrigger.EnableSchedule = imsesttrigger.EnableSchedule
					objTrigger.StartDateTime = CDate(imsesttrigger.StartDateTime.ToString)
					objTrigger.DaysInterval = imsesttrigger.DaysInterval
					Me.WriteAdvancedTriggerInformation(objTrigger, imsesttrigger)
				ElseIf imsesttrigger.ScheduleRunType = ScheduleTaskRunType.RunMonthly Then
					objTrigger.ScheduleRunType = imsesttrigger.ScheduleRunType.ToString
					objTrigger.EnableSchedule = imsesttrigger.EnableSchedule
					objTrigger.StartDateTime = CDate(imsesttrigger.StartDateTime.ToString)
					objTrigger.SelectedMonths = imsesttrigger.SelectedMonths
					objTrigger.DaysOfMonth = imsesttrigger.DaysOfMonth.ToString
					Me.WriteAdvancedTriggerInformation(objTrigger, imsesttrigger)
				ElseIf imsesttrigger.ScheduleRunType = ScheduleTaskRunType.RunOnce Then
					objTrigger.ScheduleRunType = imsesttrigger.ScheduleRunType.ToString
					objTrigger.EnableSchedule = imsesttrigger.EnableSchedule
					objTrigger.StartDateTime = CDate(imsesttrigger.StartDateTime.ToString)
					Me.WriteAdvancedTriggerInformation(objTrigger, imsesttrigger)
				ElseIf imsesttrigger.ScheduleRunType = ScheduleTaskRunType.RunWeekly Then
					objTrigger.ScheduleRunType = imsesttrigger.ScheduleRunType.ToString
					objTrigger.EnableSchedule = imsesttrigger.EnableSchedule
					objTrigger.StartDateTime = CDate(imsesttrigger.StartDateTime.ToString)
					objTrigger.WeeksInterval = imsesttrigger.WeeksInterval
					objTrigger.SelectedWeekDays = imsesttrigger.SelectedWeekDays
					Me.WriteAdvancedTriggerInformation(objTrigger, imsesttrigger)
				ElseIf imsesttrigger.ScheduleRunType = ScheduleTaskRunType.RunOnIdle Then
					objTrigger.ScheduleRunType = imsesttrigger.ScheduleRunType.ToString
					objTrigger.EnableSchedule = imsesttrigger.EnableSchedule
					objTrigger.StartDateTime = CDate(imsesttrigger.StartDateTime.ToString)
					Me.WriteAdvancedTriggerInformation(objTrigger, imsesttrigger)
				ElseIf imsesttrigger.ScheduleRunType = ScheduleTaskRunType.RunOnCreationORModification Then
					objTrigger.ScheduleRunType = imsesttrigger.ScheduleRunType.ToString
					objTrigger.EnableSchedule = imsesttrigger.EnableSchedule
					objTrigger.StartDateTime = CDate(imsesttrigger.StartDateTime.ToString)
					Me.WriteAdvancedTriggerInformation(objTrigger, imsesttrigger)
				ElseIf imsesttrigger.ScheduleRunType = ScheduleTaskRunType.RunOnSessionChangeState Then
					objTrigger.ScheduleRunType = imsesttrigger.ScheduleRunType.ToString
					objTrigger.EnableSchedule = imsesttrigger.EnableSchedule
					objTrigger.StartDateTime = CDate(imsesttrigger.StartDateTime.ToString)
					If imsesttrigger.IsSpecificUser Then
						objTrigger.UserId = imsesttrigger.UserId
					End If
					' Stored as the integer value in text, so 3 becomes "3"; import converts it
					' back with CType.
					objTrigger.SessionStateChange = CStr(CType(imsesttrigger.SessionStateChange, Integer))
					Me.WriteAdvancedTriggerInformation(objTrigger, imsesttrigger)
				End If
				If imsesttrigger.DoesExpires Then
					objTrigger.EndDateTime = CType(imsesttrigger.EndDateTime.ToString, Date)
				End If
				' Added even when no branch matched, which gives a Trigger with only default
				' values.
				lstTrigger.Add(objTrigger)
			Next
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Adds advanced settings for the triggers
	''' </summary>
	''' <param name="objTrigger">Trigger that holds the information about the schedule</param>
	''' <param name="objScheduleTrigger">Trigger that holds Advanced settings</param>
	Private Sub WriteAdvancedTriggerInformation(ByRef objTrigger As Trigger, ByVal objScheduleTrigger As ScheduleTrigger)
		Try
			' Each advanced value is written only when its flag is on, and GetAdvancedTriggerInfo
			' sets the flag again when it finds the value.
			If objScheduleTrigger.IsDelayStart Then
				objTrigger.DelayStartCount = CType(objScheduleTrigger.DelayStartCount, String)
			End If
			If objScheduleTrigger.IsStopLongerRun Then
				objTrigger.StopTaskTimeLimit = CType(objScheduleTrigger.StopTaskTimeLimit, String)
			End If
			If objScheduleTrigger.IsRepeated Then
				objTrigger.IsRepeated = CType(objScheduleTrigger.IsRepeated, Boolean)
				' Stored from the trigger's own StopTaskIfStillRunning flag.
				objTrigger.StopTaskIfStillRunning = objScheduleTrigger.StopTaskIfStillRunning
				objTrigger.RepeatCount = CType(objScheduleTrigger.RepeatCount, String)
				objTrigger.RepeatDuration = CType(objScheduleTrigger.RepeatDuration, String)
			End If
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Add the actions need to perform to a file
	''' </summary>
	''' <param name="lstActions">List of actions that the UI holds</param>
	Private Sub WriteActionInformation(ByRef lstActions As List(Of Actions))
		Dim objActions As Actions
		Try
			' A Nothing Actions list or any error ends the loop silently, keeping the actions
			' already added.
			For Each items As ScheduleTaskAction In Me.Actions
				objActions = New Actions
				If items.ActionType = ScheduleTaskActionType.ExecAction Then
					objActions.ActionType = items.ActionType.ToString
					objActions.ScheduleTaskRunnerAbsolutePath = items.ScheduleTaskRunnerAbsolutePath
					objActions.ScheduleTaskRunnerArguments = items.ScheduleTaskRunnerArguments
				ElseIf items.ActionType = ScheduleTaskActionType.EmailAction Then
					objActions.ActionType = items.ActionType.ToString
					objActions.SMTPServer = items.SMTPServer
					objActions.MailTo = items.MailTo
					objActions.MailFrom = items.MailFrom
					If Not IsNothing(items.MailBody) Then objActions.MailBody = items.MailBody
					If Not IsNothing(items.MailSubject) Then objActions.MailSubject = items.MailSubject
					If Not IsNothing(items.MailBCC) And Not String.IsNullOrEmpty(items.MailBCC) Then objActions.MailBCC = items.MailBCC
					If Not IsNothing(items.MailCC) And Not String.IsNullOrEmpty(items.MailCC) Then objActions.MailCC = items.MailCC
					If Not IsNothing(items.MailAttachment) Then
						If items.MailAttachment.Count > 0 Then objActions.MailAttachment = items.MailAttachment
					End If
				ElseIf items.ActionType = ScheduleTaskActionType.MessageAction Then
					objActions.ActionType = items.ActionType.ToString
					objActions.MessageBody = items.MessageBody
					objActions.MessageTitle = items.MessageTitle
				End If
				' Added for every action, including a type that no branch matched, which then
				' carries only default values.
				lstActions.Add(objActions)
			Next
		Catch ex As Exception
		End Try
	End Sub
#End Region

#Region "Public Function"
	''' <summary>
	''' Gets the Setting information by passing a task name
	''' </summary>
	''' <param name="strTaskName">Name of the task that needs to return the values</param>
	''' <returns>Returns the Setting Name</returns>
	Public Function LoadScheduleSettings(ByVal strTaskName As String) As ScheduleTaskSettings
		' Fills a new object, not Me; on any failure, such as a missing task, the new object is
		' returned with whatever RegisteredTaskReader had set before the error.
		Dim RetVal As New ScheduleTaskSettings
		Dim objRegisteredTask As TaskScheduler.IRegisteredTask
		Dim objTaskService As TaskScheduler.ITaskService
		Dim objTaskFolder As TaskScheduler.ITaskFolder
		Try
			Dim typeTaskSchdulerType As Type = GetTypeFromCLSID(New Guid("0F87369F-A4E5-4CFC-BD3E-73E6154572DD"))
			objTaskService = CType(Activator.CreateInstance(typeTaskSchdulerType), TaskScheduler.TaskScheduler)
			If objTaskService.Connected = False Then objTaskService.Connect()
			objTaskFolder = objTaskService.GetFolder("\")
			' The task is looked up in the root folder by path, as in Start.
			objRegisteredTask = objTaskFolder.GetTask("\" & strTaskName)
			RegisteredTaskReader.ReadTaskSettings(objRegisteredTask, RetVal)
		Catch ex As Exception
		Finally
			objTaskService = Nothing
			objTaskFolder = Nothing
			objRegisteredTask = Nothing
		End Try
		Return RetVal
	End Function
	''' <summary>
	''' Imports the task settings from file and save the inforamation
	''' </summary>
	''' <param name="strPath">File path that holds the schedule information</param>
	''' <returns>Boolean values if the file exists or not</returns>
	Public Function ImportTaskSettingsFromFileAndSave(ByVal strPath As String, ByRef ErrorMessage As String) As Boolean
		' False by default, so a missing file or any exception returns False.
		Dim blnSaved As Boolean
		' Stays empty unless SaveSettings fails, so a read or parse error gives False with an
		' empty ErrorMessage.
		Dim strMessage As String = ""
		Dim objTaskSettings As TaskSettings
		Dim xmlser As XmlSerializer
		Dim xmlread As IO.FileStream = Nothing
		Dim objXmlReader As System.Xml.XmlReader
		Dim objTrigger As Trigger
		Dim objActions As Actions
		Try
			xmlser = New XmlSerializer(GetType(TaskSettings))
			If IO.File.Exists(strPath) = True Then
				xmlread = New IO.FileStream(strPath, IO.FileMode.Open)
				objXmlReader = XmlReader.Create(xmlread)
				objTaskSettings = CType(xmlser.Deserialize(objXmlReader), TaskSettings)
				' Parts are applied in a fixed order: principal, registration, settings, triggers,
				' then actions. A part missing from the file leaves the matching properties as
				' they were.
				If Not IsNothing(objTaskSettings.Principal) Then GetPrincipalInformation(objTaskSettings.Principal)
				If Not IsNothing(objTaskSettings.Registration) Then GetRegistrationInfo(objTaskSettings.Registration)
				If Not IsNothing(objTaskSettings.Setting) Then GetSettingsInformation(objTaskSettings.Setting)
				If Not IsNothing(objTaskSettings.Trigger) Then
					' Replacing the list drops any triggers this object already held;
					' GetTriggerInformation appends to the new list.
					Me.Triggers = New List(Of ScheduleTrigger)
					For Each objTrigger In objTaskSettings.Trigger
						GetTriggerInformation(objTrigger)
					Next
				End If
				If Not IsNothing(objTaskSettings.Action) Then
					Me.Actions = New List(Of ScheduleTaskAction)
					For Each objActions In objTaskSettings.Action
						GetActionInformation(objActions)
					Next
				End If
				' The file is closed before SaveSettings registers the task.
				xmlread.Close()
				' Registers under the TaskName read from the file, or under the current name when
				' the file has no Registration element.
				blnSaved = SaveSettings(strMessage)
			End If
		Catch ex As Exception
		Finally
			If Not IsNothing(xmlread) Then xmlread.Close()
		End Try
		ErrorMessage = strMessage
		Return blnSaved
	End Function

	''' <summary>
	''' Gets the Principal Information and add into the Task Settings from the file
	''' </summary>
	''' <param name="objPrincipal">Holds the Principal info</param>
	Private Sub GetPrincipalInformation(ByVal objPrincipal As Principals)
		' The non-interactive logon types clear RunOnlyWhenUserIsLoggedOn; other flags keep their
		' current values. An unknown string changes nothing.
		Try
			Me.UserName = objPrincipal.UserName
			' The texts match those that WritePrincipalInfo writes and are compared without regard
			' to case.
			If String.Equals(objPrincipal.LogonType, "Interactive Token", StringComparison.InvariantCultureIgnoreCase) Then
				Me.RunOnlyWhenUserIsLoggedOn = True
			ElseIf String.Equals(objPrincipal.LogonType, "S4U", StringComparison.InvariantCultureIgnoreCase) Then
				Me.RunOnlyWhenUserIsLoggedOn = False
				Me.DoNotStorePassword = True
			ElseIf String.Equals(objPrincipal.LogonType, "Interactive OR Password Token", StringComparison.InvariantCultureIgnoreCase) Then
				Me.RunOnlyWhenUserIsLoggedOn = False
				Me.DoNotStorePassword = False
			End If
		Catch
		End Try
	End Sub
	''' <summary>
	''' Gets the Registration information and add into the Task Settings from the file
	''' </summary>
	''' <param name="objRegistrationInfo">Type Registration Info</param>
	Private Sub GetRegistrationInfo(ByVal objRegistrationInfo As RegistrationInfo)
		Try
			' Overwrites the task name, so a later SaveSettings registers under the imported name.
			Me.Author = objRegistrationInfo.Author
			Me.ScheduleTaskDescription = objRegistrationInfo.Description
			Me.ScheduleTaskName = objRegistrationInfo.TaskName
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Gets the Settings information and add into the Task Settings from the file
	''' </summary>
	''' <param name="objSettings">Settings Information that needs to be parsed to correct Settings</param>
	Private Sub GetSettingsInformation(ByVal objSettings As Settings)
		Try
			' Settings the file does not carry, such as WakeToRun, StopIfGoingOnBatteries and
			' DisallowStartIfOnBatteries, keep their current values.
			Me.EnableSchedule = objSettings.Enabled
			Me.HiddenTask = objSettings.Hidden
			Me.IsRunOnIdleOnly = objSettings.IsRunOnIdleOnly
			If Not IsNothing(objSettings.IdleSetting) Then
				' Idle values are taken only when a duration is present, mirroring the export,
				' which writes IdleSetting only for a non-empty IdleInterval.
				If Not String.IsNullOrEmpty(objSettings.IdleSetting.Duration) Then
					Me.IdleInterval = objSettings.IdleSetting.Duration
					Me.StopOnIdleEnd = objSettings.IdleSetting.StopOnIdleEnd
					Me.IdleRestart = objSettings.IdleSetting.RestartOnIdle
					Me.IdleWaitTimeOut = objSettings.IdleSetting.WaitTimeout
				End If
			End If
			Me.AllowDemandOnStart = objSettings.AllowStartOnDemand
			' Only the duration is read; IsDeleteTaskAfterExpires keeps its current value.
			If Not IsNothing(objSettings.DeleteExpiredTaskAfter) Then Me.DeleteTaskExpiredDuration = objSettings.DeleteExpiredTaskAfter
			If Not IsNothing(objSettings.ExecutionTimeLimit) Then
				' A present ExecutionTimeLimit turns IsStopTaskLongExec on, because export writes
				' the limit only when that flag is on.
				Me.IsStopTaskLongExec = True
				If Not String.IsNullOrEmpty(objSettings.ExecutionTimeLimit) Then
					Me.StopTaskLongExecTime = objSettings.ExecutionTimeLimit
				End If
			End If
			If Not IsNothing(objSettings.Restart) Then
				Me.IsRepeatTask = True
				' RestartCount is read only together with an Interval.
				If Not IsNothing(objSettings.Restart.Interval) Then
					Me.RepeatInterval = objSettings.Restart.Interval
					Me.RestartCount = objSettings.Restart.Count
				End If
			End If
			' NetworkName is read only when it is present.
			If Not IsNothing(objSettings.network) Then
				Me.RunOnlyOnNetworkAvailable = objSettings.network.RunOnlyIfNetworkAvailable
				If Not IsNothing(objSettings.network.NetworkName) Then
					Me.NetworkName = objSettings.network.NetworkName
				End If
			End If
			Me.IsStartTaskAfterMissed = objSettings.StartWhenAvailable
			' A numeric text is cast directly to ScheduleTaskMultipleInstance. A name such as
			' TASK_INSTANCES_QUEUE is found by mapping each enum value and comparing the texts
			' exactly. No match keeps the current TaskInstance.
			If IsNumeric(objSettings.TaskInstance) Then
				Me.TaskInstance = CType(objSettings.TaskInstance, ScheduleTaskMultipleInstance)
			Else
				For Each objInstance As Object In [Enum].GetValues(GetType(ScheduleTaskMultipleInstance))
					If String.Equals(Me.MapMultipleInstance(CType(objInstance, ScheduleTaskMultipleInstance)).ToString, objSettings.TaskInstance) Then
						Me.TaskInstance = CType(objInstance, ScheduleTaskMultipleInstance)
					End If
				Next
			End If
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Gets the Trigger information and add into the Task Settings from the file
	''' </summary>
	''' <param name="objTrigger">Triggers that holds the Information</param>
	Private Sub GetTriggerInformation(ByVal objTrigger As Trigger)
		Try
			' A failure in any step drops this trigger only; the caller's loop goes on with the
			' next one.
			Dim triggerSetting As New ScheduleTrigger
			' The run-type text is matched exactly and case-sensitively against the enum member
			' names.
			Dim triggerType As ScheduleTaskRunType = ReadScheduleType(objTrigger.ScheduleRunType)
			If triggerType = ScheduleTaskRunType.RunMonthlyDayOfWeek Then
				triggerSetting.ScheduleRunType = triggerType
				triggerSetting.EnableSchedule = objTrigger.EnableSchedule
				triggerSetting.StartDateTime = objTrigger.StartDateTime
				triggerSetting.SelectedMonths = objTrigger.SelectedMonths
				triggerSetting.SelectedWeekParts = objTrigger.SelectedWeekParts
				triggerSetting.SelectedWeekDays = objTrigger.SelectedWeekDays
				Me.GetAdvancedTriggerInfo(objTrigger, triggerSetting)
			ElseIf triggerType = ScheduleTaskRunType.RunAtStartup Then
				triggerSetting.ScheduleRunType = triggerType
				triggerSetting.StartDateTime = objTrigger.StartDateTime
				triggerSetting.EnableSchedule = objTrigger.EnableSchedule
				Me.GetAdvancedTriggerInfo(objTrigger, triggerSetting)
			ElseIf triggerType = ScheduleTaskRunType.RunAtLogon Then
				triggerSetting.ScheduleRunType = triggerType
				triggerSetting.EnableSchedule = objTrigger.EnableSchedule
				triggerSetting.StartDateTime = objTrigger.StartDateTime
				Me.GetAdvancedTriggerInfo(objTrigger, triggerSetting)
			ElseIf triggerType = ScheduleTaskRunType.RunDaily Then
				triggerSetting.ScheduleRunType = triggerType
				triggerSetting.EnableSchedule = objTrigger.EnableSchedule
				triggerSetting.StartDateTime = objTrigger.StartDateTime
				triggerSetting.DaysInterval = objTrigger.DaysInterval
				Me.GetAdvancedTriggerInfo(objTrigger, triggerSetting)
			ElseIf triggerType = ScheduleTaskRunType.RunMonthly Then
				triggerSetting.ScheduleRunType = triggerType
				triggerSetting.EnableSchedule = objTrigger.EnableSchedule
				triggerSetting.StartDateTime = objTrigger.StartDateTime
				triggerSetting.SelectedMonths = objTrigger.SelectedMonths
				triggerSetting.DaysOfMonth = objTrigger.DaysOfMonth
				Me.GetAdvancedTriggerInfo(objTrigger, triggerSetting)
			ElseIf triggerType = ScheduleTaskRunType.RunOnce Then
				triggerSetting.ScheduleRunType = triggerType
				triggerSetting.EnableSchedule = objTrigger.EnableSchedule
				triggerSetting.StartDateTime = objTrigger.StartDateTime
				Me.GetAdvancedTriggerInfo(objTrigger, triggerSetting)
			ElseIf triggerType = ScheduleTaskRunType.RunWeekly Then
				triggerSetting.ScheduleRunType = triggerType
				triggerSetting.EnableSchedule = objTrigger.EnableSchedule
				triggerSetting.StartDateTime = objTrigger.StartDateTime
				triggerSetting.WeeksInterval = objTrigger.WeeksInterval
				triggerSetting.SelectedWeekDays = objTrigger.SelectedWeekDays
				Me.GetAdvancedTriggerInfo(objTrigger, triggerSetting)
			ElseIf triggerType = ScheduleTaskRunType.RunOnIdle Then
				triggerSetting.ScheduleRunType = triggerType
				triggerSetting.EnableSchedule = objTrigger.EnableSchedule
				triggerSetting.StartDateTime = objTrigger.StartDateTime
				Me.GetAdvancedTriggerInfo(objTrigger, triggerSetting)
			ElseIf triggerType = ScheduleTaskRunType.RunOnCreationORModification Then
				triggerSetting.ScheduleRunType = triggerType
				triggerSetting.EnableSchedule = objTrigger.EnableSchedule
				triggerSetting.StartDateTime = objTrigger.StartDateTime
				Me.GetAdvancedTriggerInfo(objTrigger, triggerSetting)
			ElseIf triggerType = ScheduleTaskRunType.RunOnSessionChangeState Then
				triggerSetting.ScheduleRunType = triggerType
				triggerSetting.EnableSchedule = objTrigger.EnableSchedule
				triggerSetting.StartDateTime = objTrigger.StartDateTime
				If objTrigger.IsSpecificUser Then
					triggerSetting.UserId = objTrigger.UserId
				End If
				triggerSetting.SessionStateChange = CType(objTrigger.SessionStateChange, ScheduleTaskSessionChangeState)
				Me.GetAdvancedTriggerInfo(objTrigger, triggerSetting)
			End If
			If objTrigger.DoesExpires Then
				triggerSetting.EndDateTime = objTrigger.EndDateTime
			End If
			' Guards against Triggers being Nothing when this is called outside the import
			' methods, which already assign a new list.
			If IsNothing(Me.Triggers) Then
				Me.Triggers = New List(Of ScheduleTrigger)
			End If
			Me.Triggers.Add(triggerSetting)
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Helps to get ScheduleType based on String
	''' </summary>
	''' <param name="type">Schedule run interval</param>
	''' <returns>Interval Type</returns>
	Private Function GetScheduleType(ByVal type As String) As ScheduleTaskRunType
		' Exact, case-sensitive match; unknown text returns the enum's default value.
		' ReadScheduleType below uses the same table.
		Dim strTriggerType As ScheduleTaskRunType
		Select Case type
			Case "RunDaily"
				strTriggerType = ScheduleTaskRunType.RunDaily
			Case "RunOnce"
				strTriggerType = ScheduleTaskRunType.RunOnce
			Case "RunMonthly"
				strTriggerType = ScheduleTaskRunType.RunMonthly
			Case "RunMonthlyDayOfWeek"
				strTriggerType = ScheduleTaskRunType.RunMonthlyDayOfWeek
			Case "RunWeekly"
				strTriggerType = ScheduleTaskRunType.RunWeekly
			Case "RunOnIdle"
				strTriggerType = ScheduleTaskRunType.RunOnIdle
			Case "RunAtStartup"
				strTriggerType = ScheduleTaskRunType.RunAtStartup
			Case "RunAtLogon"
				strTriggerType = ScheduleTaskRunType.RunAtLogon
			Case "RunOnCreationORModification"
				strTriggerType = ScheduleTaskRunType.RunOnCreationORModification
			Case "RunOnSessionChangeState"
				strTriggerType = ScheduleTaskRunType.RunOnSessionChangeState
		End Select
		Return strTriggerType
	End Function
	''' <summary>
	''' Get more advanced information for each triggers
	''' </summary>
	''' <param name="objTrigger">Read the Trigger Type</param>
	''' <param name="objScheduleTrigger">Stores the Trigger Type</param>
	Private Sub GetAdvancedTriggerInfo(ByVal objTrigger As Trigger, ByRef objScheduleTrigger As ScheduleTrigger)
		Try
			' The presence of each value sets its flag, which reverses what
			' WriteAdvancedTriggerInformation does.
			If Not IsNothing(objTrigger.DelayStartCount) Then
				objScheduleTrigger.DelayStartCount = CType(objTrigger.DelayStartCount, String)
				objScheduleTrigger.IsDelayStart = True
			End If
			If Not IsNothing(objTrigger.StopTaskTimeLimit) Then
				objScheduleTrigger.IsStopLongerRun = True
				objScheduleTrigger.StopTaskTimeLimit = CType(objTrigger.StopTaskTimeLimit, String)
			End If
			If objTrigger.IsRepeated Then
				objScheduleTrigger.IsRepeated = True
				objScheduleTrigger.StopTaskIfStillRunning = objTrigger.StopTaskIfStillRunning
				objScheduleTrigger.RepeatCount = objTrigger.RepeatCount
				objScheduleTrigger.RepeatDuration = objTrigger.RepeatDuration
			End If
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Gets the action needs to perform
	''' </summary>
	''' <param name="objAction">Schedule action for the file</param>
	Private Sub GetActionInformation(ByVal objAction As Actions)
		Dim objTaskAction As ScheduleTaskAction
		' An unknown ActionType text leaves this at the enum's default value.
		Dim ActionsType As ScheduleTaskActionType
		Try
			objTaskAction = New ScheduleTaskAction
			If objAction.ActionType = "ExecAction" Then
				ActionsType = ScheduleTaskActionType.ExecAction
			ElseIf objAction.ActionType = "EmailAction" Then
				ActionsType = ScheduleTaskActionType.EmailAction
			ElseIf objAction.ActionType = "MessageAction" Then
				ActionsType = ScheduleTaskActionType.MessageAction
			End If
			If ActionsType = ScheduleTaskActionType.ExecAction Then
				objTaskAction.ActionType = ActionsType
				objTaskAction.ScheduleTaskRunnerAbsolutePath = objAction.ScheduleTaskRunnerAbsolutePath
				objTaskAction.ScheduleTaskRunnerArguments = objAction.ScheduleTaskRunnerArguments
			ElseIf ActionsType = ScheduleTaskActionType.EmailAction Then
				objTaskAction.ActionType = ActionsType
				objTaskAction.SMTPServer = objAction.SMTPServer
				objTaskAction.MailTo = objAction.MailTo
				objTaskAction.MailFrom = objAction.MailFrom
				If Not IsNothing(objAction.MailBody) Then objTaskAction.MailBody = objAction.MailBody
				If Not IsNothing(objAction.MailSubject) Then objTaskAction.MailSubject = objAction.MailSubject
				If Not IsNothing(objAction.MailBCC) And Not String.IsNullOrEmpty(objAction.MailBCC) Then objTaskAction.MailBCC = objAction.MailBCC
				If Not IsNothing(objAction.MailCC) And Not String.IsNullOrEmpty(objAction.MailCC) Then objTaskAction.MailCC = objAction.MailCC
				If Not IsNothing(objAction.MailAttachment) Then
					If objAction.MailAttachment.Count > 0 Then objTaskAction.MailAttachment = objAction.MailAttachment
				End If
			ElseIf ActionsType = ScheduleTaskActionType.MessageAction Then
				objTaskAction.ActionType = ActionsType
				objTaskAction.MessageBody = objAction.MessageBody
				objTaskAction.MessageTitle = objAction.MessageTitle
			End If
			' Appends to Me.Actions, which the import methods reset to a new list first; if
			' Actions is Nothing, the exception is swallowed and the action is lost.
			Me.Actions.Add(objTaskAction)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Read the Schedule type from a String
	''' </summary>
	''' <param name="type">Base Class type</param>
	''' <returns>Schedule Type value</returns>
	Private Function ReadScheduleType(ByVal type As String) As ScheduleTaskRunType
		' Same mapping as GetScheduleType; GetTriggerInformation uses this one.
		Dim strTriggerType As ScheduleTaskRunType
		Select Case type
			Case "RunDaily"
				strTriggerType = ScheduleTaskRunType.RunDaily
			Case "RunOnce"
				strTriggerType = ScheduleTaskRunType.RunOnce
			Case "RunMonthly"
				strTriggerType = ScheduleTaskRunType.RunMonthly
			Case "RunMonthlyDayOfWeek"
				strTriggerType = ScheduleTaskRunType.RunMonthlyDayOfWeek
			Case "RunWeekly"
				strTriggerType = ScheduleTaskRunType.RunWeekly
			Case "RunOnIdle"
				strTriggerType = ScheduleTaskRunType.RunOnIdle
			Case "RunAtStartup"
				strTriggerType = ScheduleTaskRunType.RunAtStartup
			Case "RunAtLogon"
				strTriggerType = ScheduleTaskRunType.RunAtLogon
			Case "RunOnCreationORModification"
				strTriggerType = ScheduleTaskRunType.RunOnCreationORModification
			Case "RunOnSessionChangeState"
				strTriggerType = ScheduleTaskRunType.RunOnSessionChangeState
		End Select
		Return strTriggerType
	End Function

	''' <summary>
	''' Imports all the task settings from a file
	''' </summary>
	''' <param name="strPath">XML File that has the settings information</param>
	Public Sub ImportTaskSettingsFromFile(ByVal strPath As String)
		Dim objTaskSettings As TaskSettings
		Dim xmlser As XmlSerializer
		Dim xmlread As IO.FileStream = Nothing
		Dim objXmlReader As System.Xml.XmlReader
		Dim objTrigger As Trigger
		Dim objActions As Actions
		' Parses the same way as ImportTaskSettingsFromFileAndSave but never registers the task; a
		' missing file or an error is not reported, and values applied before the error stay set.
		Try
			xmlser = New XmlSerializer(GetType(TaskSettings))
			If IO.File.Exists(strPath) = True Then
				xmlread = New IO.FileStream(strPath, IO.FileMode.Open)
				objXmlReader = XmlReader.Create(xmlread)
				objTaskSettings = CType(xmlser.Deserialize(objXmlReader), TaskSettings)
				If Not IsNothing(objTaskSettings.Principal) Then GetPrincipalInformation(objTaskSettings.Principal)
				If Not IsNothing(objTaskSettings.Registration) Then GetRegistrationInfo(objTaskSettings.Registration)
				If Not IsNothing(objTaskSettings.Setting) Then GetSettingsInformation(objTaskSettings.Setting)
				If Not IsNothing(objTaskSettings.Trigger) Then
					Me.Triggers = New List(Of ScheduleTrigger)
					For Each objTrigger In objTaskSettings.Trigger
						GetTriggerInformation(objTrigger)
					Next
				End If
				If Not IsNothing(objTaskSettings.Action) Then
					Me.Actions = New List(Of ScheduleTaskAction)
					For Each objActions In objTaskSettings.Action
						GetActionInformation(objActions)
					Next
				End If
				xmlread.Close()
			End If
		Catch ex As Exception
		Finally
			If Not IsNothing(xmlread) Then xmlread.Close()
		End Try
	End Sub
#End Region

End Class
End Namespace
