Imports System.ComponentModel
Imports System.Threading
Imports System.IO
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DMS

Namespace Dialogs
Public Class CleanupHistoryDialog
    Inherits Form
    Implements IProcessStatusUpdatable

    Dim _isDirty As Boolean = False
    Dim maxTaskHistoryCount As Integer = 7
    Dim maxTaskHistoryDays As Integer = 7

    Private RetainRecordCount As Integer
    Private RetainRecordDate As Date
    Private invalidateControlsCallBack As BooleanCallback

    ''' <summary>
    ''' InvalidateControls(False) disables cmdClose when a cleanup starts, and the worker's final
    ''' Invoke enables it again, so closing is refused for exactly that span.
    ''' </summary>
    Private Sub TaskHistoryCleaner_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        'Do not allow to close the UI while a cleanup is in progress.
        e.Cancel = Not cmdClose.Enabled
    End Sub

    Private Sub CleanupOptions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbRetainByDays.CheckedChanged, rdbRetainByRuns.CheckedChanged
        'Pass the current cmdClose accessibility so that a running cleanup keeps cmdCleanup and cmdClose dimmed. 
        'Only to dim/undim cmdClose false/true should be passed.
        InvalidateControls(cmdClose.Enabled)
    End Sub
    Private Sub cmdCleanup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCleanup.Click
        'Cleanup the task history and performs the task history record for retained records.
        Try
            If ValidateRetainRecords() Then
                ' This is set as soon as a cleanup starts, whether or not any history is actually
                ' removed.
                _isDirty = True
                ' Fix Bug 10662 - UI hangs even after cleanup operation has finished
                InvalidateControls(False)

                'run the cleanup instance within a different thread
                Dim cleanupInstance As New Thread(AddressOf CleanupTaskHistory)
                ' A new Thread is a foreground thread by default, so the process stays alive until
                ' the cleanup finishes.
                cleanupInstance.Start()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ERROR_SOURCE, "cmdCleanup_Click", ex.Message)
        End Try
    End Sub

    'handle non-digit entry for retain by runs and days textboxes
    Private Sub RetainText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRetainByDays.KeyPress, txtRetainByRuns.KeyPress
        ' Control characters pass so that Backspace and clipboard shortcuts keep working. Pasted
        ' text is not filtered, so non-numeric input can still reach ValidateRetainRecords.
        If (Not Char.IsDigit(e.KeyChar)) And (Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub RetainText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRetainByDays.TextChanged, txtRetainByRuns.TextChanged
        'Pass the current cmdClose accessibility so that a running cleanup keeps cmdCleanup and cmdClose dimmed. 
        'Only to dim/undim cmdClose false/true should be passed.
        InvalidateControls(cmdClose.Enabled)
    End Sub

    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return _isDirty
        End Get
    End Property

    Private Sub InvalidateControls(Optional ByVal bEnabled As Boolean = True)
        'Enable or disable the retain count text box
        txtRetainByRuns.Enabled = (rdbRetainByRuns.Checked)
        txtRetainByDays.Enabled = rdbRetainByDays.Checked

        'Enable or disable cleanup and close buttons
        'If a cleanup task is already running cleanup button shall remain disabled
        If rdbRetainByRuns.Checked Then
            txtRetainByRuns.Enabled = True
            txtRetainByDays.Enabled = False
        ElseIf rdbRetainByDays.Checked Then
            txtRetainByDays.Enabled = True
            txtRetainByRuns.Enabled = False
        End If

        ' While a cleanup runs bEnabled is False, which keeps cmdCleanup disabled whatever the
        ' text. Otherwise the active box must hold non-blank text.
        Dim bEnableCleanup As Boolean = IIf(txtRetainByRuns.Enabled, txtRetainByRuns.Text.Trim.Length > 0, True) And _
                        (IIf(txtRetainByDays.Enabled, txtRetainByDays.Text.Trim.Length > 0, True) And (rdbRetainByRuns.Checked Or rdbRetainByDays.Checked) And bEnabled)

        cmdCleanup.Enabled = bEnableCleanup
        ' Disabling cmdClose is also what makes the Closing handler cancel, so this line locks the
        ' dialog open.
        cmdClose.Enabled = bEnabled

        'Show or Hide the progress bar
        CleanupProgress.Visible = Not bEnabled
    End Sub

    ''' <summary>
    ''' Validate the retain records entry 
    ''' </summary>
    ''' <returns>Boolean value that indicates whether the retain entries are valid.</returns>
    ''' <remarks>The validation is assigned to the RetainRecordCount or RetainRecordDate that 
    ''' contains number of runs for tasks that need to be retained and retained records on and after
    ''' retain date - by default today's date - days respectively</remarks>
    Private Function ValidateRetainRecords() As Boolean
        'assume the entries are valid
        Dim bValidRecords As Boolean = True
        'Check if the retain record is to be done based on count. 
        If rdbRetainByRuns.Checked Then
            Try
                ' Any value Convert.ToInt32 accepts is used, including 0. Text that is not a
                ' number or does not fit in Int32 throws and shows the message.
                RetainRecordCount = (Convert.ToInt32(txtRetainByRuns.Text))
            Catch ex As Exception
                MessageBox.Show(AppMessage.NUMBER_OF_RUNS_MUST_BE_A_POSITIVE_INTEGER, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                bValidRecords = False
            Finally
                ' This runs on success as well, so the active box always gets focus with its text
                ' selected.
                txtRetainByRuns.Focus()
                txtRetainByRuns.SelectAll()
            End Try
        End If
        'Check if the result is valid and retain record is to be done based on number of days.  
        If bValidRecords And rdbRetainByDays.Checked Then
            Try
                Dim NumberOfDays As Integer = (Convert.ToInt32(txtRetainByDays.Text))
                ' Today is midnight of the current day, so 7 gives the start of the day seven days
                ' ago.
                RetainRecordDate = DateTime.Today.AddDays(NumberOfDays * -1)
            Catch ex As Exception
                MessageBox.Show(AppMessage.NUMBER_OF_DAYS_MUST_BE_A_POSITIVE_INTEGER, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                bValidRecords = False
            Finally
                txtRetainByDays.Focus()
                txtRetainByDays.SelectAll()
            End Try
        End If
        Return bValidRecords
    End Function

    ''' <summary>
    ''' perfor cleanup task history
    ''' </summary>
    ''' <remarks>Creates a task manager instance and cleans up the task 
    ''' history based on retain the parameters, queries the task history data for 
    ''' tasks and perform cleanup via TaskManager class members</remarks>
    Private Sub CleanupTaskHistory()
        'create instance of task manager class
        Dim manager As Pelvera.DMS.TaskManager = Nothing
        'dataset table that represents the task history
        Dim taskHistoryTable As DataTable = Nothing
        'text of the error that stopped the cleanup, if any
        Dim failureText As String = Nothing

        ' Whatever fails inside this block, the Finally re-enables the controls through Invoke on
        ' the UI thread. Without that, cmdClose stays disabled and the Closing handler refuses to
        ' close the dialog.
        Try
            Dim taskName As String
            ' The option is read once so that every folder in this pass uses the same option.
            Dim CleanupByRunCount As Boolean = rdbRetainByRuns.Checked
            Dim CleanUpByDate As Boolean = rdbRetainByDays.Checked
            Me.Invoke(New MethodInvoker(Sub() Cursor = Cursors.WaitCursor))

            OnProcessStatusUpdate(AppMessage.PERFORMING_CLEANUP_OF_TASK_HISTORY, 0)

            'change directory to application startup path
            Environment.CurrentDirectory = Application.StartupPath

            'get instance of task history data
            manager = New Pelvera.DMS.TaskManager()
            'get reference to task history data.
            taskHistoryTable = manager.TaskHistoryTable

            'check that where tasks folder exists
            If Directory.Exists(Pelvera.DMS.TaskManager.TasksFolderPath) Then
                ' GetDirectories returns full paths; the task name is the last part, for example
                ' "...\Tasks\Backup" gives "Backup".
                Dim taskFoldersCollection As String() = Directory.GetDirectories(Pelvera.DMS.TaskManager.TasksFolderPath)
                'iterate through every task history folder under tasks
                'folder and delete folder based on cleanup option
                For Each TaskFolder In taskFoldersCollection
                    Try
                        'Get the task name based on Folder name 
                        taskName = Path.GetFileName(TaskFolder)
                        ' Progress restarts at 0 for each task folder.
                        OnProcessStatusUpdate(AppMessage.PERFORMING_CLEANUP_OF_TASK_HISTORY_FOR & taskName & "... ", 0)

                        'check the cleanup option - number of runs retain option
                        If CleanupByRunCount Then
                            ClearTaskHistory(taskName, FOLDER_COLUMN_NAME & StringFormat.Quotes(taskName) & QUERY_STRING_ASC, RetainRecordCount, taskHistoryTable)
                        End If

                        'checks the cleanup option - all records after retain date option  
                        If CleanUpByDate Then
                            ClearTaskHistory(taskName, FOLDER_COLUMN_NAME & StringFormat.Quotes(taskName) & RUNDATE_COLUMN_NAME & GREATER_OR_EQUAL & StringFormat.Quotes(FormatDate(RetainRecordDate)) & QUERY_STRING_ASC, 0, taskHistoryTable)
                        End If
                    Catch ex As Exception
                        ' A failure in one task folder is logged, and the loop moves on to the
                        ' next folder.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ERROR_SOURCE, "CleanupTaskHistory", New Object() {ERROR_PERFORMING_TASK, ex.Message})
                        Continue For
                    End Try
                Next
            End If
        Catch ex As Exception
            '' Fix Bug 9088 - UI hangs when cleanupoption is pressed in modal dialog
            ' Log into the Error log file if there is any exception.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ERROR_SOURCE, "CleanupTaskHistory", ex.Message)
            failureText = ex.Message
        Finally
            'dispose the dataset data
            If Not (taskHistoryTable Is Nothing) Then
                taskHistoryTable.Dispose()
                taskHistoryTable = Nothing
            End If

            'dispose the task history data
            If Not (manager Is Nothing) Then
                manager.Dataset.Dispose()
                manager = Nothing
            End If
            '' Fix Bug 9088 - UI hangs when cleanupoption is pressed in modal dialog
            If failureText Is Nothing Then
                OnProcessStatusUpdate(AppMessage.COMPLETE, 0)
            Else
                OnProcessStatusUpdate(failureText, 0)
            End If
            ' Fix for Bug - 8174 - UI hangs when a large number of tasks are being cleaned
            Me.Invoke(invalidateControlsCallBack, True)

            'Restore the cursor state
            Me.Invoke(New MethodInvoker(Sub() Cursor = Cursors.Default))
        End Try
    End Sub

    ''' <summary>
    ''' clear the task history based on the cleanup paraneters
    ''' </summary>
    ''' <param name="taskName">the task name that provides the tasks
    ''' history folder under tasks folder</param>
    ''' <param name="queryString">the query string that defines the filter
    ''' such that the result satisfy the cleanup conditions</param>
    ''' <param name="nMoveRecords">the record count that specifies the corresponding
    ''' records should be saved</param>
    ''' <param name="taskHistoryTable">The task history data table reference object from the dataset, 
    ''' refers to a specific table <see cref="Pelvera.DMS.TaskManager.TaskHistoryTable"/> and should 
    ''' be disposed by the caller.</param>
    ''' <remarks>The corresponding task history entry is removed only when its task history
    ''' folder has been deleted successfully.</remarks>
    Private Sub ClearTaskHistory(ByVal taskName As String, ByVal queryString As String, ByVal nMoveRecords As Integer, ByVal taskHistoryTable As DataTable)
        'dataset rows collection holding the selected task history records
        Dim taskHistoryRowsResult As DataRow() = Nothing

        Try
            'query the rows of cleanup option
            taskHistoryRowsResult = taskHistoryTable.Select(queryString, SORT_TYPE_DESC)
            If Not (taskHistoryRowsResult Is Nothing) Then
                'Get the run date value
                Dim RunDateValue As Date
                'account for number of records that are successfully removed
                Dim nCtr As Integer = 0
                'number of objects in the collection
                Dim nCount As Integer = taskHistoryRowsResult.Length - nMoveRecords
                ' Rows come back sorted by SORT_TYPE_DESC, and the first nMoveRecords of them are
                ' skipped and kept, while every later row is processed for deletion. The by-date
                ' pass sends 0, so every row its filter selects is processed.
                For index As Integer = nMoveRecords To taskHistoryRowsResult.Length - 1
                    Dim eachRow As DataRow = taskHistoryRowsResult(index)
                    RunDateValue = CType(eachRow(RUN_DATE_COLUMN_NAME), Date)

                    'check if the corresponding task history folder is deleted.
                    If Pelvera.DMS.TaskManager.DeleteTaskHistoryFolder(Path.Combine(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, eachRow(Pelvera.DMS.TaskManager.TASK_ID_COLUMN_NAME).ToString), False) Then
                        'delete the task history entry in dataset
                        Pelvera.DMS.TaskManager.DeleteTaskHistory(taskName, RunDateValue, taskHistoryTable, eachRow)
                    End If

                    ' This counts every visited row, even when its folder could not be deleted, so
                    ' a failed deletion still moves the progress on.
                    nCtr = nCtr + 1
                    ' nCount is the number of rows the loop visits, so the last step reaches 100.
                    ' For example, 10 rows with 7 kept gives nCount 3, and progress goes 33, 67,
                    ' 100. When there are no more rows than nMoveRecords the loop never runs, so a
                    ' zero or negative nCount is never divided by.
                    OnProcessStatusUpdate(AppMessage.PERFORMING_CLEANUP_OF_TASK_HISTORY_FOR & taskName & "... ", CType(((nCtr / nCount) * 100), Int32))
                Next
            End If
        Catch ex As Exception
            ' Errors are reported here and not rethrown, so the caller carries on with its next
            ' folder.
            MessageBox.Show(ex.Source & ControlChars.NewLine & ex.Message & ControlChars.NewLine & ex.StackTrace)
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryCleaner", "ClearTaskHistory", New Object() {taskName, ex.Message})
        Finally
            taskHistoryRowsResult = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the date formated based on locale setting.
    ''' </summary>
    ''' <param name="value">The date object that needs to be formated.</param>
    ''' <returns>The string value that represents the date object.</returns>
    Public Function FormatDate(ByVal value As Date) As String
        ' ToShortDateString follows the current culture, and the result is embedded in the
        ' DataTable filter string.
        Return value.ToShortDateString()
    End Function
    ''' <summary>
    ''' Object that publishes the content of this form.
    ''' </summary>
    Private WithEvents updatableObject As IProcessStatusUpdatable = Me

    ''' <summary>
    ''' The form listens to its own event through updatableObject, so every OnProcessStatusUpdate
    ''' call reaches updatableObject_ProcessStatusUpdate.
    ''' </summary>
    Public Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Implements IProcessStatusUpdatable.ProcessStatusUpdate

    ''' <summary>
    ''' Publishes the transfer details.
    ''' </summary>
    Public Overloads Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText))
    End Sub

    Public Overloads Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, percentageCompleted))
    End Sub

    ''' <summary>
    ''' Publish status update when events are received on Background thread. 
    ''' </summary>
    ''' <param name="sender">The Object that received the event.</param>
    ''' <param name="e">The Event argument containing the status text.</param>
    Private Sub updatableObject_ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(Sub() updatableObject_ProcessStatusUpdate(sender, e)))
            Return
        End If
        lblTaskName.Text = e.StatusText
        lblTaskName.Refresh()
        ' ProgressBar throws for values outside its default range of 0 to 100; the percentages
        ' sent here stay within that range.
        CleanupProgress.Value = e.PercentageCompleted
    End Sub

    Public Sub New()
        InitializeComponent()
        ' This must be set before any cleanup thread starts, since the worker's Finally passes it
        ' to Invoke.
        invalidateControlsCallBack = AddressOf InvalidateControls
    End Sub

    Private Delegate Sub BooleanCallback(ByVal value As Boolean)
End Class
End Namespace
