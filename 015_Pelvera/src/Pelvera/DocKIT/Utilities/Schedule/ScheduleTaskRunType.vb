' Eight run types numbered 0 to 7; XmlType puts them in a schema namespace, and XmlEnum with no
' name writes each member's own name to XML.
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.Schedule
#Region "Namespaces"
#End Region

    <XmlType("ScheduleTaskRunType", [Namespace]:="http://schemas.pelvera.com/application/schedule/")> _
    Public Enum ScheduleTaskRunType
        <XmlEnum()> RunDaily = 0
        <XmlEnum()> RunWeekly = 1
        <XmlEnum()> RunMonthly = 2
        <XmlEnum()> RunMonthlyDayOfWeek = 3
        <XmlEnum()> RunOnce = 4
        <XmlEnum()> RunAtStartup = 5
        <XmlEnum()> RunAtLogon = 6
        <XmlEnum()> RunOnIdle = 7
    End Enum
End Namespace
