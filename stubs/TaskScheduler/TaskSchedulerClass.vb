' Stand-in for the Windows Task Scheduler service, which the program creates by its CLSID. There is
' no COM here: this class carries that CLSID, keeps each registered task as a task XML file in a
' folder (TASK_SCHEDULER_FOLDER, else TaskScheduler\Tasks under the local application data) and
' starts a task's Exec actions as processes when it is run.
Imports System.Diagnostics
Imports System.IO
Imports System.Runtime.InteropServices

Namespace TaskScheduler

    <Guid("0F87369F-A4E5-4CFC-BD3E-73E6154572DD")> _
    <ProgId("Schedule.Service")> _
    Public Class TaskSchedulerClass
        Implements TaskScheduler

        Private _connected As Boolean

        Public Sub Connect(Optional serverName As Object = Nothing, Optional user As Object = Nothing, Optional domain As Object = Nothing, Optional password As Object = Nothing) Implements ITaskService.Connect
            Directory.CreateDirectory(TasksFolder)
            _connected = True
        End Sub

        Public ReadOnly Property Connected As Boolean Implements ITaskService.Connected
            Get
                Return _connected
            End Get
        End Property

        Public Function GetFolder(Path As String) As ITaskFolder Implements ITaskService.GetFolder
            If Not _connected Then Throw New InvalidOperationException("The task service is not connected.")
            If Path <> "\" Then Throw New FileNotFoundException("No such task folder.", Path)
            Return New TaskFolder()
        End Function

        Public Function NewTask(flags As Integer) As ITaskDefinition Implements ITaskService.NewTask
            Return New TaskDefinition()
        End Function

        Friend Shared ReadOnly Property TasksFolder As String
            Get
                Dim folder As String = Environment.GetEnvironmentVariable("TASK_SCHEDULER_FOLDER")
                If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TaskScheduler", "Tasks")
                Return folder
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The root folder "\": one file per task.
    ''' </summary>
    Friend Class TaskFolder
        Implements ITaskFolder

        Public ReadOnly Property Name As String Implements ITaskFolder.Name
            Get
                Return "\"
            End Get
        End Property

        Public ReadOnly Property Path As String Implements ITaskFolder.Path
            Get
                Return "\"
            End Get
        End Property

        Friend Shared Function TaskFile(ByVal taskPath As String) As String
            Return IO.Path.Combine(TaskSchedulerClass.TasksFolder, taskPath.TrimStart("\"c) & ".xml")
        End Function

        Public Function GetTask(Path As String) As IRegisteredTask Implements ITaskFolder.GetTask
            Dim file As String = TaskFile(Path)
            If Not IO.File.Exists(file) Then Throw New FileNotFoundException("The task does not exist.", Path)
            Dim definition As New TaskDefinition()
            definition.XmlText = IO.File.ReadAllText(file)
            Return New RegisteredTask(Path.TrimStart("\"c), definition)
        End Function

        Public Sub DeleteTask(Name As String, flags As Integer) Implements ITaskFolder.DeleteTask
            Dim file As String = TaskFile(Name)
            If Not IO.File.Exists(file) Then Throw New FileNotFoundException("The task does not exist.", Name)
            IO.File.Delete(file)
        End Sub

        Public Function RegisterTaskDefinition(Path As String, pDefinition As ITaskDefinition, flags As Integer, UserId As Object, password As Object, LogonType As _TASK_LOGON_TYPE, Optional sddl As Object = Nothing) As IRegisteredTask Implements ITaskFolder.RegisterTaskDefinition
            If String.IsNullOrEmpty(Path) Then Throw New ArgumentException("A task needs a name.")
            Dim file As String = TaskFile(Path)
            Dim exists As Boolean = IO.File.Exists(file)
            If exists AndAlso (flags And TASK_CREATION.TASK_UPDATE) = 0 Then Throw New IOException("The task already exists.")
            If Not exists AndAlso (flags And TASK_CREATION.TASK_CREATE) = 0 Then Throw New FileNotFoundException("The task does not exist.", Path)
            If UserId IsNot Nothing AndAlso CStr(UserId) <> "" Then pDefinition.Principal.UserId = CStr(UserId)
            pDefinition.Principal.LogonType = LogonType
            If (flags And TASK_CREATION.TASK_VALIDATE_ONLY) = 0 Then
                Directory.CreateDirectory(TaskSchedulerClass.TasksFolder)
                IO.File.WriteAllText(file, pDefinition.XmlText)
            End If
            Return GetTask(Path)
        End Function
    End Class

    ''' <summary>
    ''' A task read from its file. Run starts the Exec actions; the processes are kept per task
    ''' name, so Stop and State see them from any instance of the service.
    ''' </summary>
    Friend Class RegisteredTask
        Implements IRegisteredTask

        Private Shared ReadOnly Running As New Dictionary(Of String, List(Of Process))(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly LastRuns As New Dictionary(Of String, Date)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _name As String
        Private ReadOnly _definition As TaskDefinition

        Friend Sub New(ByVal name As String, ByVal definition As TaskDefinition)
            _name = name
            _definition = definition
        End Sub

        Public ReadOnly Property Name As String Implements IRegisteredTask.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Path As String Implements IRegisteredTask.Path
            Get
                Return "\" & _name
            End Get
        End Property

        Public ReadOnly Property State As _TASK_STATE Implements IRegisteredTask.State
            Get
                If Not Enabled Then Return _TASK_STATE.TASK_STATE_DISABLED
                SyncLock Running
                    If Running.ContainsKey(_name) AndAlso Running(_name).Any(Function(p) Not p.HasExited) Then Return _TASK_STATE.TASK_STATE_RUNNING
                End SyncLock
                Return _TASK_STATE.TASK_STATE_READY
            End Get
        End Property

        Public Property Enabled As Boolean Implements IRegisteredTask.Enabled
            Get
                Return _definition.Settings.Enabled
            End Get
            Set(value As Boolean)
                _definition.Settings.Enabled = value
                IO.File.WriteAllText(TaskFolder.TaskFile(_name), _definition.XmlText)
            End Set
        End Property

        Public Function Run(params As Object) As Object Implements IRegisteredTask.Run
            Dim started As New List(Of Process)
            For Each action As TaskAction In _definition.Actions
                If action.Type = _TASK_ACTION_TYPE.TASK_ACTION_EXEC AndAlso Not String.IsNullOrEmpty(action.Path) Then
                    Dim info As New ProcessStartInfo(action.Path, If(action.Arguments, "")) With {.UseShellExecute = False}
                    started.Add(Process.Start(info))
                End If
            Next
            SyncLock Running
                If Not Running.ContainsKey(_name) Then Running(_name) = New List(Of Process)
                Running(_name).AddRange(started)
                LastRuns(_name) = Date.Now
            End SyncLock
            Return started
        End Function

        Public Sub [Stop](flags As Integer) Implements IRegisteredTask.Stop
            SyncLock Running
                If Not Running.ContainsKey(_name) Then Return
                For Each p As Process In Running(_name)
                    Try
                        If Not p.HasExited Then p.Kill()
                    Catch ex As InvalidOperationException
                    End Try
                Next
                Running.Remove(_name)
            End SyncLock
        End Sub

        Public ReadOnly Property LastRunTime As Date Implements IRegisteredTask.LastRunTime
            Get
                SyncLock Running
                    If LastRuns.ContainsKey(_name) Then Return LastRuns(_name)
                End SyncLock
                Return Date.MinValue
            End Get
        End Property

        Public ReadOnly Property NumberOfMissedRuns As Integer Implements IRegisteredTask.NumberOfMissedRuns
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' The earliest start boundary still to come among the enabled triggers.
        ''' </summary>
        Public ReadOnly Property NextRunTime As Date Implements IRegisteredTask.NextRunTime
            Get
                Dim starts = _definition.TriggerList.Where(Function(t) t.Enabled AndAlso Not String.IsNullOrEmpty(t.StartBoundary)).Select(Function(t) Date.Parse(t.StartBoundary, Globalization.CultureInfo.InvariantCulture)).Where(Function(d) d > Date.Now)
                Return If(starts.Any(), starts.Min(), Date.MinValue)
            End Get
        End Property

        Public ReadOnly Property Definition As ITaskDefinition Implements IRegisteredTask.Definition
            Get
                Return _definition
            End Get
        End Property

        Public ReadOnly Property Xml As String Implements IRegisteredTask.Xml
            Get
                Return _definition.XmlText
            End Get
        End Property
    End Class
End Namespace
