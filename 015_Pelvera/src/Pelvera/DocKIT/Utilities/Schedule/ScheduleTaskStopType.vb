' Whether a task is stopped when its run duration ends; 0, the unset default, leaves it running.
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.Schedule
#Region "Namespaces"
#End Region

    <XmlType("ScheduleTaskStopType", [Namespace]:="http://schemas.pelvera.com/application/schedule/")> _
    Public Enum ScheduleTaskStopType
        <XmlEnum()> DontKillJobAtDurationEnd = 0
        <XmlEnum()> KillJobAtDurationEnd = 1
    End Enum
End Namespace
