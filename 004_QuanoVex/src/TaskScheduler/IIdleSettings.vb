' Declares the COM interop view of a task's idle conditions: how long the machine must be idle,
' how long to wait for that, and whether to stop or restart as idleness ends and resumes.
Imports TaskScheduler
Imports System.Runtime.InteropServices

Namespace TaskScheduler
    <ComImport()> _
    <Guid("84594461-0053-4342-A8FD-088FABF11F32")> _
    Public Interface IIdleSettings

#Region "property"

        <DispId(1)> _
        Property IdleDuration As String
        <DispId(2)> _
        Property WaitTimeout As String
        <DispId(3)> _
        Property StopOnIdleEnd As Boolean
        <DispId(4)> _
        Property RestartOnIdle As Boolean

#End Region

    End Interface
End Namespace
