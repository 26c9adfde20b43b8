Namespace QuanoVex
    ''' <summary>
    ''' Run types of a schedule trigger. The first eight keep the numbers of the schedule run types
    ''' in the utilities library, and the schedule dialog uses those numbers as combo indexes.
    ''' DONTSTART and Reimport mark a task that is not scheduled.
    ''' </summary>
    Public Enum ScheduleTaskRunType
        RunDaily = 0
        RunWeekly = 1
        RunMonthly = 2
        RunMonthlyDayOfWeek = 3
        RunOnce = 4
        RunAtStartup = 5
        RunAtLogon = 6
        RunOnIdle = 7
        RunOnCreationORModification = 8
        RunOnSessionChangeState = 9
        DONTSTART = 10
        Reimport = 11
    End Enum

    Public Enum ScheduleTaskActionType
        ExecAction = 0
        EmailAction = 1
        MessageAction = 2
    End Enum

    Public Enum ScheduleTaskMultipleInstance
        TaskInstanceIgnoreNew = 0
        TaskInstanceParallel = 1
        TaskInstanceQueue = 2
        TaskInstanceStopExisting = 3
    End Enum

    Public Enum ScheduleTaskWeekPart
        FirstWeek = 0
        SecondWeek = 1
        ThirdWeek = 2
        FourthWeek = 3
    End Enum

    ''' <summary>
    ''' Numbers follow the session state change types of the task scheduler, because a trigger
    ''' stores this value as it is. A trigger of another kind holds None.
    ''' </summary>
    Public Enum ScheduleTaskSessionChangeState
        None = 0
        ConsoleConnect = 1
        ConsoleDisconnect = 2
        RemoteConnect = 3
        RemoteDisconnect = 4
        SessionLock = 7
        SessionUnlock = 8
    End Enum
End Namespace
