' Which week of a month a run falls in; LastWeek is 4, after FourthWeek, and is written to XML by
' name.
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.Schedule
#Region "Namespaces"
#End Region

    <XmlType("ScheduleTaskWeekPart", [Namespace]:="http://schemas.pelvera.com/application/schedule/")> _
    Public Enum ScheduleTaskWeekPart
        <XmlEnum()> FirstWeek = 0
        <XmlEnum()> SecondWeek = 1
        <XmlEnum()> ThirdWeek = 2
        <XmlEnum()> FourthWeek = 3
        <XmlEnum()> LastWeek = 4
    End Enum
End Namespace
