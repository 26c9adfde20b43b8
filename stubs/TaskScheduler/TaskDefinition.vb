' Stand-in for the Windows Task Scheduler service: a task definition and its parts, written to and
' read from the task scheduler's XML form (XmlText), which is also what the task file holds.
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace TaskScheduler

    Friend Class TaskDefinition
        Implements ITaskDefinition

        Friend Shared ReadOnly Ns As XNamespace = "http://schemas.microsoft.com/windows/2004/02/mit/task"
        Private Shared ReadOnly DayNames As String() = {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"}
        Private Shared ReadOnly MonthNames As String() = {"January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December"}
        Private Shared ReadOnly LogonNames As String() = {"None", "Password", "S4U", "InteractiveToken", "Group", "ServiceAccount", "InteractiveTokenOrPassword"}
        Private Shared ReadOnly InstanceNames As String() = {"Parallel", "Queue", "IgnoreNew", "StopExisting"}

        Public Property RegistrationInfo As IRegistrationInfo = New RegistrationInfo() Implements ITaskDefinition.RegistrationInfo
        Public Property Triggers As ITriggerCollection = New TriggerCollection() Implements ITaskDefinition.Triggers
        Public Property Settings As ITaskSettings = New TaskSettings() Implements ITaskDefinition.Settings
        Public Property Data As String Implements ITaskDefinition.Data
        Public Property Principal As IPrincipal = New Principal() Implements ITaskDefinition.Principal
        Public Property Actions As IActionCollection = New ActionCollection() Implements ITaskDefinition.Actions

        Friend ReadOnly Property TriggerList As List(Of Trigger)
            Get
                Return CType(Triggers, TriggerCollection).Items
            End Get
        End Property

        Public Property XmlText As String Implements ITaskDefinition.XmlText
            Get
                Return ToXml().ToString()
            End Get
            Set(value As String)
                FromXml(XDocument.Parse(value).Root)
            End Set
        End Property

        Private Shared Function E(ByVal name As String, ByVal value As Object) As XElement
            If value Is Nothing Then Return Nothing
            If TypeOf value Is Boolean Then value = If(CBool(value), "true", "false")
            Return New XElement(Ns + name, value)
        End Function

        Private Shared Function V(ByVal parent As XElement, ByVal name As String) As String
            Dim child As XElement = If(parent Is Nothing, Nothing, parent.Element(Ns + name))
            Return If(child Is Nothing, Nothing, child.Value)
        End Function

        Private Shared Function B(ByVal parent As XElement, ByVal name As String, ByVal [default] As Boolean) As Boolean
            Dim text As String = V(parent, name)
            Return If(text Is Nothing, [default], text = "true")
        End Function

        Private Shared Function Names(ByVal mask As Long, ByVal list As String()) As IEnumerable(Of XElement)
            Return list.Where(Function(n, i) (mask And (1L << i)) <> 0).Select(Function(n) New XElement(Ns + n))
        End Function

        Private Shared Function Mask(ByVal parent As XElement, ByVal list As String()) As Integer
            If parent Is Nothing Then Return 0
            Return parent.Elements().Sum(Function(x) If(Array.IndexOf(list, x.Name.LocalName) < 0, 0, 1 << Array.IndexOf(list, x.Name.LocalName)))
        End Function

        Private Function ToXml() As XElement
            Dim reg As IRegistrationInfo = RegistrationInfo
            Dim s As ITaskSettings = Settings
            Dim task As New XElement(Ns + "Task", New XAttribute("version", "1.2"),
                New XElement(Ns + "RegistrationInfo", E("Author", reg.Author), E("Description", reg.Description)),
                New XElement(Ns + "Triggers", TriggerList.Select(Function(t) TriggerToXml(t))),
                New XElement(Ns + "Principals", New XElement(Ns + "Principal", New XAttribute("id", "Author"), E("UserId", Principal.UserId),
                    E("LogonType", LogonNames(Principal.LogonType)), E("RunLevel", If(Principal.RunLevel = _TASK_RUNLEVEL.TASK_RUNLEVEL_HIGHEST, "HighestAvailable", "LeastPrivilege")))),
                New XElement(Ns + "Settings",
                    E("MultipleInstancesPolicy", InstanceNames(s.MultipleInstances)), E("DisallowStartIfOnBatteries", s.DisallowStartIfOnBatteries),
                    E("StopIfGoingOnBatteries", s.StopIfGoingOnBatteries), E("StartWhenAvailable", s.StartWhenAvailable),
                    E("RunOnlyIfNetworkAvailable", s.RunOnlyIfNetworkAvailable),
                    If(s.NetworkSettings.Name Is Nothing, Nothing, New XElement(Ns + "NetworkSettings", E("Name", s.NetworkSettings.Name))),
                    If(s.IdleSettings.IdleDuration Is Nothing AndAlso s.IdleSettings.WaitTimeout Is Nothing, Nothing,
                        New XElement(Ns + "IdleSettings", E("Duration", s.IdleSettings.IdleDuration), E("WaitTimeout", s.IdleSettings.WaitTimeout),
                            E("StopOnIdleEnd", s.IdleSettings.StopOnIdleEnd), E("RestartOnIdle", s.IdleSettings.RestartOnIdle))),
                    E("AllowStartOnDemand", s.AllowDemandStart), E("Enabled", s.Enabled), E("Hidden", s.Hidden), E("RunOnlyIfIdle", s.RunOnlyIfIdle),
                    E("WakeToRun", s.WakeToRun), E("ExecutionTimeLimit", s.ExecutionTimeLimit), E("DeleteExpiredTaskAfter", s.DeleteExpiredTaskAfter),
                    If(s.RestartInterval Is Nothing, Nothing, New XElement(Ns + "RestartOnFailure", E("Interval", s.RestartInterval), E("Count", s.RestartCount)))),
                New XElement(Ns + "Actions", New XAttribute("Context", "Author"), CType(Actions, ActionCollection).Items.Select(Function(a) ActionToXml(a))))
            Return task
        End Function

        Private Shared Function TriggerToXml(ByVal t As Trigger) As XElement
            Dim x As New XElement(Ns + "TimeTrigger")
            Select Case t.Type
                Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_DAILY, _TASK_TRIGGER_TYPE2.TASK_TRIGGER_WEEKLY, _TASK_TRIGGER_TYPE2.TASK_TRIGGER_MONTHLY, _TASK_TRIGGER_TYPE2.TASK_TRIGGER_MONTHLYDOW
                    x.Name = Ns + "CalendarTrigger"
                Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_IDLE : x.Name = Ns + "IdleTrigger"
                Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_BOOT : x.Name = Ns + "BootTrigger"
                Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_LOGON : x.Name = Ns + "LogonTrigger"
                Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_REGISTRATION : x.Name = Ns + "RegistrationTrigger"
                Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_SESSION_STATE_CHANGE : x.Name = Ns + "SessionStateChangeTrigger"
            End Select
            Dim r As IRepetitionPattern = t.Repetition
            x.Add(If(r.Interval Is Nothing, Nothing, New XElement(Ns + "Repetition", E("Interval", r.Interval), E("Duration", r.Duration), E("StopAtDurationEnd", r.StopAtDurationEnd))),
                  E("StartBoundary", t.StartBoundary), E("EndBoundary", t.EndBoundary), E("ExecutionTimeLimit", t.ExecutionTimeLimit), E("Enabled", t.Enabled),
                  E("RandomDelay", t.RandomDelay), E("UserId", t.UserId),
                  If(t.Type = _TASK_TRIGGER_TYPE2.TASK_TRIGGER_SESSION_STATE_CHANGE, E("StateChange", CType(t.StateChange, _TASK_SESSION_STATE_CHANGE_TYPE).ToString()), Nothing))
            Select Case t.Type
                Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_DAILY
                    x.Add(New XElement(Ns + "ScheduleByDay", E("DaysInterval", t.DaysInterval)))
                Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_WEEKLY
                    x.Add(New XElement(Ns + "ScheduleByWeek", E("WeeksInterval", t.WeeksInterval), New XElement(Ns + "DaysOfWeek", Names(t.DaysOfWeek, DayNames))))
                Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_MONTHLY
                    Dim days = Enumerable.Range(0, 32).Where(Function(i) (t.DaysOfMonth And (1L << i)) <> 0).Select(Function(i) E("Day", If(i = 31, "Last", CStr(i + 1))))
                    x.Add(New XElement(Ns + "ScheduleByMonth", New XElement(Ns + "DaysOfMonth", days), New XElement(Ns + "Months", Names(t.MonthsOfYear, MonthNames))))
                Case _TASK_TRIGGER_TYPE2.TASK_TRIGGER_MONTHLYDOW
                    Dim weeks = Enumerable.Range(0, 4).Where(Function(i) (t.WeeksOfMonth And (1 << i)) <> 0).Select(Function(i) E("Week", CStr(i + 1))).ToList()
                    If t.RunOnLastWeekOfMonth Then weeks.Add(E("Week", "Last"))
                    x.Add(New XElement(Ns + "ScheduleByMonthDayOfWeek", New XElement(Ns + "Weeks", weeks), New XElement(Ns + "DaysOfWeek", Names(t.DaysOfWeek, DayNames)), New XElement(Ns + "Months", Names(t.MonthsOfYear, MonthNames))))
            End Select
            Return x
        End Function

        Private Shared Function ActionToXml(ByVal a As TaskAction) As XElement
            Select Case a.Type
                Case _TASK_ACTION_TYPE.TASK_ACTION_SEND_EMAIL
                    Return New XElement(Ns + "SendEmail", E("Server", a.Server), E("Subject", a.Subject), E("To", a.To), E("Cc", a.Cc), E("Bcc", a.Bcc), E("From", a.From), E("Body", a.Body),
                        If(a.Attachments Is Nothing, Nothing, New XElement(Ns + "Attachments", a.Attachments.Cast(Of Object).Select(Function(f) E("File", f)))))
                Case _TASK_ACTION_TYPE.TASK_ACTION_SHOW_MESSAGE
                    Return New XElement(Ns + "ShowMessage", E("Title", a.Title), E("Body", a.MessageBody))
                Case Else
                    Return New XElement(Ns + "Exec", E("Command", a.Path), E("Arguments", a.Arguments))
            End Select
        End Function

        Private Sub FromXml(ByVal task As XElement)
            Dim reg As XElement = task.Element(Ns + "RegistrationInfo")
            RegistrationInfo = New RegistrationInfo() With {.Author = V(reg, "Author"), .Description = V(reg, "Description")}
            Dim p As XElement = task.Element(Ns + "Principals")?.Element(Ns + "Principal")
            Principal = New Principal() With {.UserId = V(p, "UserId"), .LogonType = CType(Math.Max(0, Array.IndexOf(LogonNames, V(p, "LogonType"))), _TASK_LOGON_TYPE),
                .RunLevel = If(V(p, "RunLevel") = "HighestAvailable", _TASK_RUNLEVEL.TASK_RUNLEVEL_HIGHEST, _TASK_RUNLEVEL.TASK_RUNLEVEL_LUA)}
            Dim x As XElement = task.Element(Ns + "Settings")
            Dim idle As XElement = x?.Element(Ns + "IdleSettings")
            Dim restart As XElement = x?.Element(Ns + "RestartOnFailure")
            Settings = New TaskSettings() With {
                .MultipleInstances = CType(Math.Max(0, Array.IndexOf(InstanceNames, If(V(x, "MultipleInstancesPolicy"), "IgnoreNew"))), _TASK_INSTANCES_POLICY),
                .DisallowStartIfOnBatteries = B(x, "DisallowStartIfOnBatteries", False), .StopIfGoingOnBatteries = B(x, "StopIfGoingOnBatteries", False),
                .StartWhenAvailable = B(x, "StartWhenAvailable", False), .RunOnlyIfNetworkAvailable = B(x, "RunOnlyIfNetworkAvailable", False),
                .AllowDemandStart = B(x, "AllowStartOnDemand", True), .Enabled = B(x, "Enabled", True), .Hidden = B(x, "Hidden", False),
                .RunOnlyIfIdle = B(x, "RunOnlyIfIdle", False), .WakeToRun = B(x, "WakeToRun", False),
                .ExecutionTimeLimit = V(x, "ExecutionTimeLimit"), .DeleteExpiredTaskAfter = V(x, "DeleteExpiredTaskAfter"),
                .RestartInterval = V(restart, "Interval"), .RestartCount = CInt(Val(V(restart, "Count"))),
                .NetworkSettings = New NetworkSettings() With {.Name = V(x?.Element(Ns + "NetworkSettings"), "Name")},
                .IdleSettings = New IdleSettings() With {.IdleDuration = V(idle, "Duration"), .WaitTimeout = V(idle, "WaitTimeout"),
                    .StopOnIdleEnd = B(idle, "StopOnIdleEnd", False), .RestartOnIdle = B(idle, "RestartOnIdle", False)}}
            Dim triggerList As New TriggerCollection()
            For Each t As XElement In If(task.Element(Ns + "Triggers")?.Elements(), Enumerable.Empty(Of XElement)())
                triggerList.Items.Add(TriggerFromXml(t))
            Next
            Triggers = triggerList
            Dim actionList As New ActionCollection()
            For Each a As XElement In If(task.Element(Ns + "Actions")?.Elements(), Enumerable.Empty(Of XElement)())
                Dim action As TaskAction
                Select Case a.Name.LocalName
                    Case "SendEmail"
                        action = New TaskAction(_TASK_ACTION_TYPE.TASK_ACTION_SEND_EMAIL) With {.Server = V(a, "Server"), .Subject = V(a, "Subject"), .To = V(a, "To"), .Cc = V(a, "Cc"),
                            .Bcc = V(a, "Bcc"), .From = V(a, "From"), .Body = V(a, "Body")}
                        If a.Element(Ns + "Attachments") IsNot Nothing Then action.Attachments = a.Element(Ns + "Attachments").Elements().Select(Function(f) f.Value).ToArray()
                    Case "ShowMessage"
                        action = New TaskAction(_TASK_ACTION_TYPE.TASK_ACTION_SHOW_MESSAGE) With {.Title = V(a, "Title"), .MessageBody = V(a, "Body")}
                    Case Else
                        action = New TaskAction(_TASK_ACTION_TYPE.TASK_ACTION_EXEC) With {.Path = V(a, "Command"), .Arguments = V(a, "Arguments")}
                End Select
                actionList.Items.Add(action)
            Next
            Actions = actionList
        End Sub

        Private Shared Function TriggerFromXml(ByVal x As XElement) As Trigger
            Dim type As _TASK_TRIGGER_TYPE2 = _TASK_TRIGGER_TYPE2.TASK_TRIGGER_TIME
            Dim day As XElement = x.Element(Ns + "ScheduleByDay"), week As XElement = x.Element(Ns + "ScheduleByWeek")
            Dim month As XElement = x.Element(Ns + "ScheduleByMonth"), monthDow As XElement = x.Element(Ns + "ScheduleByMonthDayOfWeek")
            Select Case x.Name.LocalName
                Case "CalendarTrigger"
                    type = If(day IsNot Nothing, _TASK_TRIGGER_TYPE2.TASK_TRIGGER_DAILY, If(week IsNot Nothing, _TASK_TRIGGER_TYPE2.TASK_TRIGGER_WEEKLY,
                        If(month IsNot Nothing, _TASK_TRIGGER_TYPE2.TASK_TRIGGER_MONTHLY, _TASK_TRIGGER_TYPE2.TASK_TRIGGER_MONTHLYDOW)))
                Case "IdleTrigger" : type = _TASK_TRIGGER_TYPE2.TASK_TRIGGER_IDLE
                Case "BootTrigger" : type = _TASK_TRIGGER_TYPE2.TASK_TRIGGER_BOOT
                Case "LogonTrigger" : type = _TASK_TRIGGER_TYPE2.TASK_TRIGGER_LOGON
                Case "RegistrationTrigger" : type = _TASK_TRIGGER_TYPE2.TASK_TRIGGER_REGISTRATION
                Case "SessionStateChangeTrigger" : type = _TASK_TRIGGER_TYPE2.TASK_TRIGGER_SESSION_STATE_CHANGE
            End Select
            Dim t As New Trigger(type) With {.StartBoundary = V(x, "StartBoundary"), .EndBoundary = V(x, "EndBoundary"), .ExecutionTimeLimit = V(x, "ExecutionTimeLimit"),
                .Enabled = B(x, "Enabled", True), .RandomDelay = V(x, "RandomDelay"), .UserId = V(x, "UserId")}
            If V(x, "StateChange") IsNot Nothing Then t.StateChange = CInt([Enum].Parse(GetType(_TASK_SESSION_STATE_CHANGE_TYPE), V(x, "StateChange")))
            Dim r As XElement = x.Element(Ns + "Repetition")
            t.Repetition = New RepetitionPattern() With {.Interval = V(r, "Interval"), .Duration = V(r, "Duration"), .StopAtDurationEnd = B(r, "StopAtDurationEnd", False)}
            If day IsNot Nothing Then t.DaysInterval = CInt(Val(V(day, "DaysInterval")))
            If week IsNot Nothing Then
                t.WeeksInterval = CInt(Val(V(week, "WeeksInterval")))
                t.DaysOfWeek = Mask(week.Element(Ns + "DaysOfWeek"), DayNames)
            End If
            If month IsNot Nothing Then
                t.MonthsOfYear = Mask(month.Element(Ns + "Months"), MonthNames)
                t.DaysOfMonth = month.Element(Ns + "DaysOfMonth").Elements().Sum(Function(d) If(d.Value = "Last", 1L << 31, 1L << (CInt(d.Value) - 1)))
            End If
            If monthDow IsNot Nothing Then
                t.MonthsOfYear = Mask(monthDow.Element(Ns + "Months"), MonthNames)
                t.DaysOfWeek = Mask(monthDow.Element(Ns + "DaysOfWeek"), DayNames)
                t.WeeksOfMonth = monthDow.Element(Ns + "Weeks").Elements().Where(Function(w) w.Value <> "Last").Sum(Function(w) 1 << (CInt(w.Value) - 1))
                t.RunOnLastWeekOfMonth = monthDow.Element(Ns + "Weeks").Elements().Any(Function(w) w.Value = "Last")
            End If
            Return t
        End Function
    End Class

    Friend Class RegistrationInfo
        Implements IRegistrationInfo
        Public Property Description As String Implements IRegistrationInfo.Description
        Public Property Author As String Implements IRegistrationInfo.Author
        Public Property Version As String Implements IRegistrationInfo.Version
        Public Property [Date] As String Implements IRegistrationInfo.Date
    End Class

    Friend Class Principal
        Implements IPrincipal
        Public Property Id As String = "Author" Implements IPrincipal.Id
        Public Property UserId As String Implements IPrincipal.UserId
        Public Property LogonType As _TASK_LOGON_TYPE = _TASK_LOGON_TYPE.TASK_LOGON_INTERACTIVE_TOKEN Implements IPrincipal.LogonType
        Public Property RunLevel As _TASK_RUNLEVEL Implements IPrincipal.RunLevel
    End Class

    Friend Class TaskSettings
        Implements ITaskSettings
        Public Property AllowDemandStart As Boolean = True Implements ITaskSettings.AllowDemandStart
        Public Property RestartInterval As String Implements ITaskSettings.RestartInterval
        Public Property RestartCount As Integer Implements ITaskSettings.RestartCount
        Public Property MultipleInstances As _TASK_INSTANCES_POLICY = _TASK_INSTANCES_POLICY.TASK_INSTANCES_IGNORE_NEW Implements ITaskSettings.MultipleInstances
        Public Property StopIfGoingOnBatteries As Boolean Implements ITaskSettings.StopIfGoingOnBatteries
        Public Property DisallowStartIfOnBatteries As Boolean Implements ITaskSettings.DisallowStartIfOnBatteries
        Public Property AllowHardTerminate As Boolean = True Implements ITaskSettings.AllowHardTerminate
        Public Property StartWhenAvailable As Boolean Implements ITaskSettings.StartWhenAvailable
        Public Property XmlText As String Implements ITaskSettings.XmlText
        Public Property RunOnlyIfNetworkAvailable As Boolean Implements ITaskSettings.RunOnlyIfNetworkAvailable
        Public Property ExecutionTimeLimit As String Implements ITaskSettings.ExecutionTimeLimit
        Public Property Enabled As Boolean = True Implements ITaskSettings.Enabled
        Public Property DeleteExpiredTaskAfter As String Implements ITaskSettings.DeleteExpiredTaskAfter
        Public Property Priority As Integer = 7 Implements ITaskSettings.Priority
        Public Property Compatibility As _TASK_COMPATIBILITY = _TASK_COMPATIBILITY.TASK_COMPATIBILITY_V2 Implements ITaskSettings.Compatibility
        Public Property Hidden As Boolean Implements ITaskSettings.Hidden
        Public Property IdleSettings As IIdleSettings = New IdleSettings() Implements ITaskSettings.IdleSettings
        Public Property RunOnlyIfIdle As Boolean Implements ITaskSettings.RunOnlyIfIdle
        Public Property WakeToRun As Boolean Implements ITaskSettings.WakeToRun
        Public Property NetworkSettings As INetworkSettings = New NetworkSettings() Implements ITaskSettings.NetworkSettings
    End Class

    Friend Class IdleSettings
        Implements IIdleSettings
        Public Property IdleDuration As String Implements IIdleSettings.IdleDuration
        Public Property WaitTimeout As String Implements IIdleSettings.WaitTimeout
        Public Property StopOnIdleEnd As Boolean Implements IIdleSettings.StopOnIdleEnd
        Public Property RestartOnIdle As Boolean Implements IIdleSettings.RestartOnIdle
    End Class

    Friend Class NetworkSettings
        Implements INetworkSettings
        Public Property Name As String Implements INetworkSettings.Name
    End Class

    Friend Class RepetitionPattern
        Implements IRepetitionPattern
        Public Property Interval As String Implements IRepetitionPattern.Interval
        Public Property Duration As String Implements IRepetitionPattern.Duration
        Public Property StopAtDurationEnd As Boolean Implements IRepetitionPattern.StopAtDurationEnd
    End Class

    Friend Class TriggerCollection
        Implements ITriggerCollection
        Friend ReadOnly Items As New List(Of Trigger)

        Public ReadOnly Property Count As Integer Implements ITriggerCollection.Count
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ITrigger Implements ITriggerCollection.Item
            Get
                Return Items(index - 1)
            End Get
        End Property

        Public Function Create(Type As _TASK_TRIGGER_TYPE2) As ITrigger Implements ITriggerCollection.Create
            Dim t As New Trigger(Type)
            Items.Add(t)
            Return t
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' One class for every trigger type; the members of the calendar, logon and session triggers
    ''' are reached late-bound, as the program does.
    ''' </summary>
    Public Class Trigger
        Implements ITrigger

        Friend Sub New(ByVal type As _TASK_TRIGGER_TYPE2)
            _type = type
        End Sub

        Private ReadOnly _type As _TASK_TRIGGER_TYPE2
        Public ReadOnly Property Type As _TASK_TRIGGER_TYPE2 Implements ITrigger.Type
            Get
                Return _type
            End Get
        End Property
        Public Property Id As String Implements ITrigger.Id
        Public Property Repetition As IRepetitionPattern = New RepetitionPattern() Implements ITrigger.Repetition
        Public Property ExecutionTimeLimit As String Implements ITrigger.ExecutionTimeLimit
        Public Property StartBoundary As String Implements ITrigger.StartBoundary
        Public Property EndBoundary As String Implements ITrigger.EndBoundary
        Public Property Enabled As Boolean = True Implements ITrigger.Enabled
        Public Property RandomDelay As String
        Public Property DaysInterval As Short
        Public Property WeeksInterval As Short
        Public Property DaysOfWeek As Short
        Public Property WeeksOfMonth As Short
        Public Property RunOnLastWeekOfMonth As Boolean
        Public Property MonthsOfYear As Short
        Public Property DaysOfMonth As Long
        Public Property UserId As String
        Public Property StateChange As Integer
    End Class

    Friend Class ActionCollection
        Implements IActionCollection
        Friend ReadOnly Items As New List(Of TaskAction)

        Default Public ReadOnly Property Item(index As Integer) As IAction Implements IActionCollection.Item
            Get
                Return Items(index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IActionCollection.GetEnumerator, IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Public Function Create(Type As _TASK_ACTION_TYPE) As IAction Implements IActionCollection.Create
            Dim a As New TaskAction(Type)
            Items.Add(a)
            Return a
        End Function
    End Class

    ''' <summary>
    ''' One class for the Exec, SendEmail and ShowMessage actions; Type says which it is.
    ''' </summary>
    Public Class TaskAction
        Implements IExecAction, IEmailAction, IShowMessageAction

        Friend Sub New(ByVal type As _TASK_ACTION_TYPE)
            _type = type
        End Sub

        Private ReadOnly _type As _TASK_ACTION_TYPE
        Public ReadOnly Property Type As _TASK_ACTION_TYPE Implements IAction.Type
            Get
                Return _type
            End Get
        End Property
        Public Property Id As String Implements IAction.Id
        Public Property Path As String Implements IExecAction.Path
        Public Property Arguments As String Implements IExecAction.Arguments
        Public Property Server As String Implements IEmailAction.Server
        Public Property Subject As String Implements IEmailAction.Subject
        Public Property [To] As String Implements IEmailAction.To
        Public Property Cc As String Implements IEmailAction.Cc
        Public Property Bcc As String Implements IEmailAction.Bcc
        Public Property From As String Implements IEmailAction.From
        Public Property Body As String Implements IEmailAction.Body
        Public Property Attachments As Array Implements IEmailAction.Attachments
        Public Property Title As String Implements IShowMessageAction.Title
        Public Property MessageBody As String Implements IShowMessageAction.MessageBody
    End Class
End Namespace
