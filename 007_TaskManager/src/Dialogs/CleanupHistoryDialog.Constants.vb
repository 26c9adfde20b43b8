Namespace Dialogs
Partial Public Class CleanupHistoryDialog
    ' The history filter selects the runs of a task that the cleanup removes: with the run-date
    ' part, the runs that started before the first day to keep.
    Private Const FOLDER_COLUMN_NAME As String = "(" & Pelvera.DMS.Constants.Name & " = "
    Private Const RUNDATE_COLUMN_NAME As String = " AND NOT " & Pelvera.DMS.Constants.StartDateTime
    Private Const GREATER_OR_EQUAL As String = " >= "
    Private Const QUERY_STRING_ASC As String = ")"
    Private Const RUN_DATE_COLUMN_NAME As String = Pelvera.DMS.Constants.StartDateTime
    Private Const SORT_TYPE_DESC As String = Pelvera.DMS.Constants.StartDateTime & " DESC"
    Private Const ERROR_SOURCE As String = "CleanupHistoryDialog"
    Private Const ERROR_PERFORMING_TASK As String = "Cleaning up the task history failed"
End Class
End Namespace
