Imports System.Runtime.InteropServices

Namespace TaskScheduler
    <ComImport()> _
    <Guid("9C86F320-DEE3-4DD1-B972-A303F26B061E")> _
    Public Interface IRegisteredTask
        <DispId(1)> _
        ReadOnly Property Name As String
        <DispId(0)> _
        ReadOnly Property Path As String
        <DispId(2)> _
        ReadOnly Property State As _TASK_STATE
        <DispId(3)> _
        Property Enabled As Boolean
        ''' <summary>
        ''' Starts the task's actions now and returns what runs.
        ''' </summary>
        <DispId(5)> _
        Function Run(<[In]()> ByVal params As Object) As Object
        <DispId(8)> _
        ReadOnly Property LastRunTime As Date
        <DispId(10)> _
        ReadOnly Property NumberOfMissedRuns As Integer
        <DispId(11)> _
        ReadOnly Property NextRunTime As Date
        <DispId(12)> _
        ReadOnly Property Definition As ITaskDefinition
        <DispId(13)> _
        ReadOnly Property Xml As String
        <DispId(16)> _
        Sub [Stop](<[In]()> ByVal flags As Integer)
    End Interface
End Namespace
