' Start, end and repeat settings of a scheduled task, with dates held as strings and repeat count
' and duration as integers; it inherits the description property.
Namespace Pelvera.DocKIT.Utilities.Schedule
#Region "Namespaces"
#End Region

    Public Interface IScheduleAdvancedOptions
        Inherits IScheduleAppliable
        Property StartDate As String
        Property HasEndDate As Boolean
        Property EndDate As String
        Property IsRepeated As Boolean
        Property RepeatedCount As Integer
        Property RepeatedDuration As Integer
        Property StopTaskIfStillRunning As ScheduleTaskStopType
    End Interface
End Namespace
