Imports System.Runtime.InteropServices

Namespace TaskScheduler
    ''' <summary>
    ''' Create returns the trigger of the asked type; its own members (DaysInterval, DaysOfWeek,
    ''' MonthsOfYear, WeeksOfMonth, DaysOfMonth, WeeksInterval, UserId, StateChange, RandomDelay)
    ''' are reached late-bound.
    ''' </summary>
    <ComImport()> _
    <Guid("85DF5081-1B24-4F32-878A-D9D14DF4CB77")> _
    Public Interface ITriggerCollection
        Inherits IEnumerable
        <DispId(1)> _
        ReadOnly Property Count As Integer
        <DispId(0)> _
        Default ReadOnly Property Item(<[In]()> ByVal index As Integer) As ITrigger
        <DispId(2)> _
        Function Create(<[In]()> ByVal Type As _TASK_TRIGGER_TYPE2) As ITrigger
    End Interface

    <ComImport()> _
    <Guid("09941815-EA89-4B5B-89E0-2A773801FAC3")> _
    Public Interface ITrigger
        <DispId(1)> _
        ReadOnly Property Type As _TASK_TRIGGER_TYPE2
        <DispId(2)> _
        Property Id As String
        <DispId(3)> _
        Property Repetition As IRepetitionPattern
        <DispId(4)> _
        Property ExecutionTimeLimit As String
        <DispId(5)> _
        Property StartBoundary As String
        <DispId(6)> _
        Property EndBoundary As String
        <DispId(7)> _
        Property Enabled As Boolean
    End Interface

    <ComImport()> _
    <Guid("7FB9ACF1-26BE-400E-85B5-294B9C75DFD6")> _
    Public Interface IRepetitionPattern
        <DispId(1)> _
        Property Interval As String
        <DispId(2)> _
        Property Duration As String
        <DispId(3)> _
        Property StopAtDurationEnd As Boolean
    End Interface
End Namespace
