Imports System.Runtime.InteropServices

Namespace TaskScheduler
    ''' <summary>
    ''' A folder of registered tasks. GetTask throws when no task stands under the path.
    ''' </summary>
    <ComImport()> _
    <Guid("8CFAC062-A080-4C15-9A88-AA7C2AF80DFC")> _
    Public Interface ITaskFolder
        <DispId(1)> _
        ReadOnly Property Name As String
        <DispId(0)> _
        ReadOnly Property Path As String
        <DispId(7)> _
        Function GetTask(<[In]()> ByVal Path As String) As IRegisteredTask
        <DispId(8)> _
        Sub DeleteTask(<[In]()> ByVal Name As String, <[In]()> ByVal flags As Integer)
        <DispId(10)> _
        Function RegisterTaskDefinition(<[In]()> ByVal Path As String, <[In]()> ByVal pDefinition As ITaskDefinition, <[In]()> ByVal flags As Integer, <[In]()> ByVal UserId As Object, <[In]()> ByVal password As Object, <[In]()> ByVal LogonType As _TASK_LOGON_TYPE, <[In]()> Optional ByVal sddl As Object = Nothing) As IRegisteredTask
    End Interface
End Namespace
