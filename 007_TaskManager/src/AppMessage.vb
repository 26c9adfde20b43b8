''' <summary>
''' Messages of the history cleanup.
''' </summary>
Friend NotInheritable Class AppMessage
    Friend Const PERFORMING_CLEANUP_OF_TASK_HISTORY As String = "Performing cleanup of task history..."
    Friend Const PERFORMING_CLEANUP_OF_TASK_HISTORY_FOR As String = "Performing cleanup of task history for "
    Friend Const COMPLETE As String = "Complete"
    Friend Const NUMBER_OF_RUNS_MUST_BE_A_POSITIVE_INTEGER As String = "The number of runs must be a positive integer."
    Friend Const NUMBER_OF_DAYS_MUST_BE_A_POSITIVE_INTEGER As String = "The number of days must be a positive integer."
End Class
