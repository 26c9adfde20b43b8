Imports System.Runtime.InteropServices
Imports System.Xml.Serialization

Namespace QuanoVex
Public Class ScheduleTaskSettings
#Region "Variables"
    ''' <summary>
    ''' Custom format for every StartBoundary and EndBoundary string: four-digit year, two-digit
    ''' month and day, a literal T, then 24-hour time to the second, with no time-zone offset.
    ''' </summary>
    Public Const DateTimeFormatExpectedByCOM As String = "yyyy-MM-ddTHH:mm:ss"
    ''' <summary>
    ''' Friend, so other classes in the assembly can set the task name directly; the public
    ''' ScheduleTaskName property reads and writes this same field, and SaveSettings registers the
    ''' task under it.
    ''' </summary>
    Friend mstrScheduleTaskName As String
    Private mstrScheduleTaskDescription As String
    ''' <summary>
    ''' The only field with a non-default initial value: a new object allows on-demand starts until
    ''' AllowDemandOnStart is cleared.
    ''' </summary>
    Private _blnAllowDemandOnStart As Boolean = True
    Private _blnAllowStartIfonBatteries As Boolean
    Private _blnIsRunOnIdleOnly As Boolean
    Private _blnIdleRestart As Boolean
    Private _blnIsDeleteTaskAfterExpires As Boolean
    Private _blnIsRepeatTask As Boolean
    Private _blnIsStartTaskAfterMissed As Boolean
    Private _blnIsStopTaskLongExec As Boolean
    Private _blnRunHighestPrivileges As Boolean
    Private _blnRunOnlyOnNetworkAvailable As Boolean
    ''' <summary>
    ''' Not the field behind the public RunOnlyWhenUserIsLoggedOn property; that property uses
    ''' blnRunOnlyWhereUserIsLoggedOn, which is the value SaveSettings and WritePrincipalInfo read.
    ''' </summary>
    Friend blnRunOnlyWhenUserIsLoggedOn As Boolean
    Private _blnStopIfGoingOnBatteries As Boolean
    Private _blnStopOnIdleEnd As Boolean
    Private _blnWakeToRun As Boolean
    Private _intNoofmissedRuns As Integer
    Private _intRestartCount As Integer
    ''' <summary>
    ''' Starts as Nothing, and ConfigureAction loops over it through the Actions property, so a list
    ''' must be assigned before SaveSettings runs.
    ''' </summary>
    Friend lstActions As List(Of ScheduleTaskAction)
    ''' <summary>
    ''' Turned into the scheduler's instance policy by MapMultipleInstance, both when saving to the
    ''' scheduler and when exporting to XML.
    ''' </summary>
    Friend ScheduleTaskInstance As ScheduleTaskMultipleInstance
    Private _strCurrentState As String
    Private _strDeleteTaskExpiredDuration As String
    Private _strIdleInterval As String
    Private _strIdleWaitTimeOut As String
    Private _strLastRunTime As String
    Private _strNetworkName As String
    Private _strNextRunTime As String
    Private _strRepeatInterval As String
    ''' <summary>
    ''' Backs the public ScheduleTaskDescription property; mstrScheduleTaskDescription is a separate
    ''' field that the shown properties never return.
    ''' </summary>
    Friend strScheduleTaskDescription As String
    Private _strStopTaskLongExecTime As String
    Friend strUserName As String
    Private mstrPassword As String
    Friend mstrAuthor As String
    Private mstrStartDateTime As String
    Private mstrEndDateTime As String
    Private mPasswordChanged As Boolean
    Friend mblnEnableSchedule As Boolean
    Private mdtNextRunTime As Date
    Private mdtLastRunTime As Date
    Private mstrLastRunResult As String
    ''' <summary>
    ''' Field behind the public RunOnlyWhenUserIsLoggedOn, which selects the interactive-token logon
    ''' type in SaveSettings and the matching text in WritePrincipalInfo.
    ''' </summary>
    Private blnRunOnlyWhereUserIsLoggedOn As Boolean
    ''' <summary>
    ''' Class-wide flag; ConfigureAdvancedTriggerSettings combines it with each repeated trigger's
    ''' own flag when setting StopAtDurationEnd.
    ''' </summary>
    Private blnStopTaskIfStillRunning As Boolean
    ''' <summary>
    ''' Starts as Nothing; the import methods replace it with a new list when the file carries
    ''' triggers.
    ''' </summary>
    Friend mlstTriggers As List(Of ScheduleTrigger)
    ''' <summary>
    ''' Read only when RunOnlyWhenUserIsLoggedOn is False: True then selects S4U logon, False the
    ''' password-or-token logon.
    ''' </summary>
    Private blnDoNotStorePassword As Boolean
    Friend mblnHiddenTask As Boolean
#End Region

#Region "Properties"
    ''' <summary>
    ''' The Friend properties from here are inner accessors over the private fields; the Public
    ''' properties further down wrap either these or the same fields, so both names read and write
    ''' one value.
    ''' </summary>
    Friend Property blnAllowDemandOnStart() As Boolean
        Get
            Return _blnAllowDemandOnStart
        End Get
        Set(ByVal value As Boolean)
            _blnAllowDemandOnStart = value
        End Set
    End Property
    Friend Property blnAllowStartIfonBatteries() As Boolean
        Get
            Return _blnAllowStartIfonBatteries
        End Get
        Set(ByVal value As Boolean)
            _blnAllowStartIfonBatteries = value
        End Set
    End Property
    Friend Property blnIsRunOnIdleOnly() As Boolean
        Get
            Return _blnIsRunOnIdleOnly
        End Get
        Set(ByVal value As Boolean)
            _blnIsRunOnIdleOnly = value
        End Set
    End Property
    Friend Property blnIdleRestart() As Boolean
        Get
            Return _blnIdleRestart
        End Get
        Set(ByVal value As Boolean)
            _blnIdleRestart = value
        End Set
    End Property
    Friend Property blnIsDeleteTaskAfterExpires() As Boolean
        Get
            Return _blnIsDeleteTaskAfterExpires
        End Get
        Set(ByVal value As Boolean)
            _blnIsDeleteTaskAfterExpires = value
        End Set
    End Property
    Friend Property blnIsRepeatTask() As Boolean
        Get
            Return _blnIsRepeatTask
        End Get
        Set(ByVal value As Boolean)
            _blnIsRepeatTask = value
        End Set
    End Property
    Friend Property blnIsStartTaskAfterMissed() As Boolean
        Get
            Return _blnIsStartTaskAfterMissed
        End Get
        Set(ByVal value As Boolean)
            _blnIsStartTaskAfterMissed = value
        End Set
    End Property
    Friend Property blnIsStopTaskLongExec() As Boolean
        Get
            Return _blnIsStopTaskLongExec
        End Get
        Set(ByVal value As Boolean)
            _blnIsStopTaskLongExec = value
        End Set
    End Property
    Friend Property blnRunHighestPrivileges() As Boolean
        Get
            Return _blnRunHighestPrivileges
        End Get
        Set(ByVal value As Boolean)
            _blnRunHighestPrivileges = value
        End Set
    End Property
    Friend Property blnRunOnlyOnNetworkAvailable() As Boolean
        Get
            Return _blnRunOnlyOnNetworkAvailable
        End Get
        Set(ByVal value As Boolean)
            _blnRunOnlyOnNetworkAvailable = value
        End Set
    End Property
    Friend Property blnStopIfGoingOnBatteries() As Boolean
        Get
            Return _blnStopIfGoingOnBatteries
        End Get
        Set(ByVal value As Boolean)
            _blnStopIfGoingOnBatteries = value
        End Set
    End Property
    Friend Property blnStopOnIdleEnd() As Boolean
        Get
            Return _blnStopOnIdleEnd
        End Get
        Set(ByVal value As Boolean)
            _blnStopOnIdleEnd = value
        End Set
    End Property
    Friend Property blnWakeToRun() As Boolean
        Get
            Return _blnWakeToRun
        End Get
        Set(ByVal value As Boolean)
            _blnWakeToRun = value
        End Set
    End Property
    Friend Property intNoofmissedRuns() As Integer
        Get
            Return _intNoofmissedRuns
        End Get
        Set(ByVal value As Integer)
            _intNoofmissedRuns = value
        End Set
    End Property
    Friend Property intRestartCount() As Integer
        Get
            Return _intRestartCount
        End Get
        Set(ByVal value As Integer)
            _intRestartCount = value
        End Set
    End Property
    Friend Property strCurrentState() As String
        Get
            Return _strCurrentState
        End Get
        Set(ByVal value As String)
            _strCurrentState = value
        End Set
    End Property
    Friend Property strDeleteTaskExpiredDuration() As String
        Get
            Return _strDeleteTaskExpiredDuration
        End Get
        Set(ByVal value As String)
            _strDeleteTaskExpiredDuration = value
        End Set
    End Property
    Friend Property strIdleInterval() As String
        Get
            Return _strIdleInterval
        End Get
        Set(ByVal value As String)
            _strIdleInterval = value
        End Set
    End Property
    Friend Property strIdleWaitTimeOut() As String
        Get
            Return _strIdleWaitTimeOut
        End Get
        Set(ByVal value As String)
            _strIdleWaitTimeOut = value
        End Set
    End Property
    Friend Property strLastRunTime() As String
        Get
            Return _strLastRunTime
        End Get
        Set(ByVal value As String)
            _strLastRunTime = value
        End Set
    End Property
    Friend Property strNetworkName() As String
        Get
            Return _strNetworkName
        End Get
        Set(ByVal value As String)
            _strNetworkName = value
        End Set
    End Property
    Friend Property strNextRunTime() As String
        Get
            Return _strNextRunTime
        End Get
        Set(ByVal value As String)
            _strNextRunTime = value
        End Set
    End Property
    Friend Property strRepeatInterval() As String
        Get
            Return _strRepeatInterval
        End Get
        Set(ByVal value As String)
            _strRepeatInterval = value
        End Set
    End Property
    Friend Property strStopTaskLongExecTime() As String
        Get
            Return _strStopTaskLongExecTime
        End Get
        Set(ByVal value As String)
            _strStopTaskLongExecTime = value
        End Set
    End Property
    ''' <summary>
    ''' Public wrappers from here on delegate to the Friend properties above or to their fields;
    ''' setting WakeToRun, for example, also changes blnWakeToRun.
    ''' </summary>
    Public Property StopTaskLongExecTime() As String
        Get
            Return strStopTaskLongExecTime
        End Get
        Set(ByVal value As String)
            strStopTaskLongExecTime = value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return strUserName
        End Get
        Set(ByVal value As String)
            strUserName = value
        End Set
    End Property
    Public Property ScheduleTaskName() As String
        Get
            Return mstrScheduleTaskName
        End Get
        Set(ByVal value As String)
            mstrScheduleTaskName = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes strScheduleTaskDescription, the field TransFormToRegisterTask copies into
    ''' RegistrationInfo.Description.
    ''' </summary>
    Public Property ScheduleTaskDescription() As String
        Get
            Return strScheduleTaskDescription
        End Get
        Set(ByVal value As String)
            strScheduleTaskDescription = value
        End Set
    End Property
    ''' <summary>
    ''' UI duration text such as "10 Minutes"; TransFormToRegisterTask converts it with
    ''' GetDurationFormat into the definition's RestartInterval, and only when IsRepeatTask is set.
    ''' </summary>
    Public Property RepeatInterval() As String
        Get
            Return strRepeatInterval
        End Get
        Set(ByVal value As String)
            strRepeatInterval = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the time when the task is run again.
    ''' </summary>
    Public Property NextRunTime() As String
        Get
            Return strNextRunTime
        End Get
        Set(ByVal value As String)
            strNextRunTime = value
        End Set
    End Property
    ''' <summary>
    ''' Converted with GetDurationFormat into IdleSettings.WaitTimeout, but only when IdleInterval
    ''' is non-empty.
    ''' </summary>
    Public Property IdleWaitTimeOut() As String
        Get
            Return strIdleWaitTimeOut
        End Get
        Set(ByVal value As String)
            strIdleWaitTimeOut = value
        End Set
    End Property
    ''' <summary>
    ''' Written to NetworkSettings.Name only when RunOnlyOnNetworkAvailable is True and the name is
    ''' non-empty.
    ''' </summary>
    Public Property NetworkName() As String
        Get
            Return strNetworkName
        End Get
        Set(ByVal value As String)
            strNetworkName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the date when the task is last run.
    ''' </summary>
    ''' <value>The date when the task is last run.</value>
    Public Property LastRunTime() As String
        Get
            Return strLastRunTime
        End Get
        Set(ByVal value As String)
            strLastRunTime = value
        End Set
    End Property
    Public Property IdleInterval() As String
        Get
            Return strIdleInterval
        End Get
        Set(ByVal value As String)
            strIdleInterval = value
        End Set
    End Property
    ''' <summary>
    ''' Applied only when IsDeleteTaskAfterExpires is True; "30 Days", for example, becomes P30D.
    ''' </summary>
    Public Property DeleteTaskExpiredDuration() As String
        Get
            Return strDeleteTaskExpiredDuration
        End Get
        Set(ByVal value As String)
            strDeleteTaskExpiredDuration = value
        End Set
    End Property
    ''' <summary>
    ''' Hack to help in editing
    ''' 1. If the user changes Password textbox then data is parsed to task scheduler
    ''' 2. Getting these login info (UserName &amp; Password) won't work as Task Scheduler on windows 7 likes
    ''' 3. Hence introduce this change
    ''' </summary>
    Public Property HasPasswordChanged() As Boolean
        Get
            Return mPasswordChanged
        End Get
        Set(ByVal value As Boolean)
            mPasswordChanged = value
        End Set
    End Property
    ''' <summary>
    ''' Has no setter, so the value can change only through the Friend strCurrentState property.
    ''' </summary>
    Public ReadOnly Property CurrentState() As String
        Get
            Return strCurrentState
        End Get
    End Property
    Public Property TaskInstance() As ScheduleTaskMultipleInstance
        Get
            Return ScheduleTaskInstance
        End Get
        Set(ByVal value As ScheduleTaskMultipleInstance)
            ScheduleTaskInstance = value
        End Set
    End Property
    ''' <summary>
    ''' Shares _intRestartCount with the Friend intRestartCount; it reaches the definition's
    ''' RestartCount only when IsRepeatTask is set.
    ''' </summary>
    Public Property RestartCount() As Integer
        Get
            Return _intRestartCount
        End Get
        Set(ByVal value As Integer)
            _intRestartCount = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the list itself, so callers that add to it change what ConfigureAction will
    ''' register.
    ''' </summary>
    Public Property Actions() As List(Of ScheduleTaskAction)
        Get
            Return lstActions
        End Get
        Set(ByVal value As List(Of ScheduleTaskAction))
            lstActions = value
        End Set
    End Property
    Public Property NoOfMissedRuns() As Integer
        Get
            Return _intNoofmissedRuns
        End Get
        Set(ByVal value As Integer)
            _intNoofmissedRuns = value
        End Set
    End Property
    Public Property WakeToRun() As Boolean
        Get
            Return _blnWakeToRun
        End Get
        Set(ByVal value As Boolean)
            _blnWakeToRun = value
        End Set
    End Property

    Public Property StopIfGoingOnBatteries() As Boolean
        Get
            Return _blnStopIfGoingOnBatteries
        End Get
        Set(ByVal value As Boolean)
            _blnStopIfGoingOnBatteries = value
        End Set
    End Property
    Public Property StopOnIdleEnd() As Boolean
        Get
            Return _blnStopOnIdleEnd
        End Get
        Set(ByVal value As Boolean)
            _blnStopOnIdleEnd = value
        End Set
    End Property
    Public Property RunOnlyOnNetworkAvailable() As Boolean
        Get
            Return _blnRunOnlyOnNetworkAvailable
        End Get
        Set(ByVal value As Boolean)
            _blnRunOnlyOnNetworkAvailable = value
        End Set
    End Property
    Public Property RunHighestPrivileges() As Boolean
        Get
            Return _blnRunHighestPrivileges
        End Get
        Set(ByVal value As Boolean)
            _blnRunHighestPrivileges = value
        End Set
    End Property
    Public Property IsStopTaskLongExec() As Boolean
        Get
            Return _blnIsStopTaskLongExec
        End Get
        Set(ByVal value As Boolean)
            _blnIsStopTaskLongExec = value
        End Set
    End Property
    Public Property IsDeleteTaskAfterExpires() As Boolean
        Get
            Return _blnIsDeleteTaskAfterExpires
        End Get
        Set(ByVal value As Boolean)
            _blnIsDeleteTaskAfterExpires = value
        End Set
    End Property
    Public Property IsRepeatTask() As Boolean
        Get
            Return _blnIsRepeatTask
        End Get
        Set(ByVal value As Boolean)
            _blnIsRepeatTask = value
        End Set
    End Property
    Public Property IsStartTaskAfterMissed() As Boolean
        Get
            Return _blnIsStartTaskAfterMissed
        End Get
        Set(ByVal value As Boolean)
            _blnIsStartTaskAfterMissed = value
        End Set
    End Property
    Public Property IdleRestart() As Boolean
        Get
            Return _blnIdleRestart
        End Get
        Set(ByVal value As Boolean)
            _blnIdleRestart = value
        End Set
    End Property
    Public Property IsRunOnIdleOnly() As Boolean
        Get
            Return _blnIsRunOnIdleOnly
        End Get
        Set(ByVal value As Boolean)
            _blnIsRunOnIdleOnly = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by _blnAllowStartIfonBatteries, the same field as the Friend
    ''' blnAllowStartIfonBatteries; TransFormToRegisterTask copies it directly into
    ''' Settings.DisallowStartIfOnBatteries.
    ''' </summary>
    Public Property DisallowStartIfOnBatteries() As Boolean
        Get
            Return _blnAllowStartIfonBatteries
        End Get
        Set(ByVal value As Boolean)
            _blnAllowStartIfonBatteries = value
        End Set
    End Property
    ''' <summary>
    ''' True on a new object because of its backing field's initializer.
    ''' </summary>
    Public Property AllowDemandOnStart() As Boolean
        Get
            Return _blnAllowDemandOnStart
        End Get
        Set(ByVal value As Boolean)
            _blnAllowDemandOnStart = value
        End Set
    End Property
    ''' <summary>
    ''' Passed unchanged to RegisterTaskDefinition in all three logon branches of SaveSettings;
    ''' WritePrincipalInfo does not export it.
    ''' </summary>
    Public Property Password() As String
        Get
            Return mstrPassword
        End Get
        Set(ByVal value As String)
            mstrPassword = value
        End Set
    End Property
    Public Property Author() As String
        Get
            Return mstrAuthor
        End Get
        Set(ByVal value As String)
            mstrAuthor = value
        End Set
    End Property
    Public Property StartDateTime() As String
        Get
            Return mstrStartDateTime
        End Get
        Set(ByVal value As String)
            mstrStartDateTime = value
        End Set
    End Property
    Public Property EndDateTime() As String
        Get
            Return mstrEndDateTime
        End Get
        Set(ByVal value As String)
            mstrEndDateTime = value
        End Set
    End Property
    ''' <summary>
    ''' Copied to Settings.Enabled for the whole task, separately from each trigger's own
    ''' EnableSchedule.
    ''' </summary>
    Public Property EnableSchedule() As Boolean
        Get
            Return mblnEnableSchedule
        End Get
        Set(ByVal value As Boolean)
            mblnEnableSchedule = value
        End Set
    End Property
    ''' <summary>
    ''' Checked before DoNotStorePassword; when True the logon type is the interactive token,
    ''' whatever DoNotStorePassword holds.
    ''' </summary>
    Public Property RunOnlyWhenUserIsLoggedOn() As Boolean
        Get
            Return blnRunOnlyWhereUserIsLoggedOn
        End Get
        Set(ByVal value As Boolean)
            blnRunOnlyWhereUserIsLoggedOn = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the list itself; ConfigureTriggerInformation and WriteTriggerInformation loop over
    ''' it in list order.
    ''' </summary>
    Public Property Triggers() As List(Of ScheduleTrigger)
        Get
            Return mlstTriggers
        End Get
        Set(ByVal value As List(Of ScheduleTrigger))
            mlstTriggers = value
        End Set
    End Property
    Public Property DoNotStorePassword() As Boolean
        Get
            Return blnDoNotStorePassword
        End Get
        Set(ByVal value As Boolean)
            blnDoNotStorePassword = value
        End Set
    End Property
    ''' <summary>
    ''' Copied to Settings.Hidden on save and to the XML Settings element on export.
    ''' </summary>
    Public Property HiddenTask() As Boolean
        Get
            Return mblnHiddenTask
        End Get
        Set(ByVal value As Boolean)
            mblnHiddenTask = value
        End Set
    End Property
    ''' <summary>
    ''' Class-level flag; a repeated trigger stops at the end of its repetition duration if either
    ''' this or the trigger's own flag is True.
    ''' </summary>
    Public Property StopTaskIfStillRunning() As Boolean
        Get
            Return blnStopTaskIfStillRunning
        End Get
        Set(ByVal value As Boolean)
            blnStopTaskIfStillRunning = value
        End Set
    End Property
#End Region

#Region "Public Function"
    ''' <summary>
    ''' Creates the image or updates the image for Schedule Manger
    ''' </summary>
    Public Function SaveSettings(ByRef ErrorMessage As String) As Boolean
        Dim blnSaved As Boolean = True
        ' Builds a fresh definition from this object's properties and registers it in the root
        ' folder under ScheduleTaskName. On failure it returns False and puts the exception text
        ' in ErrorMessage; on success ErrorMessage is left untouched. Errors from
        ' TransFormToRegisterTask and the Configure methods also reach this Catch.
        Try
            ' Creates the COM object for this class ID through its type and casts it to
            ' TaskScheduler.TaskScheduler; Start, StopTask, IsTaskExists and DeleteTask open the
            ' service the same way.
            Dim typeTaskSchedulerType As Type = GetTypeFromCLSID(New Guid("0F87369F-A4E5-4CFC-BD3E-73E6154572DD"))
            Dim taskService As TaskScheduler.ITaskService = CType(Activator.CreateInstance(typeTaskSchedulerType), TaskScheduler.TaskScheduler)
            ' Connect with no arguments targets the local machine as the current user; it is
            ' skipped if the object already reports a connection.
            If taskService.Connected = False Then taskService.Connect()
            ' Returns an empty definition, so anything TransFormToRegisterTask leaves unset keeps
            ' the scheduler's default.
            Dim objtaskDefinition As TaskScheduler.ITaskDefinition = taskService.NewTask(0)
            ' Fills the definition from this object's properties; it is passed ByRef, but only its
            ' members are changed.
            TransFormToRegisterTask(objtaskDefinition)
            ' Registration always targets the root folder, which matches the "\" & name lookups in
            ' Start, StopTask and IsTaskExists.
            Dim ifolder As TaskScheduler.ITaskFolder = taskService.GetFolder("\")
            ' The logon type is picked in a fixed order: RunOnlyWhenUserIsLoggedOn first, then
            ' DoNotStorePassword.
            If RunOnlyWhenUserIsLoggedOn Then
                'TASK_CREATE_OR_UPDATE overwrites the existing task settings if found, else it will generate duplicate task name
                ifolder.RegisterTaskDefinition(ScheduleTaskName, objtaskDefinition, CInt(TaskScheduler.TASK_CREATION.TASK_CREATE_OR_UPDATE), UserName, Password, TaskScheduler._TASK_LOGON_TYPE.TASK_LOGON_INTERACTIVE_TOKEN, Nothing)
            Else
                If DoNotStorePassword Then
                    ' S4U logon, used when the task may run while the user is logged off and
                    ' DoNotStorePassword is True.
                    ifolder.RegisterTaskDefinition(ScheduleTaskName, objtaskDefinition, CInt(TaskScheduler.TASK_CREATION.TASK_CREATE_OR_UPDATE), UserName, Password, TaskScheduler._TASK_LOGON_TYPE.TASK_LOGON_S4U, Nothing)
                Else
                    ' Password-or-token logon, used when the task may run while the user is logged
                    ' off and the password may be stored.
                    ifolder.RegisterTaskDefinition(ScheduleTaskName, objtaskDefinition, CInt(TaskScheduler.TASK_CREATION.TASK_CREATE_OR_UPDATE), UserName, Password, TaskScheduler._TASK_LOGON_TYPE.TASK_LOGON_INTERACTIVE_TOKEN_OR_PASSWORD, Nothing)
                End If
            End If
        Catch ex As Exception
            blnSaved = False
            ' Only the exception message is kept; its type and inner exceptions are lost to the
            ' caller.
            ErrorMessage = ex.Message
        End Try
        Return blnSaved
    End Function
    ''' <summary>
    ''' Run the Available actions
    ''' </summary>
    ''' <remarks>Method checks if there are any actions e-mail, message, etc..</remarks>
    Public Sub Start(ByVal strTaskName As String)
        ' Calls Run once for the registered task, with no parameters. Every error, including a
        ' missing task, is passed to the caller.
        Dim objRegisteredTask As TaskScheduler.IRegisteredTask
        Dim objTaskService As TaskScheduler.ITaskService
        Dim objTaskFolder As TaskScheduler.ITaskFolder
        Try
            Dim typeTaskSchdulerType As Type = GetTypeFromCLSID(New Guid("0F87369F-A4E5-4CFC-BD3E-73E6154572DD"))
            objTaskService = CType(Activator.CreateInstance(typeTaskSchdulerType), TaskScheduler.TaskScheduler)
            If objTaskService.Connected = False Then objTaskService.Connect()
            objTaskFolder = objTaskService.GetFolder("\")
            ' The task is looked up by path, so strTaskName is treated as a task in the root
            ' folder.
            objRegisteredTask = objTaskFolder.GetTask("\" & strTaskName)
            objRegisteredTask.Run(Nothing)
        Catch ex As Exception
            Throw
        Finally
            ' Only clears the local references; releasing the COM objects is left to the runtime.
            objTaskService = Nothing
            objTaskFolder = Nothing
            objRegisteredTask = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Opens the service and finds the task exactly as Start does, then stops it instead of running
    ''' it.
    ''' </summary>
    Public Sub StopTask(ByVal strTaskName As String)
        ' Errors, including a missing task, are passed to the caller.
        Dim objRegisteredTask As TaskScheduler.IRegisteredTask
        Dim objTaskService As TaskScheduler.ITaskService
        Dim objTaskFolder As TaskScheduler.ITaskFolder
        Try
            Dim typeTaskSchdulerType As Type = GetTypeFromCLSID(New Guid("0F87369F-A4E5-4CFC-BD3E-73E6154572DD"))
            objTaskService = CType(Activator.CreateInstance(typeTaskSchdulerType), TaskScheduler.TaskScheduler)
            If objTaskService.Connected = False Then objTaskService.Connect()
            objTaskFolder = objTaskService.GetFolder("\")
            objRegisteredTask = objTaskFolder.GetTask("\" & strTaskName)
            ' Stop acts on the registered task as a whole, not on one chosen running instance.
            objRegisteredTask.Stop(0)
        Catch ex As Exception
            Throw
        Finally
            objTaskService = Nothing
            objTaskFolder = Nothing
            objRegisteredTask = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Checks if the task name already exists.
    ''' </summary>
    ''' <param name="strTaskName">Name of the task we got to check the existence</param>
    ''' <remarks>As we have set TASK_CREATION as TASK_CREATE_OR_UPDATE we don't need to worry about overwrite settings, TaskScheduler will over write the existing settings.</remarks>
    Public Function IsTaskExists(ByVal strTaskName As String) As Boolean
        Dim blnExists As Boolean
        Dim objRegisteredTask As TaskScheduler.IRegisteredTask
        Dim objTaskService As TaskScheduler.ITaskService
        Dim objTaskFolder As TaskScheduler.ITaskFolder
        Try
            Dim typeTaskSchdulerType As Type = GetTypeFromCLSID(New Guid("0F87369F-A4E5-4CFC-BD3E-73E6154572DD"))
            objTaskService = CType(Activator.CreateInstance(typeTaskSchdulerType), TaskScheduler.TaskScheduler)
            If objTaskService.Connected = False Then objTaskService.Connect()
            objTaskFolder = objTaskService.GetFolder("\")
            ' GetTask throws when no task has this name, and the Catch then returns False. A
            ' failure to create or connect to the service also ends as False, so False alone does
            ' not prove the task is absent.
            objRegisteredTask = objTaskFolder.GetTask("\" & strTaskName)
            blnExists = True
        Catch ex As Exception
            blnExists = False
        End Try
        Return blnExists
    End Function
    ''' <summary>
    ''' Method Deletes the Existing Image or Created task image
    ''' </summary>
    Public Sub DeleteTask(ByVal strTaskName As String)
        ' Deletes from the root folder. Errors, including a missing task, are passed to the caller.
        Dim objTaskService As TaskScheduler.ITaskService
        Dim objTaskFolder As TaskScheduler.ITaskFolder
        Try
            Dim typeTaskSchedulerType As Type = GetTypeFromCLSID(New Guid("0F87369F-A4E5-4CFC-BD3E-73E6154572DD"))
            objTaskService = CType(Activator.CreateInstance(typeTaskSchedulerType), TaskScheduler.TaskScheduler)
            If objTaskService.Connected = False Then objTaskService.Connect()
            objTaskFolder = objTaskService.GetFolder("\")
            ' DeleteTask gets the bare name, not the backslash-prefixed path that GetTask receives
            ' elsewhere; the 0 is its flags argument.
            objTaskFolder.DeleteTask(strTaskName, 0)
        Catch ex As Exception
            Throw
        Finally
            objTaskService = Nothing
            objTaskFolder = Nothing
        End Try
    End Sub
#End Region

#Region "Private Sub"
    ''' <summary>
    ''' Transform all values like ScheduleTaskName etc.. to TaskScheduler.ITaskDefinition type
    ''' </summary>
    ''' <param name="objtaskDefinition">Value of ScheduleTaskSetting</param>
    Private Sub TransFormToRegisterTask(ByRef objtaskDefinition As TaskScheduler.ITaskDefinition)
        ' Copies the settings first, then the triggers, then the actions. One Try covers the whole
        ' method, so an exception in the settings block also skips the trigger and action setup,
        ' and the exception is passed to SaveSettings, which reports the failure.
        Try
            ' Only raises the run level; when the flag is False the definition keeps its default
            ' run level.
            If Me.RunHighestPrivileges Then objtaskDefinition.Principal.RunLevel = TaskScheduler._TASK_RUNLEVEL.TASK_RUNLEVEL_HIGHEST
            objtaskDefinition.RegistrationInfo.Description = Me.ScheduleTaskDescription
            objtaskDefinition.RegistrationInfo.Author = Me.Author
            objtaskDefinition.Settings.Enabled = Me.EnableSchedule
            objtaskDefinition.Settings.Hidden = Me.HiddenTask
            ' Assigned only when True, so False leaves the new definition's default.
            If Me.IsRunOnIdleOnly Then objtaskDefinition.Settings.RunOnlyIfIdle = Me.IsRunOnIdleOnly

            ' The whole idle block depends on IdleInterval; with it empty, StopOnIdleEnd,
            ' IdleRestart and IdleWaitTimeOut are all ignored.
            If Not String.IsNullOrEmpty(Me.IdleInterval) Then
                Dim objIdleSetting As TaskScheduler.IIdleSettings = objtaskDefinition.Settings.IdleSettings
                ' "10 Minutes", for example, becomes PT10M.
                objIdleSetting.IdleDuration = Me.GetDurationFormat(Me.IdleInterval)
                objIdleSetting.StopOnIdleEnd = Me.StopOnIdleEnd
                objIdleSetting.RestartOnIdle = Me.IdleRestart
                ' An empty or Nothing IdleWaitTimeOut makes GetDurationFormat return "", and that
                ' empty text is still assigned here.
                objIdleSetting.WaitTimeout = Me.GetDurationFormat(Me.IdleWaitTimeOut)
            End If
            If Me.AllowDemandOnStart Then
                objtaskDefinition.Settings.AllowDemandStart = True  'Allow task to be run on demand
            Else
                objtaskDefinition.Settings.AllowDemandStart = False
            End If
            ' "30 Days" gives P30D; text with no known unit gives "", which is assigned as it is.
            If Me.IsDeleteTaskAfterExpires Then objtaskDefinition.Settings.DeleteExpiredTaskAfter = Me.GetDurationFormat(Me.DeleteTaskExpiredDuration)
            If Me.IsRepeatTask Then
                ' RepeatInterval and RestartCount fill the definition's restart settings, not a
                ' trigger repetition; "5 Minutes" with a count of 3 gives RestartInterval PT5M and
                ' RestartCount 3.
                If Not String.IsNullOrEmpty(Me.RepeatInterval) Then objtaskDefinition.Settings.RestartInterval = Me.GetDurationFormat(Me.RepeatInterval)
                objtaskDefinition.Settings.RestartCount = Me.RestartCount
            End If
            If Me.IsStopTaskLongExec Then
                If Not String.IsNullOrEmpty(Me.StopTaskLongExecTime) Then
                    ' "72 Hours", for example, becomes PT72H.
                    objtaskDefinition.Settings.ExecutionTimeLimit = Me.GetDurationFormat(Me.StopTaskLongExecTime)
                End If
            End If
            If Me.RunOnlyOnNetworkAvailable Then
                objtaskDefinition.Settings.RunOnlyIfNetworkAvailable = Me.RunOnlyOnNetworkAvailable
                ' NetworkSettings.Name is set only inside the network-available branch, so a
                ' stored name without that flag is never sent.
                If Not String.IsNullOrEmpty(Me.NetworkName) Then objtaskDefinition.Settings.NetworkSettings.Name = Me.NetworkName
            End If
            objtaskDefinition.Settings.StartWhenAvailable = Me.IsStartTaskAfterMissed
            ' Set to V2_1 on every save, whatever triggers or actions are present.
            objtaskDefinition.Settings.Compatibility = TaskScheduler._TASK_COMPATIBILITY.TASK_COMPATIBILITY_V2_1
            ' MapMultipleInstance returns a boxed policy value, so it is cast back to the COM enum
            ' here.
            objtaskDefinition.Settings.MultipleInstances = CType(Me.MapMultipleInstance(Me.TaskInstance), TaskScheduler._TASK_INSTANCES_POLICY)
            ' Reads the property whose field is shared with blnAllowStartIfonBatteries; True there
            ' forbids starting on batteries.
            objtaskDefinition.Settings.DisallowStartIfOnBatteries = Me.DisallowStartIfOnBatteries
            objtaskDefinition.Settings.WakeToRun = Me.WakeToRun
            objtaskDefinition.Settings.StopIfGoingOnBatteries = Me.StopIfGoingOnBatteries

            'Configure Trigger and Actions for the scheduler
            Me.ConfigureTriggerInformation(objtaskDefinition)
            ' Actions are added after triggers, and the scheduler receives them in the same order
            ' as the Actions list.
            Me.ConfigureAction(objtaskDefinition)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Create and Assign trigger to the objTaskDefinition
    ''' </summary>
    ''' <param name="objTaskDefinition">Task Definition </param>
    Private Sub ConfigureTriggerInformation(ByRef objTaskDefinition As TaskScheduler.ITaskDefinition)
        ' Each ScheduleTrigger becomes one COM trigger. The Try wraps the whole loop, so the first
        ' exception ends it and is passed to the caller. A Nothing
        ' Triggers list adds no triggers at all.
        Try
            ' Triggers are appended to the definition's collection in list order.
            Dim objTriggerCollection As TaskScheduler.ITriggerCollection = objTaskDefinition.Triggers
            With objTriggerCollection
                For Each trigger In Me.Triggers
                    ' Held as a late-bound Object so that members specific to the trigger type,
                    ' such as DaysInterval, MonthsOfYear and StateChange, resolve at run time. A
                    ' member that the created trigger type lacks raises an error that ends the
                    ' loop.
                    Dim objCreateTrigger As Object = objTriggerCollection.Create(CType(MapTriggerType(trigger.ScheduleRunType), TaskScheduler._TASK_TRIGGER_TYPE2))
                    ' Each branch sets Enabled and StartBoundary, then the members its trigger
                    ' type needs, then the shared delay, time-limit and repetition settings.
                    If trigger.ScheduleRunType = ScheduleTaskRunType.RunMonthlyDayOfWeek Then
                        objCreateTrigger.Enabled = trigger.EnableSchedule
                        objCreateTrigger.StartBoundary = trigger.StartDateTime.ToString(DateTimeFormatExpectedByCOM)
                        objCreateTrigger.MonthsOfYear = Me.CalculateSelectedMonths(trigger.SelectedMonths)
                        objCreateTrigger.WeeksOfMonth = Me.CalculateSelectedWeekPart(trigger.SelectedWeekParts)
                        ' RunOnLastWeekOfMonth is set when SelectedWeekParts contains "last" in
                        ' any letter case; "first|last", for example, gives WeeksOfMonth 1 plus
                        ' this flag.
                        If Not IsNothing(trigger.SelectedWeekParts) AndAlso trigger.SelectedWeekParts.ToLower.Contains("last") Then objCreateTrigger.RunOnLastWeekOfMonth = True
                        objCreateTrigger.DaysOfWeek = Me.CalculateSelectedWeek(trigger.SelectedWeekDays)
                        Me.ConfigureAdvancedTriggerSettings(objCreateTrigger, trigger)
                    ElseIf trigger.ScheduleRunType = ScheduleTaskRunType.RunAtStartup Then
                        ' In the startup and logon branches Enabled is set after
                        ' ConfigureAdvancedTriggerSettings; that helper never touches Enabled, so
                        ' the order gives the same result.
                        objCreateTrigger.StartBoundary = trigger.StartDateTime.ToString(DateTimeFormatExpectedByCOM)
                        Me.ConfigureAdvancedTriggerSettings(objCreateTrigger, trigger)
                        objCreateTrigger.Enabled = trigger.EnableSchedule
                    ElseIf trigger.ScheduleRunType = ScheduleTaskRunType.RunAtLogon Then
                        objCreateTrigger.StartBoundary = trigger.StartDateTime.ToString(DateTimeFormatExpectedByCOM)
                        Me.ConfigureAdvancedTriggerSettings(objCreateTrigger, trigger)
                        objCreateTrigger.Enabled = trigger.EnableSchedule
                    ElseIf trigger.ScheduleRunType = ScheduleTaskRunType.RunDaily Then
                        objCreateTrigger.Enabled = trigger.EnableSchedule
                        objCreateTrigger.StartBoundary = trigger.StartDateTime.ToString(DateTimeFormatExpectedByCOM)
                        ' Copied as it is; 2 runs the task every second day from StartBoundary.
                        objCreateTrigger.DaysInterval = trigger.DaysInterval
                        Me.ConfigureAdvancedTriggerSettings(objCreateTrigger, trigger)
                    ElseIf trigger.ScheduleRunType = ScheduleTaskRunType.RunMonthly Then
                        objCreateTrigger.Enabled = trigger.EnableSchedule
                        objCreateTrigger.StartBoundary = trigger.StartDateTime.ToString(DateTimeFormatExpectedByCOM)
                        objCreateTrigger.MonthsOfYear = Me.CalculateSelectedMonths(trigger.SelectedMonths)
                        ' DaysOfMonth is turned into text and then into a bit mask by
                        ' GetDayOfMonths; "1|15" gives 1 + 16384 = 16385.
                        objCreateTrigger.DaysOfMonth = Me.GetDayOfMonths(trigger.DaysOfMonth.ToString)
                        Me.ConfigureAdvancedTriggerSettings(objCreateTrigger, trigger)
                    ElseIf trigger.ScheduleRunType = ScheduleTaskRunType.RunOnce Then
                        objCreateTrigger.Enabled = trigger.EnableSchedule
                        objCreateTrigger.StartBoundary = trigger.StartDateTime.ToString(DateTimeFormatExpectedByCOM)
                        Me.ConfigureAdvancedTriggerSettings(objCreateTrigger, trigger)
                    ElseIf trigger.ScheduleRunType = ScheduleTaskRunType.RunWeekly Then
                        objCreateTrigger.Enabled = trigger.EnableSchedule
                        objCreateTrigger.StartBoundary = trigger.StartDateTime.ToString(DateTimeFormatExpectedByCOM)
                        ' WeeksInterval 1 runs every week and 2 every other week, on the days in
                        ' the DaysOfWeek mask.
                        objCreateTrigger.WeeksInterval = trigger.WeeksInterval
                        ' "Monday|Friday" gives 2 + 32 = 34.
                        objCreateTrigger.DaysOfWeek = Me.CalculateSelectedWeek(trigger.SelectedWeekDays)
                        Me.ConfigureAdvancedTriggerSettings(objCreateTrigger, trigger)
                    ElseIf trigger.ScheduleRunType = ScheduleTaskRunType.RunOnIdle Then
                        objCreateTrigger.Enabled = trigger.EnableSchedule
                        objCreateTrigger.StartBoundary = trigger.StartDateTime.ToString(DateTimeFormatExpectedByCOM)
                        Me.ConfigureAdvancedTriggerSettings(objCreateTrigger, trigger)
                    ElseIf trigger.ScheduleRunType = ScheduleTaskRunType.RunOnCreationORModification Then
                        objCreateTrigger.Enabled = trigger.EnableSchedule
                        objCreateTrigger.StartBoundary = trigger.StartDateTime.ToString(DateTimeFormatExpectedByCOM)
                        Me.ConfigureAdvancedTriggerSettings(objCreateTrigger, trigger)
                    ElseIf trigger.ScheduleRunType = ScheduleTaskRunType.RunOnSessionChangeState Then
                        objCreateTrigger.Enabled = trigger.EnableSchedule
                        objCreateTrigger.StartBoundary = trigger.StartDateTime.ToString(DateTimeFormatExpectedByCOM)
                        ' UserId is set only for a specific user; otherwise it keeps the new
                        ' trigger's default.
                        If trigger.IsSpecificUser Then objCreateTrigger.UserId = trigger.UserId
                        ' Assigned directly, so the numeric values of SessionStateChange must
                        ' equal the scheduler's state-change codes.
                        objCreateTrigger.StateChange = trigger.SessionStateChange
                        Me.ConfigureAdvancedTriggerSettings(objCreateTrigger, trigger)
                    End If
                    ' Applies to every trigger type, including one that no branch above matched,
                    ' and uses the same format as StartBoundary.
                    If trigger.DoesExpires Then objCreateTrigger.EndBoundary = trigger.EndDateTime.ToString(DateTimeFormatExpectedByCOM)
                Next
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Setup actions for the Task Scheduler to run
    ''' </summary>
    ''' <param name="objTaskDefinition">Parameter passed back from get_ITaskDefinition type</param>
    Private Sub ConfigureAction(ByRef objTaskDefinition As TaskScheduler.ITaskDefinition)
        ' Action types other than the three handled here add nothing. As with triggers, one
        ' exception ends the loop and is passed to the caller.
        Dim objTaskAction As TaskScheduler.IAction
        Dim objActionCollection As TaskScheduler.IActionCollection
        Dim objEmailAction As TaskScheduler.IEmailAction
        Dim objExecAction As TaskScheduler.IExecAction
        Dim objMessageAction As TaskScheduler.IShowMessageAction
        Try
            objActionCollection = objTaskDefinition.Actions
            ' Each action becomes one COM action in list order; a Nothing Actions list throws
            ' here, and the exception reaches SaveSettings.
            For Each Actions As ScheduleTaskAction In Me.Actions
                If Actions.ActionType = ScheduleTaskActionType.ExecAction Then
                    ' Create returns the base IAction; the CType below exposes the exec-specific
                    ' Path and Arguments.
                    objTaskAction = objActionCollection.Create(TaskScheduler._TASK_ACTION_TYPE.TASK_ACTION_EXEC)
                    objExecAction = CType(objTaskAction, TaskScheduler.IExecAction)
                    objExecAction.Path = Actions.ScheduleTaskRunnerAbsolutePath
                    objExecAction.Arguments = Actions.ScheduleTaskRunnerArguments
                ElseIf Actions.ActionType = ScheduleTaskActionType.EmailAction Then
                    objTaskAction = objActionCollection.Create(TaskScheduler._TASK_ACTION_TYPE.TASK_ACTION_SEND_EMAIL)
                    objEmailAction = CType(objTaskAction, TaskScheduler.IEmailAction)
                    objEmailAction.Server = Actions.SMTPServer
                    objEmailAction.To = Actions.MailTo
                    objEmailAction.From = Actions.MailFrom
                    ' Body and Subject are set only when present, so Nothing leaves the COM
                    ' defaults.
                    If Not IsNothing(Actions.MailBody) Then objEmailAction.Body = Actions.MailBody
                    If Not IsNothing(Actions.MailSubject) Then objEmailAction.Subject = Actions.MailSubject
                    ' Only non-empty BCC and CC values are set; String.IsNullOrEmpty already
                    ' rejects Nothing as well as "".
                    If Not IsNothing(Actions.MailBCC) And Not String.IsNullOrEmpty(Actions.MailBCC) Then objEmailAction.Bcc = Actions.MailBCC
                    If Not IsNothing(Actions.MailCC) And Not String.IsNullOrEmpty(Actions.MailCC) Then objEmailAction.Cc = Actions.MailCC
                    If Not IsNothing(Actions.MailAttachment) Then
                        ' An empty or Nothing attachment list leaves Attachments unset.
                        If Actions.MailAttachment.Count > 0 Then objEmailAction.Attachments = Actions.MailAttachment.ToArray
                    End If
                ElseIf Actions.ActionType = ScheduleTaskActionType.MessageAction Then
                    objTaskAction = objActionCollection.Create(TaskScheduler._TASK_ACTION_TYPE.TASK_ACTION_SHOW_MESSAGE)
                    objMessageAction = CType(objTaskAction, TaskScheduler.IShowMessageAction)
                    objMessageAction.MessageBody = Actions.MessageBody
                    ' Body and title are copied even when empty.
                    objMessageAction.Title = Actions.MessageTitle
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Grant extra functionality like Delay Task etc..
    ''' </summary>
    ''' <param name="objTrigger">Task Defition value</param>
    ''' <param name="objScheduleTrigger">Schedule Trigger values set by Schedule Man,ager UI</param>
    Private Sub ConfigureAdvancedTriggerSettings(ByRef objTrigger As Object, ByVal objScheduleTrigger As ScheduleTrigger)
        ' Every exception here is swallowed, so a trigger can be registered with only part of its
        ' delay, time limit and repetition set while SaveSettings still reports success.
        Try
            If objScheduleTrigger.IsDelayStart Then
                Dim strDelayCount As String = ""
                Dim strConversionFormat As String = ""
                strDelayCount = objScheduleTrigger.DelayStartCount
                strConversionFormat = GetDurationFormat(strDelayCount)
                ' "30 Minutes" gives a RandomDelay of PT30M; text that GetDurationFormat cannot
                ' read gives "" and leaves the delay unset.
                If Not String.IsNullOrEmpty(strConversionFormat) Then objTrigger.RandomDelay = strConversionFormat
            End If
            If objScheduleTrigger.IsStopLongerRun Then
                Dim strStopTaskLongerExecTime As String = ""
                Dim strFmtTaskLongerExecTime As String = ""
                strStopTaskLongerExecTime = objScheduleTrigger.StopTaskTimeLimit
                strFmtTaskLongerExecTime = GetDurationFormat(strStopTaskLongerExecTime)
                ' A time limit for this trigger, separate from the task-wide ExecutionTimeLimit
                ' set in TransFormToRegisterTask.
                If Not String.IsNullOrEmpty(strFmtTaskLongerExecTime) Then objTrigger.ExecutionTimeLimit = strFmtTaskLongerExecTime
            End If
            If objScheduleTrigger.IsRepeated Then
                Dim objTaskRepetition As TaskScheduler.IRepetitionPattern
                ' Repetition is read from the late-bound trigger and cast, so the members below
                ' are typed.
                objTaskRepetition = CType(objTrigger.Repetition, TaskScheduler.IRepetitionPattern)
                ' Or evaluates both sides; either flag set is enough to stop a running instance
                ' when the repetition duration ends.
                If Me.StopTaskIfStillRunning Or objScheduleTrigger.StopTaskIfStillRunning Then
                    objTaskRepetition.StopAtDurationEnd = True
                Else
                    objTaskRepetition.StopAtDurationEnd = False
                End If

                Dim strRepeatCount As String = ""
                Dim strTaskScheduleFmt As String = ""
                strRepeatCount = objScheduleTrigger.RepeatCount
                strTaskScheduleFmt = GetDurationFormat(strRepeatCount)
                ' RepeatCount holds the repetition interval text; "15 Minutes" gives Interval
                ' PT15M.
                If Not String.IsNullOrEmpty(strTaskScheduleFmt) Then objTaskRepetition.Interval = strTaskScheduleFmt

                Dim strRepeatDuration As String = ""
                Dim strTaskDurationFmt As String = ""
                strRepeatDuration = objScheduleTrigger.RepeatDuration
                strTaskDurationFmt = GetDurationFormat(strRepeatDuration)
                ' "1 Day" gives Duration P1D; when no duration can be read, the pattern keeps the
                ' scheduler's default.
                If Not String.IsNullOrEmpty(strTaskDurationFmt) Then objTaskRepetition.Duration = strTaskDurationFmt
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Maps the XSD fmt to Schedule Manager entered value
    ''' </summary>
    ''' <param name="strFormat">String includes both XSD and Schedule Manager UI entered duration format</param>
    ''' <returns>String</returns>
    ''' <remarks> Eg: Schedule Manager UI goes by X Days/Days but XSD fmt is 'P' TimeSpan Duration fmt <para>
    ''' Eg: Invalid fmt => 83:00:00 --> Correct fmt => PT83H for Trigger.ExecutionTimeLimit
    ''' </para></remarks>
    Private Function GetDurationFormat(ByVal strFormat As String) As String
        ' Returns "" when no unit word is found, and also for Nothing, because the
        ' NullReferenceException from Contains is caught.
        Dim strReturnValue As String = ""
        Dim strtempVariable As String = ""
        Try
            ' Minutes are tested first, then hours, then days, and only the first unit found is
            ' used, so the text should carry a single unit.
            If strFormat.Contains("Minutes") Or strFormat.Contains("Minute") Then
                ' The plural is removed before the singular so that no stray "s" remains; "45
                ' Minutes" becomes "45 " and then PT45M.
                strtempVariable = strFormat.Replace("Minutes", "")
                strtempVariable = strtempVariable.Replace("Minute", "")
                strReturnValue = "PT" & strtempVariable.Trim(" "c) & "M"
            ElseIf strFormat.Contains("Hours") Or strFormat.Contains("Hour") Then
                strtempVariable = strFormat.Replace("Hours", "")
                strtempVariable = strtempVariable.Replace("Hour", "")
                ' "2 Hours" gives PT2H, and "1 Hour" gives PT1H.
                strReturnValue = "PT" & strtempVariable.Trim(" "c) & "H"
            ElseIf strFormat.Contains("Days") Or strFormat.Contains("Day") Then
                strtempVariable = strFormat.Replace("Days", "")
                strtempVariable = strtempVariable.Replace("Day", "")
                ' Days take P without T because they are a date part of the duration; "7 Days"
                ' gives P7D.
                strReturnValue = "P" & strtempVariable.Trim(" "c) & "D"
            End If
        Catch ex As Exception
        End Try
        Return strReturnValue
    End Function
    Private Function MapActionType(ByVal type As ScheduleTaskActionType) As Object
        ' An unmatched type keeps the EXEC default, and the result is returned boxed as Object.
        Dim value As TaskScheduler._TASK_ACTION_TYPE = TaskScheduler._TASK_ACTION_TYPE.TASK_ACTION_EXEC
        Try
            Select Case type
                Case ScheduleTaskActionType.ExecAction
                    value = TaskScheduler._TASK_ACTION_TYPE.TASK_ACTION_EXEC
                Case ScheduleTaskActionType.MessageAction
                    value = TaskScheduler._TASK_ACTION_TYPE.TASK_ACTION_SHOW_MESSAGE
                Case ScheduleTaskActionType.EmailAction
                    value = TaskScheduler._TASK_ACTION_TYPE.TASK_ACTION_SEND_EMAIL
            End Select
        Catch ex As Exception
        End Try
        Return value
    End Function
    Private Function MapTriggerType(ByVal type As ScheduleTaskRunType) As Object
        ' TIME is the fallback for any run type without a case, and it is also the value RunOnce
        ' maps to.
        Dim value As TaskScheduler._TASK_TRIGGER_TYPE2 = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_TIME
        Try
            Select Case type
                Case ScheduleTaskRunType.RunDaily
                    value = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_DAILY
                Case ScheduleTaskRunType.RunMonthly
                    value = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_MONTHLY
                Case ScheduleTaskRunType.RunMonthlyDayOfWeek
                    value = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_MONTHLYDOW
                Case ScheduleTaskRunType.RunOnce
                    value = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_TIME
                Case ScheduleTaskRunType.RunOnIdle
                    value = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_IDLE
                Case ScheduleTaskRunType.RunWeekly
                    value = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_WEEKLY
                Case ScheduleTaskRunType.RunAtLogon
                    value = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_LOGON
                Case ScheduleTaskRunType.RunAtStartup
                    value = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_BOOT
                Case ScheduleTaskRunType.RunOnCreationORModification
                    value = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_REGISTRATION
                Case ScheduleTaskRunType.RunOnSessionChangeState
                    value = TaskScheduler._TASK_TRIGGER_TYPE2.TASK_TRIGGER_SESSION_STATE_CHANGE
            End Select
        Catch ex As Exception
        End Try
        Return value
    End Function
    Private Function MapMultipleInstance(ByVal InstanceType As ScheduleTaskMultipleInstance) As Object
        ' IGNORE_NEW is both the fallback and the mapping for TaskInstanceIgnoreNew.
        Dim TypeValue As TaskScheduler._TASK_INSTANCES_POLICY = TaskScheduler._TASK_INSTANCES_POLICY.TASK_INSTANCES_IGNORE_NEW
        Select Case InstanceType
            Case ScheduleTaskMultipleInstance.TaskInstanceIgnoreNew
                TypeValue = TaskScheduler._TASK_INSTANCES_POLICY.TASK_INSTANCES_IGNORE_NEW
            Case ScheduleTaskMultipleInstance.TaskInstanceParallel
                TypeValue = TaskScheduler._TASK_INSTANCES_POLICY.TASK_INSTANCES_PARALLEL
            Case ScheduleTaskMultipleInstance.TaskInstanceQueue
                TypeValue = TaskScheduler._TASK_INSTANCES_POLICY.TASK_INSTANCES_QUEUE
            Case ScheduleTaskMultipleInstance.TaskInstanceStopExisting
                TypeValue = TaskScheduler._TASK_INSTANCES_POLICY.TASK_INSTANCES_STOP_EXISTING
        End Select
        Return TypeValue
    End Function
    Private Function MapScheduleTaskWeekParts(ByVal WeekPart As ScheduleTaskWeekPart) As Object
        ' Gives a Short mask of 1, 2, 4 and 8 for the first four weeks; any other part gives 0.
        Dim TypeValue As Short = CShort(0)
        Select Case WeekPart
            Case ScheduleTaskWeekPart.FirstWeek
                TypeValue = CShort(1)
            Case ScheduleTaskWeekPart.SecondWeek
                TypeValue = CShort(2)
            Case ScheduleTaskWeekPart.ThirdWeek
                TypeValue = CShort(4)
            Case ScheduleTaskWeekPart.FourthWeek
                TypeValue = CShort(8)
        End Select
        Return TypeValue
    End Function
    ''' <summary>
    ''' Adds one bit per month name, from January as 1 up to December as 2048, after lower-casing
    ''' and trimming; "January|March" gives 1 + 4 = 5. Unknown names add nothing, a repeated name is
    ''' added again, and Nothing yields 0 through the swallowed exception.
    ''' </summary>
    Private Function CalculateSelectedMonths(ByVal strSelectedMonths As String) As Integer
        Dim RetVal As Integer = 0
        Try
            Dim strArray() As String
            Dim str As String = ""
            Dim strTemp As String = ""
            ' Text with no separator is a single month and returns at once; the loop below would
            ' give the same result for it.
            If Not strSelectedMonths.Contains("|") Then
                str = strSelectedMonths.ToLower.Trim
                Select Case str
                    Case "january"
                        RetVal += 1
                    Case "february"
                        RetVal += 2
                    Case "march"
                        RetVal += 4
                    Case "april"
                        RetVal += 8
                    Case "may"
                        RetVal += 16
                    Case "june"
                        RetVal += 32
                    Case "july"
                        RetVal += 64
                    Case "august"
                        RetVal += 128
                    Case "september"
                        RetVal += 256
                    Case "october"
                        RetVal += 512
                    Case "november"
                        RetVal += 1024
                    Case "december"
                        RetVal += 2048
                End Select
                Return RetVal
            End If
            ' Split keeps empty pieces, which match no case, so a trailing "|" adds nothing.
            strArray = strSelectedMonths.Split("|"c)
            For Each imonths As String In strArray
                strTemp = imonths.ToLower.Trim
                Select Case strTemp
                    Case "january"
                        RetVal += 1
                    Case "february"
                        RetVal += 2
                    Case "march"
                        RetVal += 4
                    Case "april"
                        RetVal += 8
                    Case "may"
                        RetVal += 16
                    Case "june"
                        RetVal += 32
                    Case "july"
                        RetVal += 64
                    Case "august"
                        RetVal += 128
                    Case "september"
                        RetVal += 256
                    Case "october"
                        RetVal += 512
                    Case "november"
                        RetVal += 1024
                    Case "december"
                        RetVal += 2048
                End Select
            Next
        Catch ex As Exception
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Sunday is 1 and each following day doubles up to Saturday at 64, matched in upper case after
    ''' trimming; " monday | Wednesday" gives 2 + 8 = 10. Unknown names add nothing, and Nothing
    ''' gives 0.
    ''' </summary>
    Private Function CalculateSelectedWeek(ByVal strSelectedWeeks As String) As Integer
        Dim RetVal As Integer
        Try
            Dim strArray() As String
            Dim str As String = ""
            Dim strTemp As String = ""
            ' Single-day text is handled without splitting; the result equals what the loop would
            ' produce.
            If Not strSelectedWeeks.Contains("|") Then
                str = strSelectedWeeks.Trim
                str = str.ToUpper
                Select Case str
                    Case "SUNDAY"
                        RetVal += 1
                    Case "MONDAY"
                        RetVal += 2
                    Case "TUESDAY"
                        RetVal += 4
                    Case "WEDNESDAY"
                        RetVal += 8
                    Case "THURSDAY"
                        RetVal += 16
                    Case "FRIDAY"
                        RetVal += 32
                    Case "SATURDAY"
                        RetVal += 64
                End Select
                Return RetVal
            End If
            strArray = strSelectedWeeks.Split("|"c)
            For Each items As String In strArray
                strTemp = items.Trim
                strTemp = strTemp.ToUpper
                Select Case strTemp
                    Case "SUNDAY"
                        RetVal += 1
                    Case "MONDAY"
                        RetVal += 2
                    Case "TUESDAY"
                        RetVal += 4
                    Case "WEDNESDAY"
                        RetVal += 8
                    Case "THURSDAY"
                        RetVal += 16
                    Case "FRIDAY"
                        RetVal += 32
                    Case "SATURDAY"
                        RetVal += 64
                End Select
            Next
        Catch ex As Exception
        End Try
        Return RetVal
    End Function
    Private Function CalculateSelectedWeekPart(ByVal strSelectedWeekPart As String) As Integer
        ' Builds the WeeksOfMonth mask: "first" is 1, "second" 2, "third" 4 and "fourth" 8. "last"
        ' adds 0, so "last" alone gives 0 and "first|last" gives 1; the last week is set through
        ' the trigger's RunOnLastWeekOfMonth instead.
        Dim RetVal As Integer = 0
        Try
            Dim strArray() As String
            Dim str As String = ""
            If Not strSelectedWeekPart.Contains("|") Then
                str = strSelectedWeekPart.ToLower.Trim
                Select Case str
                    Case "first"
                        RetVal += 1
                    Case "second"
                        RetVal += 2
                    Case "third"
                        RetVal += 4
                    Case "fourth"
                        RetVal += 8
                    Case "last"
                        RetVal += 0
                End Select
                Return RetVal
            End If
            ' Each piece adds its week bit; "first|third|last" gives 1 + 4 + 0 = 5.
            strArray = strSelectedWeekPart.Split("|"c)
            For Each items As String In strArray
                Dim strTemp As String = items.ToLower.Trim
                Select Case strTemp
                    Case "first"
                        RetVal += 1
                    Case "second"
                        RetVal += 2
                    Case "third"
                        RetVal += 4
                    Case "fourth"
                        RetVal += 8
                    Case "last"
                        RetVal += 0
                End Select
            Next
        Catch ex As Exception
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Adds up the bits from EnumerateDayofMonths over the "|"-separated days; "1|2|31" gives 1 + 2
    ''' + 1073741824. It returns Long because the Last bit, 2147483648, does not fit in an Integer.
    ''' </summary>
    Private Function GetDayOfMonths(ByVal strdays As String) As Long
        Dim RetVal As Long = 0
        Try
            ' Text without a separator is one day; an unmatched or Nothing value gives 0.
            If Not strdays.Contains("|") Then
                RetVal = EnumerateDayofMonths(strdays)
                Return RetVal
            End If
            Dim items() As String = strdays.Split("|"c)
            For Each day As String In items
                RetVal += EnumerateDayofMonths(day.Trim)
            Next
        Catch ex As Exception
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Day n maps to 2 to the power n - 1, so "10" gives 512. "Last" is matched case-sensitively
    ''' and sets bit 32; any other text, such as "0" or "32", gives 0.
    ''' </summary>
    Private Function EnumerateDayofMonths(ByVal strDate As String) As Long
        Dim RetValue As Long = 0
        Try
            Dim str As String = strDate.Trim
            Select Case str
                Case "1"
                    RetValue = 1
                Case "2"
                    RetValue = 2
                Case "3"
                    RetValue = 4
                Case "4"
                    RetValue = 8
                Case "5"
                    RetValue = 16
                Case "6"
                    RetValue = 32
                Case "7"
                    RetValue = 64
                Case "8"
                    RetValue = 128
                Case "9"
                    RetValue = 256
                Case "10"
                    RetValue = 512
                Case "11"
                    RetValue = 1024
                Case "12"
                    RetValue = 2048
                Case "13"
                    RetValue = 4096
                Case "14"
                    RetValue = 8192
                Case "15"
                    RetValue = 16384
                Case "16"
                    RetValue = 32768
                Case "17"
                    RetValue = 65536
                Case "18"
                    RetValue = 131072
                Case "19"
                    RetValue = 262144
                Case "20"
                    RetValue = 524288
                Case "21"
                    RetValue = 1048576
                Case "22"
                    RetValue = 2097152
                Case "23"
                    RetValue = 4194304
                Case "24"
                    RetValue = 8388608
                Case "25"
                    RetValue = 16777216
                Case "26"
                    RetValue = 33554432
                Case "27"
                    RetValue = 67108864
                Case "28"
                    RetValue = 134217728
                Case "29"
                    RetValue = 268435456
                Case "30"
                    RetValue = 536870912
                Case "31"
                    RetValue = 1073741824
                Case "Last"
                    RetValue = 2147483648L
            End Select
        Catch ex As Exception
        End Try
        Return RetValue
    End Function
#End Region

End Class
End Namespace
