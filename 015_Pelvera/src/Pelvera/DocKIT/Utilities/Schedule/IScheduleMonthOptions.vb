' Chosen months of a schedule, kept together in one string, plus the inherited description.
Namespace Pelvera.DocKIT.Utilities.Schedule
#Region "Namespaces"
#End Region

    Public Interface IScheduleMonthOptions
        Inherits IScheduleAppliable

        Property SelectedMonths As String
    End Interface
End Namespace
