Namespace My
    ' The activity viewer's settings: the activity log databases of a run and the queries over
    ' their ActivityLog table. The databases' passwords are not part of the program's files.
    Friend NotInheritable Class Settings
        Friend Shared ReadOnly Property ErrorLogFile As String = "\ActivityLog.mdb"
        Friend Shared ReadOnly Property MoveLogFile As String = "\MoveLog.mdb"
        Friend Shared ReadOnly Property DefaultDatabasePwd As String = ""
        Friend Shared ReadOnly Property MoveLogDatabasePwd As String = ""
        Friend Shared ReadOnly Property ActivityLogTableQuery As String = "SELECT * FROM ActivityLog"
        Friend Shared ReadOnly Property ActivityLogErrSuccWarnIgnoreCountQuery As String = "SELECT COUNT(*) FROM ActivityLog"
        Friend Shared ReadOnly Property ActivityLogSuccessCountQuery As String = "SELECT COUNT(*) FROM ActivityLog WHERE ActivityType = 'Error'"
        Friend Shared ReadOnly Property ActivityLogTotalCountQuery As String = "SELECT COUNT(*) FROM MoveLog"
        Friend Shared ReadOnly Property ActivityLogMoveTableQuery As String = "SELECT * FROM MoveLog"
    End Class
End Namespace
