' Week days written to XML by member name through XmlEnum, so saved XML holds text such as Friday
' rather than its number.
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.Schedule
#Region "Namespaces"
#End Region

    <XmlType("ScheduleTaskWeekDays", [Namespace]:="http://schemas.pelvera.com/application/schedule/")> _
    Public Enum ScheduleTaskWeekDays
        <XmlEnum()> Monday = 0
        <XmlEnum()> Tuesday = 1
        <XmlEnum()> Wednesday = 2
        <XmlEnum()> Thursday = 3
        <XmlEnum()> Friday = 5
        <XmlEnum()> Saturday = 6
        <XmlEnum()> Sunday = 7
    End Enum
End Namespace
