' Describes when a scheduled task fires and how long it may run, as plain auto-properties with no
' logic. It covers start and end times, a run type with day, week and month selections, idle,
' session-change and user conditions, and repeat, delay and stop limits.
Imports System.Security.Permissions
Imports System.Xml.Serialization
Imports TaskScheduler

Namespace QuanoVex
    Public Class ScheduleTrigger

#Region "Properties"

        Public Property StartDateTime As Date

        Public Property EndDateTime As Date

        Public Property DoesExpires As Boolean

        Public Property EnableSchedule As Boolean

        Public Property ScheduleRunType As ScheduleTaskRunType

        Public Property DaysInterval As Integer

        Public Property WeeksInterval As Integer

        ''' <summary>
        ''' Weekdays, days of month and months are each held as one string rather than a list, so
        ''' their format is whatever the code that fills them uses.
        ''' </summary>
        Public Property SelectedWeekDays As String

        Public Property DaysOfMonth As String

        Public Property SelectedMonths As String

        Public Property UserId As String

        Public Property IdleInterval As Integer

        Public Property SelectedWeekParts As String

        Public Property SessionStateChange As ScheduleTaskSessionChangeState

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

        Public Property TriggerDescription As String

#End Region

    End Class
End Namespace
