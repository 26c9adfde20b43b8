' Loads the error activity log for a task into the viewer's grid and looks up move remarks in a
' separate move log database. Both methods use the same two-phase pattern. The first Try opens an
' OleDb connection, runs count queries and opens a reader, and its Finally disposes only the
' commands. The second Try consumes the reader, and its Finally closes the reader and the
' connection. The connection therefore has to stay open between the two blocks, and only the
' second Finally owns its cleanup.
Imports Pelvera.DMS
Imports Pelvera.DMS.Controls
Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Partial Public Class TaskActivityViewer
    Inherits Pelvera.DMS.Controls.TaskActivityViewerBase

#Region "Members"
    ''' <summary>
    ''' Its ContentView is cast to a DataGridView and filled by LoadErrorsActivityLog.
    ''' </summary>
    Private _errorActivityView As IAdvancedActivityPageView
    ''' <summary>
    ''' Placed in the icon cell of a row whenever that row's remark column is not null.
    ''' </summary>
    Private _infoIcon As Icon
    ''' <summary>
    ''' Its text is set to the second count read from the error log followed by a resource label.
    ''' </summary>
    Private _erroredActivityFilterCheckbox As ToolStripButton
    ''' <summary>
    ''' This button and the next two are hidden each time the error log is loaded.
    ''' </summary>
    Private _erroredWarningActivityFilterCheckbox As ToolStripButton
    Private _erroredIgnoredActivityFilterCheckbox As ToolStripButton
    Private _erroredSuccessActivityFilterCheckbox As ToolStripButton
#End Region

#Region "Reports Activity Logging Methods"
    ''' <summary>
    ''' Opens the error log database and reads at most the count returned by the first scalar query.
    ''' It adds one grid row per record and reports progress as it goes. If nothing could be read,
    ''' it adds a single no-record row instead. Errors in either phase are written to the error log
    ''' rather than thrown.
    ''' </summary>
    Private Sub LoadErrorsActivityLog(Optional showWarningItems As Boolean = True, Optional showErrorItems As Boolean = True)
        Dim con As OleDbConnection = Nothing
        Dim sqlCommand As OleDbCommand = Nothing
        Dim totalCnt As Long
        Dim errCommand As OleDbCommand = Nothing
        Dim errCountReader As OleDbDataReader = Nothing
        Dim dataFound As Boolean = False
        Dim query As String = ""
        Dim counter As Long
        Dim dictCount As Long
        Dim errCnt As Long
        Dim pwd = My.Settings.DefaultDatabasePwd
        Me._erroredSuccessActivityFilterCheckbox.Visible = False
        Me._erroredIgnoredActivityFilterCheckbox.Visible = False
        Me._erroredWarningActivityFilterCheckbox.Visible = False
        Try
            ' Creates and opens an OleDb connection to the error log database.
            Dim sbConnectionString As StringBuilder = New StringBuilder(FileInfoFetcher.GenerateConnectionString(Me.ActivityLogPath + My.Settings.ErrorLogFile, pwd))
            con = New OleDbConnection(sbConnectionString.ToString())
            con.Open()
            totalCnt = 0
            sqlCommand = New OleDbCommand()
            sqlCommand.Connection = con
            sqlCommand.CommandText = My.Settings.ActivityLogErrSuccWarnIgnoreCountQuery
            ' totalCnt caps how many rows the reader loop later consumes, even if the table query
            ' returns more.
            totalCnt = Convert.ToInt64(sqlCommand.ExecuteScalar())
            sqlCommand.CommandText = My.Settings.ActivityLogSuccessCountQuery
            errCnt = Convert.ToInt64(sqlCommand.ExecuteScalar())
            Me._erroredActivityFilterCheckbox.Text = CStr(errCnt) & My.Resources.ActivityViewerTxtErrors

            Dim filterString As String = String.Empty
            If showErrorItems Then
                ' The where-clause is appended only when showErrorItems is True; otherwise the
                ' full table query runs unfiltered.
                filterString = My.Resources.ActivityLogOrErr
            Else
                filterString = ""
            End If

            query = My.Settings.ActivityLogTableQuery
            If Not String.IsNullOrEmpty(filterString) Then
                query = query & My.Resources.Activity_LogQuerywhere & filterString
            End If

            errCommand = New OleDbCommand(query, con)
            errCountReader = errCommand.ExecuteReader()
            ' Set only after the reader opened, so any earlier failure leads to the no-record row
            ' instead of the read loop.
            dataFound = True
        Catch ex As Exception
            ' Execution continues after logging, so the grid is still cleared and given a
            ' placeholder row.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrMsgCatPrc, My.Resources.ActivityViewerLoadErrorsActivityLog, My.Resources.ErrMsgErrWhenLoadActData, ex.Message)
        Finally
            'Close the command
            If sqlCommand IsNot Nothing Then
                sqlCommand.Dispose()
                sqlCommand = Nothing
            End If
            If errCommand IsNot Nothing Then
                errCommand.Dispose()
                errCommand = Nothing
            End If
        End Try
        Dim gridErrActivity As DataGridView = DirectCast(Me._errorActivityView.ContentView, DataGridView)
        counter = 0
        ' Stays 0 if the count query failed, which also routes to the no-record branch.
        dictCount = totalCnt
        Try
            ' Suppresses repainting of the grid while rows are added; the Finally always releases
            ' it with IntPtr.Zero.
            GridView.LockWindowUpdate(gridErrActivity.Handle)
            Me.ClearRows(gridErrActivity)
            ' Invoke runs ResizeGridView on the thread that owns the grid's handle.
            gridErrActivity.Invoke(New GridViewMethodCallBack(AddressOf ResizeGridView), gridErrActivity)
            Me.processStatusUpdater.CanCancel = True

            ' All three conditions must hold; And evaluates every operand, but none of them has
            ' side effects here.
            If dataFound And dictCount > 0 And errCountReader IsNot Nothing Then
                Dim filePath As String = My.Resources.CommonMsgNA
                ' Move tasks use a six-cell row layout, and all other tasks use an eight-cell
                ' layout with a source-path column.
                If Me.TaskType = My.Resources.TaskType_MOVE OrElse Me.TaskType = My.Resources.ErrMoveDropDown Then
                    While counter < dictCount
                        If errCountReader.Read() Then
                            filePath = My.Resources.CommonMsgNA
                            If errCountReader(My.Resources.DB_Col_NewPath) IsNot DBNull.Value Then
                                filePath = CStr(errCountReader(My.Resources.DB_Col_NewPath))
                            End If
                            ' IIf evaluates both arms, so ToString is also called on DBNull
                            ' values, which yields an empty string. The final argument passes the
                            ' remark text, or an empty string when it is null.
                            Me.AddRow(gridErrActivity, New Object() {IIf(errCountReader(My.Resources.DB_Col_SrNo) Is DBNull.Value, "", errCountReader(My.Resources.DB_Col_SrNo)), filePath, IIf(errCountReader(My.Resources.ActivityLogErrMove_MoveHeader) Is DBNull.Value, "", errCountReader(My.Resources.ActivityLogErrMove_MoveHeader)), IIf(errCountReader(My.Resources.DB_Col_ErrMessage) Is DBNull.Value, "", errCountReader(My.Resources.DB_Col_ErrMessage)), IIf(errCountReader(My.Resources.ActivityLogErrCol_MoveRemark) Is DBNull.Value, Nothing, _infoIcon), IIf(errCountReader(My.Resources.DB_Col_Reason) Is DBNull.Value, "", errCountReader(My.Resources.DB_Col_Reason))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, CStr(IIf(errCountReader(My.Resources.ActivityLogErrCol_MoveRemark) Is DBNull.Value, "", errCountReader(My.Resources.ActivityLogErrCol_MoveRemark).ToString())))
                            counter = counter + 1
                            ' For example, after 25 of 200 rows, 25 / 200 * 100 = 12.5, and CInt
                            ' rounds to even, giving 12.
                            processStatusUpdater.OnProcessStatusUpdate(My.Resources.RptActivityTypeSummaryPageActivityDataLoad, CInt(counter / dictCount * 100))
                            ' Cancellation is checked after each row, so rows already added stay
                            ' in the grid.
                            If processStatusUpdater.IsCancelRequested OrElse _cancelLoad Then
                                Exit While
                            End If
                        Else
                            ' The reader ran out before reaching the counted total, so the loop
                            ' stops early.
                            Exit While
                        End If
                    End While
                Else
                    While counter < dictCount
                        If errCountReader.Read() Then
                            filePath = My.Resources.CommonMsgNA
                            If errCountReader(My.Resources.DB_Col_NewPath) IsNot DBNull.Value Then
                                filePath = CStr(errCountReader(My.Resources.DB_Col_NewPath))
                            End If
                            ' The cells hold the serial number, source path, serial number again,
                            ' new path (or the NA text), then the same header, message, icon and
                            ' reason cells as the move layout.
                            Me.AddRow(gridErrActivity, New Object() {IIf(errCountReader(My.Resources.DB_Col_SrNo) Is DBNull.Value, "", errCountReader(My.Resources.DB_Col_SrNo)), IIf(errCountReader(My.Resources.DB_Col_SourcePath) Is DBNull.Value, "", errCountReader(My.Resources.DB_Col_SourcePath)), IIf(errCountReader(My.Resources.DB_Col_SrNo) Is DBNull.Value, "", errCountReader(My.Resources.DB_Col_SrNo)), filePath, IIf(errCountReader(My.Resources.ActivityLogErrMove_MoveHeader) Is DBNull.Value, "", errCountReader(My.Resources.ActivityLogErrMove_MoveHeader)), IIf(errCountReader(My.Resources.DB_Col_ErrMessage) Is DBNull.Value, "", errCountReader(My.Resources.DB_Col_ErrMessage)), IIf(errCountReader(My.Resources.ActivityLogErrCol_MoveRemark) Is DBNull.Value, Nothing, _infoIcon), IIf(errCountReader(My.Resources.DB_Col_Reason) Is DBNull.Value, "", errCountReader(My.Resources.DB_Col_Reason))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, CStr(IIf(errCountReader(My.Resources.ActivityLogErrCol_MoveRemark) Is DBNull.Value, "", errCountReader(My.Resources.ActivityLogErrCol_MoveRemark).ToString())))
                            counter = counter + 1
                            processStatusUpdater.OnProcessStatusUpdate(My.Resources.RptActivityTypeSummaryPageActivityDataLoad, CInt(counter / dictCount * 100))
                            If processStatusUpdater.IsCancelRequested OrElse _cancelLoad Then
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While
                End If
            Else
                If Me.TaskType = My.Resources.TaskType_MOVE OrElse Me.TaskType = My.Resources.ErrMoveDropDown Then
                    ' The message goes in the first cell for the move layout and in the second
                    ' cell otherwise.
                    Me.AddRow(gridErrActivity, New Object() {My.Resources.NoRecMsg}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                Else
                    Me.AddRow(gridErrActivity, New Object() {"", My.Resources.NoRecMsg}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                End If
            End If

            ' Reports 100 even when the loop was cancelled or ended early.
            processStatusUpdater.OnProcessStatusUpdate(My.Resources.RptActivityTypeSummaryPageActivityDataLoad, 100)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrMsgCatPrc, My.Resources.ActivityViewerLoadErrorsActivityLog, My.Resources.LoadActivitySummaryPageInMoveTask, ex.Message)
        Finally
            ' Runs even on failure so the grid is never left with repainting disabled.
            GridView.LockWindowUpdate(IntPtr.Zero)
            If errCountReader IsNot Nothing Then
                If Not errCountReader.IsClosed Then
                    errCountReader.Close()
                End If
                errCountReader = Nothing
            End If
            ' The connection was left open by the first phase for the reader, so it is closed only
            ' here.
            If con IsNot Nothing Then
                If con.State <> ConnectionState.Closed Then
                    con.Close()
                End If
                con.Dispose()
                con = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the error-message column of the first move-log row whose source path equals
    ''' sourcepath. The result is an empty string if that column is null. It returns Nothing if the
    ''' move log file is missing, no row matches, or a failure is logged.
    ''' </summary>
    Private Function LoadMoveRemarks(sourcepath As String, Optional destinationpath As String = "") As String
        Dim moveRemark As String = Nothing
        Dim con As OleDbConnection = Nothing
        Dim remarkCommand As OleDbCommand = Nothing
        Dim sqlCommand As OleDbCommand = Nothing
        Dim movereader As OleDbDataReader = Nothing
        Dim totalCnt As Long
        Dim dataFound As Boolean = False
        Dim query As String = ""
        Dim pwd = My.Settings.MoveLogDatabasePwd
        Dim filterString As String = My.Resources.ActivityLogMoveRemarkFilter
        Try
            ' When the file does not exist, nothing is opened, dataFound stays False, and the
            ' function returns Nothing without logging anything.
            If File.Exists(Me.ActivityLogPath & My.Settings.MoveLogFile) Then
                ' Creates and opens an OleDb connection to the move log database.
                Dim sbConnectionString As StringBuilder = New StringBuilder(FileInfoFetcher.GenerateConnectionString(Me.ActivityLogPath & My.Settings.MoveLogFile, pwd))
                con = New OleDbConnection(sbConnectionString.ToString())
                con.Open()

                totalCnt = 0
                sqlCommand = New OleDbCommand()
                sqlCommand.Connection = con
                sqlCommand.CommandText = My.Settings.ActivityLogTotalCountQuery
                ' As in the error log loader, this count bounds the number of rows scanned below.
                totalCnt = Convert.ToInt64(sqlCommand.ExecuteScalar())

                query = My.Settings.ActivityLogMoveTableQuery
                ' The filter comes from a resource and is appended only if that resource is
                ' non-empty.
                If Not String.IsNullOrEmpty(filterString) Then
                    query = query & My.Resources.Activity_LogQuerywhere & filterString
                End If
                remarkCommand = New OleDbCommand(query, con)
                movereader = remarkCommand.ExecuteReader()
                dataFound = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrMsgCatPrc, My.Resources.ActivityViewerLoadMoveRemarks, My.Resources.ErrMsgErrWhenLoadActData, ex.Message)
        Finally
            'Close the command
            If remarkCommand IsNot Nothing Then
                remarkCommand.Dispose()
                remarkCommand = Nothing
            End If
            If sqlCommand IsNot Nothing Then
                sqlCommand.Dispose()
                sqlCommand = Nothing
            End If
        End Try
        Try
            Dim counter As Long = 0
            Dim dictCount As Long = totalCnt
            Dim pathfromDictionary As String = ""
            If dataFound And dictCount > 0 And movereader IsNot Nothing Then
                While counter < dictCount
                    If movereader.Read() Then
                        pathfromDictionary = CStr(IIf(movereader(My.Resources.DB_Col_SourcePath) Is DBNull.Value, "", movereader(My.Resources.DB_Col_SourcePath)))
                        ' A row with an empty or null source path never matches, even when
                        ' sourcepath itself is empty.
                        If Not String.IsNullOrEmpty(pathfromDictionary) And pathfromDictionary = sourcepath Then
                            moveRemark = CStr(IIf(movereader(My.Resources.DB_Col_ErrMessage) Is DBNull.Value, "", movereader(My.Resources.DB_Col_ErrMessage)))
                            ' The scan stops at the first match, so later rows for the same path
                            ' are ignored.
                            Exit While
                        End If
                        counter += 1
                    Else
                        ' The reader ran out before the counted total, which leaves moveRemark as
                        ' Nothing.
                        Exit While
                    End If
                End While
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrMsgCatPrc, My.Resources.ActivityViewerReadMoveRemarks, My.Resources.ErrMsgErrWhenLoadActData, ex.Message)
        Finally
            If movereader IsNot Nothing Then
                If Not movereader.IsClosed Then
                    movereader.Close()
                End If
                movereader = Nothing
            End If
            ' Closes the connection opened in the first Try, whether or not the scan succeeded.
            If con IsNot Nothing Then
                If con.State <> ConnectionState.Closed Then
                    con.Close()
                End If
                con.Dispose()
                con = Nothing
            End If
        End Try
        Return moveRemark
    End Function
#End Region

End Class
