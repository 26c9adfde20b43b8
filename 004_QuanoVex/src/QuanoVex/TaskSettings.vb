' Defines an object graph that XmlSerializer turns into a task document whose root element is
' Task. TaskSettings gathers registration info, the run-as principal, general settings, and arrays
' of triggers and actions. Trigger and Actions repeat the fields of ScheduleTrigger and
' ScheduleTaskAction but hold the enum-typed values as strings. Public fields and properties
' become child elements unless they are marked as attributes, and the serializer relies on the
' public parameterless constructors these classes get by default.
Imports System.Xml
Imports System.Xml.Serialization

Namespace QuanoVex
    <XmlRoot(ElementName:="Task")> _
    Public Class TaskSettings
        Public Registration As RegistrationInfo
        Public Principal As Principals
        ''' <summary>
        ''' Serialized as a Triggers wrapper element with one child element per array item; with no
        ''' XmlArrayItem given, each child is named Trigger after the item type, and a Nothing array
        ''' writes no wrapper.
        ''' </summary>
        <XmlArray("Triggers")> _
       Public Trigger As Trigger()
        Public Setting As Settings
        ''' <summary>
        ''' Items go under an Actions wrapper, and because there is no XmlArrayItem, each item
        ''' element is also named Actions after its class.
        ''' </summary>
        <XmlArray("Actions")> _
        Public Action As Actions()
    End Class

    ''' <summary>
    ''' Mirrors ScheduleTrigger in serializable form: ScheduleRunType and SessionStateChange are
    ''' strings here, and WeekPart and WeekDays exist only in this class.
    ''' </summary>
    Public Class Trigger
        Public Property ScheduleRunType As String
        Public Property StartDateTime As Date
        Public Property EndDateTime As Date
        Public Property DoesExpires As Boolean
        Public Property EnableSchedule As Boolean
        Public Property DaysInterval As Integer
        Public Property WeeksInterval As Integer
        Public Property SelectedWeekDays As String
        Public Property DaysOfMonth As String
        Public Property SelectedMonths As String
        Public Property WeekPart As String
        Public Property WeekDays As String
        Public Property UserId As String
        Public Property IdleInterval As Integer
        Public Property SelectedWeekParts As String
        Public Property SessionStateChange As String
        Public Property IsAnyUser As Boolean
        Public Property IsSpecificUser As Boolean
        Public Property StopTaskIfStillRunning As Boolean
        Public Property RepeatCount As String
        Public Property HasEndDate As Boolean
        Public Property IsRepeated As Boolean
        Public Property RepeatDuration As String
        Public Property IsDelayStart As Boolean
        Public Property DelayStartCount As String
        Public Property IsStopLongerRun As Boolean
        Public Property StopTaskTimeLimit As String

    End Class
    ''' <summary>
    ''' All three fields serialize as attributes of the Principal element rather than as child
    ''' elements.
    ''' </summary>
    Public Class Principals
        <XmlAttribute("Run As Account")> _
        Public UserName As String
        <XmlAttribute("Logon Type")> _
       Public LogonType As String
        <XmlAttribute("Run Type")> _
        Public RunType As String
    End Class
    Public Class Settings
        Public TaskInstance As String
        Public Hidden As Boolean
        Public Enabled As Boolean
        Public AllowStartOnDemand As Boolean
        Public StartWhenAvailable As Boolean
        Public ExecutionTimeLimit As String
        Public DeleteExpiredTaskAfter As String
        Public IsRunOnIdleOnly As Boolean
        ''' <summary>
        ''' Restart, IdleSetting and network are nested objects that serialize as child elements of
        ''' Setting, and any left as Nothing is omitted.
        ''' </summary>
        Public Restart As RestartOnFailure
        Public IdleSetting As IdleSettings
        Public network As NetworkDetails

    End Class
    Public Class IdleSettings
        Public Duration As String
        Public WaitTimeout As String
        Public StopOnIdleEnd As Boolean
        Public RestartOnIdle As Boolean
    End Class
    Public Class RestartOnFailure
        Public Interval As String
        Public [Count] As Integer
    End Class
    Public Class NetworkDetails
        Public RunOnlyIfNetworkAvailable As Boolean
        Public NetworkName As String
    End Class
    Public Class RegistrationInfo
        Public Author As String
        Public Description As String
        <XmlAttribute("Task Name")> _
        Public TaskName As String
    End Class
    Public Class Actions
#Region "Properties"

        Public Property ActionType As String
        Public Property ScheduleTaskRunnerAbsolutePath As String
        Public Property ScheduleTaskRunnerArguments As String
        Public Property SMTPServer As String
        Public Property MailSubject As String
        Public Property MailFrom As String
        Public Property MailTo As String
        Public Property MailCC As String
        Public Property MailBCC As String
        Public Property MailBody As String
        Public Property MailAttachment As List(Of String)
        Public Property MailHeaderFields As String
        Public Property Id As String
        Public Property MessageBody As String
        Public Property MessageTitle As String

#End Region

    End Class

End Namespace
