' Full settings of one scheduled task: name, integer type, parameter, enable flag, user, run type
' and timing fields, with week part and week day as enums and chosen week days as one string.
Namespace Pelvera.DocKIT.Utilities.Schedule
#Region "Namespaces"
#End Region

    Public Interface IScheduleTaskSettings
        Inherits IScheduleAppliable
        Property ScheduleTaskName As String
        Property ScheduleTaskType As Integer
        Property ScheduleParameter As String
        Property EnableSchedule As Boolean
        Property UserName As String
        Property ScheduleRunType As ScheduleTaskRunType
        Property StartTime As String
        Property DaysInterval As Integer
        Property WeeksInterval As Integer
        Property SelectedWeekDays As String
        Property DayOfMonth As Integer
        Property WeekPart As ScheduleTaskWeekPart
        Property WeekDays As ScheduleTaskWeekDays
        Property IdleInterval As Integer
        ''' <summary>
        ''' These three subs take no arguments and return nothing, so all state moves through the
        ''' properties above.
        ''' </summary>
        Sub InitializeDefaultScheduleSettings()
        Sub LoadScheduleSettings()
        Sub SaveScheduleSettings()
    End Interface
End Namespace
