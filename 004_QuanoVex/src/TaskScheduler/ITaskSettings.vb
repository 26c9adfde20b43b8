Imports System.Runtime.InteropServices

Namespace TaskScheduler
    ''' <summary>
    ''' Durations are strings in ISO 8601 duration form, e.g. PT10M. Nothing means not set.
    ''' </summary>
    <ComImport()> _
    <Guid("8FD4711D-2D02-4C8C-87E3-EFF699DE127E")> _
    Public Interface ITaskSettings
        <DispId(3)> _
        Property AllowDemandStart As Boolean
        <DispId(4)> _
        Property RestartInterval As String
        <DispId(5)> _
        Property RestartCount As Integer
        <DispId(6)> _
        Property MultipleInstances As _TASK_INSTANCES_POLICY
        <DispId(7)> _
        Property StopIfGoingOnBatteries As Boolean
        <DispId(8)> _
        Property DisallowStartIfOnBatteries As Boolean
        <DispId(9)> _
        Property AllowHardTerminate As Boolean
        <DispId(10)> _
        Property StartWhenAvailable As Boolean
        <DispId(11)> _
        Property XmlText As String
        <DispId(12)> _
        Property RunOnlyIfNetworkAvailable As Boolean
        <DispId(13)> _
        Property ExecutionTimeLimit As String
        <DispId(14)> _
        Property Enabled As Boolean
        <DispId(15)> _
        Property DeleteExpiredTaskAfter As String
        <DispId(16)> _
        Property Priority As Integer
        <DispId(17)> _
        Property Compatibility As _TASK_COMPATIBILITY
        <DispId(18)> _
        Property Hidden As Boolean
        <DispId(19)> _
        Property IdleSettings As IIdleSettings
        <DispId(20)> _
        Property RunOnlyIfIdle As Boolean
        <DispId(21)> _
        Property WakeToRun As Boolean
        <DispId(22)> _
        Property NetworkSettings As INetworkSettings
    End Interface
End Namespace
