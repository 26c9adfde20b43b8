Imports System.Runtime.InteropServices

Namespace TaskScheduler
    ''' <summary>
    ''' The scheduler's service: Connect, then read folders or start a new definition. The coclass
    ''' interface TaskScheduler below is what the program creates by CLSID.
    ''' </summary>
    <ComImport()> _
    <Guid("2FABA4C7-4DA9-4013-9697-20CC3FD40F85")> _
    Public Interface ITaskService
        <DispId(1)> _
        Function GetFolder(<[In]()> ByVal Path As String) As ITaskFolder
        <DispId(3)> _
        Function NewTask(<[In]()> ByVal flags As Integer) As ITaskDefinition
        <DispId(4)> _
        Sub Connect(<[In]()> Optional ByVal serverName As Object = Nothing, <[In]()> Optional ByVal user As Object = Nothing, <[In]()> Optional ByVal domain As Object = Nothing, <[In]()> Optional ByVal password As Object = Nothing)
        <DispId(5)> _
        ReadOnly Property Connected As Boolean
    End Interface

    <ComImport()> _
    <Guid("2FABA4C7-4DA9-4013-9697-20CC3FD40F85")> _
    Public Interface TaskScheduler
        Inherits ITaskService
    End Interface
End Namespace
