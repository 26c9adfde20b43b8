' A password string with two flags, one marking an error account and one a changed password.
Namespace Pelvera.DocKIT.Utilities.Schedule
#Region "Namespaces"
#End Region

    Public Interface ISchedulePasswordSettings
        Inherits IScheduleAppliable
        Property Password As String
        Property IsErrorAccount As Boolean
        Property HasPasswordChanged As Boolean
    End Interface
End Namespace
