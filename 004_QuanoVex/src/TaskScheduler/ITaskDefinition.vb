Imports System.Runtime.InteropServices

Namespace TaskScheduler
    ''' <summary>
    ''' XmlText holds the whole definition in the task scheduler's XML form.
    ''' </summary>
    <ComImport()> _
    <Guid("F5BC8FC5-536D-4F77-B852-FBC1356FDEB6")> _
    Public Interface ITaskDefinition
        <DispId(1)> _
        Property RegistrationInfo As IRegistrationInfo
        <DispId(2)> _
        Property Triggers As ITriggerCollection
        <DispId(7)> _
        Property Settings As ITaskSettings
        <DispId(11)> _
        Property Data As String
        <DispId(12)> _
        Property Principal As IPrincipal
        <DispId(13)> _
        Property Actions As IActionCollection
        <DispId(14)> _
        Property XmlText As String
    End Interface

    <ComImport()> _
    <Guid("416D8B73-CB41-4EA1-805C-9BE9A5AC4A74")> _
    Public Interface IRegistrationInfo
        <DispId(1)> _
        Property Description As String
        <DispId(2)> _
        Property Author As String
        <DispId(4)> _
        Property Version As String
        <DispId(5)> _
        Property [Date] As String
    End Interface

    <ComImport()> _
    <Guid("D98D51E5-C9B4-496A-A9C1-18980261CF0F")> _
    Public Interface IPrincipal
        <DispId(1)> _
        Property Id As String
        <DispId(3)> _
        Property UserId As String
        <DispId(4)> _
        Property LogonType As _TASK_LOGON_TYPE
        <DispId(6)> _
        Property RunLevel As _TASK_RUNLEVEL
    End Interface

    <ComImport()> _
    <Guid("BAE54997-48B1-4CBE-9965-D6BE263EBEA4")> _
    Public Interface IAction
        <DispId(1)> _
        Property Id As String
        <DispId(2)> _
        ReadOnly Property Type As _TASK_ACTION_TYPE
    End Interface

    <ComImport()> _
    <Guid("505E9E68-AF89-46B8-A30F-56162A83D537")> _
    Public Interface IShowMessageAction
        Inherits IAction
        <DispId(10)> _
        Property Title As String
        <DispId(11)> _
        Property MessageBody As String
    End Interface
End Namespace
