' Each other schedule interface here inherits this single description string.
Namespace Pelvera.DocKIT.Utilities.Schedule
#Region "Namespaces"
#End Region

    Public Interface IScheduleAppliable
        Property ScheduleTaskDescription As String
    End Interface
End Namespace
