' Fills the detailed activity tab of the task activity viewer from an OLE DB activity database,
' loads the settings and resolution-tips browser pages, and exports results to a file.
' LoadDetailedActivityLog runs in two phases: it opens the database, reads per-category counts to
' label the four filter buttons, and opens a reader over a query built from the chosen categories;
' then it streams that reader's rows into the grid through AddRow. Progress and cancellation go
' through processStatusUpdater. Grid changes are marshalled with Control.Invoke, so they run on
' the grid's owning thread whichever thread calls the loaders. SaveResult writes its output
' sections in a fixed order.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Diagnostics
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports Pelvera.DMS
Imports Pelvera.DMS.Controls
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Partial Public Class TaskActivityViewer
    Inherits TaskActivityViewerBase

#Region " Variable Declarations "

    ''' <summary>
    ''' Page views behind the tabs: the detailed view's ContentView is cast to a DataGridView, and
    ''' the settings and resolution views' ContentView to a WebBrowser, by the loaders below.
    ''' </summary>
    Private _detailedActivityView As IAdvancedActivityPageView
    Private _settingsActivityView As IActivityPageView
    Private _resolutionActivityView As IActivityPageView

    ''' <summary>
    ''' Filter buttons, one per category, matching the four Boolean parameters of
    ''' LoadDetailedActivityLog; their Text is rewritten with fresh counts on every load.
    ''' </summary>
    Private _detailedErrorActivityFilterCheckbox As ToolStripButton
    Private _detailedWarningActivityFilterCheckbox As ToolStripButton
    Private _detailedIgnoredActivityFilterCheckbox As ToolStripButton
    Private _detailedSuccessActivityFilterCheckbox As ToolStripButton

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Every parameter defaults to True, so a bare call shows all categories. succeedConnection
    ''' becomes True only if the whole first Try completes; otherwise the failure is logged and the
    ''' grid phase still runs, showing the placeholder row instead.
    ''' </summary>
    Private Sub LoadDetailedActivityLog(Optional ByVal showErrorItems As Boolean = True, Optional ByVal showWarningItems As Boolean = True, Optional ByVal showIgnoredItems As Boolean = True, Optional ByVal showSuccessItems As Boolean = True)
        Dim conn As OleDbConnection
        Dim succeedConnection As Boolean = False

        Dim activityEntriesCount As Long
        Dim errorActivityEntriesCount As Long
        Dim warningActivityEntriesCount As Long
        Dim ignoredActivityEntriesCount As Long
        Dim outputActivityEntriesCount As Long

        Dim selectCommand As OleDbCommand
        Dim selectDetailedActivityCommand As OleDbCommand
        Dim detailedActivityLogReader As OleDbDataReader

        Dim sSQL As String = ""

        Dim builder As StringBuilder
        Try
            ' The database file name is appended to ActivityLogPath by plain concatenation, with
            ' no separator inserted here.
            builder = New StringBuilder(Pelvera.DMS.FileInfoFetcher.GenerateConnectionString(Me.ActivityLogPath & Resources.StrActivityMdbName, Resources.ConnectionPassword))
            conn = New OleDbConnection(builder.ToString())
            conn.Open()

            activityEntriesCount = 0

            ' One command object is reused for the five scalar queries by swapping CommandText.
            selectCommand = New OleDbCommand
            selectCommand.Connection = conn

            selectCommand.CommandText = Resources.strSelectTotalActivityCount
            ' The total count later caps how many rows are read and is the denominator for the
            ' progress percentage.
            activityEntriesCount = Convert.ToInt64(selectCommand.ExecuteScalar())

            selectCommand.CommandText = Resources.StrSelectErrorActivityCount
            errorActivityEntriesCount = Convert.ToInt64(selectCommand.ExecuteScalar())

            selectCommand.CommandText = Resources.StrSelectWarningActivityCount
            warningActivityEntriesCount = Convert.ToInt64(selectCommand.ExecuteScalar())

            selectCommand.CommandText = Resources.StrSelectIgnoredActivityCount
            ignoredActivityEntriesCount = Convert.ToInt64(selectCommand.ExecuteScalar())

            selectCommand.CommandText = Resources.StrSelectOutputActivityCount
            ' The "output" count is the one shown on the success button.
            outputActivityEntriesCount = Convert.ToInt64(selectCommand.ExecuteScalar())

            ' Each label is the count followed by resource text, for example 12 errors gives "12"
            ' & StrErrorActivityText. The count queries take no filter, so labels stay the same
            ' whichever categories are hidden.
            Me._detailedErrorActivityFilterCheckbox.Text = errorActivityEntriesCount & Resources.StrErrorActivityText
            Me._detailedWarningActivityFilterCheckbox.Text = warningActivityEntriesCount & Resources.StrWarningActivityText
            Me._detailedIgnoredActivityFilterCheckbox.Text = ignoredActivityEntriesCount & Resources.StrIgnoredActivityText
            Me._detailedSuccessActivityFilterCheckbox.Text = outputActivityEntriesCount & Resources.StrSuccessActivityText

            Dim strErrorActivity As String = String.Empty
            Dim strWarningActivity As String = String.Empty
            Dim strIgnoredActivity As String = String.Empty
            Dim strSuccessActivity As String = String.Empty
            ' Each flag selects its category's clause fragment or leaves it empty, and empty
            ' fragments are skipped when the query is built.
            If showWarningItems Then
                strWarningActivity = Resources.StrSelectWarningActivity
            Else
                strWarningActivity = ""
            End If

            If showErrorItems Then
                strErrorActivity = Resources.StrSelectErrorActivity
            Else
                strErrorActivity = ""
            End If

            If showIgnoredItems Then
                strIgnoredActivity = Resources.StrSelectIgnoredActivity
            Else
                strIgnoredActivity = ""
            End If

            If showSuccessItems Then
                strSuccessActivity = Resources.StrSelectSuccessActivity
            Else
                strSuccessActivity = ""
            End If

            ' Selected clauses are appended after strOR in the fixed order warning, error,
            ' ignored, success, not the parameter order. For example, with only errors and
            ' successes shown the text is base & strOR & error & strOR & success; with all four
            ' False the base query runs alone.
            sSQL = Resources.StrSelectDetailedActivityEntries
            If Not String.IsNullOrEmpty(strWarningActivity) Then
                sSQL &= Resources.strOR + strWarningActivity
            End If
            If Not String.IsNullOrEmpty(strErrorActivity) Then
                sSQL &= Resources.strOR + strErrorActivity
            End If
            If Not String.IsNullOrEmpty(strIgnoredActivity) Then
                sSQL &= Resources.strOR + strIgnoredActivity
            End If
            If Not String.IsNullOrEmpty(strSuccessActivity) Then
                sSQL &= Resources.strOR + strSuccessActivity
            End If

            selectDetailedActivityCommand = New OleDbCommand(sSQL, conn)

            ' The reader stays open after this Try so the grid phase can consume it; it is closed,
            ' along with the connection, in the second Finally.
            detailedActivityLogReader = selectDetailedActivityCommand.ExecuteReader()

            succeedConnection = True
        Catch exp As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ActivityViewerCaption, Resources.LoadingActivityError, New Object() {Resources.DetailedViewLoadError, exp.Message})
        Finally
            ' Only the commands are disposed here; the reader and connection must survive into the
            ' grid phase.
            If Not selectCommand Is Nothing Then
                selectCommand.Dispose()
                selectCommand = Nothing
            End If
            If Not selectDetailedActivityCommand Is Nothing Then
                selectDetailedActivityCommand.Dispose()
                selectDetailedActivityCommand = Nothing
            End If
        End Try
        ' ContentView is assumed to be a DataGridView; any other type makes this cast throw
        ' outside both Try blocks.
        Dim contentDataGrid As DataGridView = CType(_detailedActivityView.ContentView, DataGridView)
        Dim entriesAdded As Long = 0

        ' Bound of both read loops and divisor for progress; it is the unfiltered total, so a
        ' filtered query simply ends the loop early when Read returns False.
        Dim activityEntriesCountDisplay As Long = activityEntriesCount
        Try
            ' Repainting of the grid is suspended while rows stream in; the Finally releases it
            ' with IntPtr.Zero so the window is not left frozen after an error.
            GridView.LockWindowUpdate(CType(contentDataGrid.Handle, IntPtr))
            ' Existing rows are cleared first, so each call rebuilds the grid rather than
            ' appending to it.
            ClearRows(contentDataGrid)
            contentDataGrid.Invoke(New GridViewMethodCallBack(AddressOf ResizeGridView), New Object() {contentDataGrid})

            Me.processStatusUpdater.CanCancel = True
            ' Rows are read only when phase one succeeded, the total is above zero and a reader
            ' exists; otherwise one placeholder row is added. And (not AndAlso) evaluates all
            ' three tests, which is harmless here.
            If succeedConnection And activityEntriesCountDisplay > 0 And Not detailedActivityLogReader Is Nothing Then
                ' Move and Copy tasks get seven cells: file name, type, formatted size, folder,
                ' file type, info icon and message. Other tasks get nine, adding destination
                ' folder, a repeated file name and move remarks merged into the file-type cell.
                If (TaskType = Resources.MoveFiles OrElse TaskType = Resources.CopyFiles) Then
                    ' Reading stops at the total count or at the end of the reader, whichever
                    ' comes first.
                    Do While entriesAdded < activityEntriesCountDisplay AndAlso detailedActivityLogReader.Read()
                        Dim sType As String = Resources.EmptyString
                        Dim temp As Double = 0
                        Dim fileType As String = ""
                        If Not detailedActivityLogReader(Resources.FieldNameActivityType) Is DBNull.Value Then
                            sType = detailedActivityLogReader(Resources.FieldNameActivityType)
                        End If
                        ' Size is read as text and parsed; a value that does not parse leaves 0,
                        ' which is then formatted with FieldNameFormatFileSize.
                        If Not detailedActivityLogReader(Resources.FileSize) Is DBNull.Value Then
                            Double.TryParse(CType(detailedActivityLogReader(Resources.FileSize), String), temp)
                        End If
                        If Not detailedActivityLogReader(Resources.FieldFileType) Is DBNull.Value Then
                            fileType = CType(IIf(detailedActivityLogReader(Resources.FieldFileType) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldFileType)), String)
                        End If
                        Dim folderPath As String
                        If detailedActivityLogReader(Resources.FieldFolderPath) Is DBNull.Value Then
                            folderPath = ""
                        Else
                            folderPath = IIf(detailedActivityLogReader(Resources.FieldFolderPath) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldFolderPath))
                        End If
                        ' The info icon appears only when a document id is present; the id as
                        ' text, or an empty string, is passed as AddRow's last argument.
                        AddRow(contentDataGrid, New Object() {IIf(detailedActivityLogReader(Resources.FieldNameFileName) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldNameFileName)), sType, temp.ToString(Resources.FieldNameFormatFileSize), IIf(detailedActivityLogReader(Resources.FieldFolderPath) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldFolderPath)), fileType, IIf(detailedActivityLogReader(Resources.FieldNameDocumentId) Is DBNull.Value, Nothing, _infoIcon), IIf(detailedActivityLogReader(Resources.FieldNameMessage) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldNameMessage))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, CType(IIf(detailedActivityLogReader(Resources.FieldNameDocumentId) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldNameDocumentId).ToString()), String))

                        entriesAdded = entriesAdded + 1
                        ' entriesAdded / total is Double division, then CInt rounds: for example
                        ' row 37 of 150 gives 24.67 and reports 25.
                        Me.processStatusUpdater.OnProcessStatusUpdate(Resources.StrUpdatingViewMessage, CInt(entriesAdded / activityEntriesCountDisplay * 100))
                        ' Cancellation is checked after each row, so a cancelled load leaves the
                        ' rows already added in the grid.
                        If Me.processStatusUpdater.IsCancelRequested OrElse _cancelLoad Then
                            Exit Do
                        End If
                    Loop
                Else
                    Do While entriesAdded < activityEntriesCountDisplay AndAlso detailedActivityLogReader.Read()
                        Dim sType As String = Resources.EmptyString
                        Dim temp As Double = 0
                        Dim fileType As String = ""
                        If Not detailedActivityLogReader(Resources.FieldNameActivityType) Is DBNull.Value Then
                            sType = detailedActivityLogReader(Resources.FieldNameActivityType)
                        End If
                        If Not detailedActivityLogReader(Resources.FileSize) Is DBNull.Value Then
                            Double.TryParse(CType(detailedActivityLogReader(Resources.FileSize), String), temp)
                        End If

                        If Not detailedActivityLogReader(Resources.FieldFileType) Is DBNull.Value Then
                            fileType = CType(IIf(detailedActivityLogReader(Resources.FieldFileType) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldFileType)), String)
                        End If
                        Dim folderPath As String
                        If detailedActivityLogReader(Resources.FieldFolderPath) Is DBNull.Value Then
                            folderPath = ""
                        Else
                            folderPath = IIf(detailedActivityLogReader(Resources.FieldFolderPath) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldFolderPath))
                        End If
                        ' Move remarks are looked up by destination folder and file name; a
                        ' failure is logged for that row only and the row is still added with
                        ' empty remarks.
                        Dim allMoveMessage As String = ""
                        Try
                            allMoveMessage = Me.LoadMoveRemarks(CType(IIf(detailedActivityLogReader(Resources.FieldNameDestinationFolderPath) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldNameDestinationFolderPath)), String), CType(IIf(detailedActivityLogReader(Resources.FieldNameFileName) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldNameFileName)), String))
                        Catch ex As Exception
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ActivityViewerCaption, Resources.LoadingActivityError, New Object() {Resources.msgDetailRowError, ex.Message})
                        End Try
                        ' For example, file type "PDF" with remarks "R" becomes "PDF" & BR & "R";
                        ' an empty file type yields the remarks alone.
                        fileType = CType(IIf(String.IsNullOrEmpty(fileType), allMoveMessage, fileType + Resources.BR + allMoveMessage), String)
                        Dim resultCode As Integer
                        If Not detailedActivityLogReader(Resources.FieldNameResultCode) Is DBNull.Value Then
                            Integer.TryParse(CType(detailedActivityLogReader(Resources.FieldNameResultCode), String), resultCode)
                        End If

                        AddRow(contentDataGrid, New Object() {IIf(detailedActivityLogReader(Resources.FieldNameFileName) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldNameFileName)), IIf(detailedActivityLogReader(Resources.FieldNameDestinationFolderPath) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldNameDestinationFolderPath)), IIf(detailedActivityLogReader(Resources.FieldNameFileName) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldNameFileName)), _
                        sType, temp.ToString(Resources.FieldNameFormatFileSize), IIf(detailedActivityLogReader(Resources.FieldFolderPath) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldFolderPath)), fileType _
                        , IIf(detailedActivityLogReader(Resources.FieldNameDocumentId) Is DBNull.Value, Nothing, _infoIcon), IIf(detailedActivityLogReader(Resources.FieldNameMessage) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldNameMessage))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, CType(IIf(detailedActivityLogReader(Resources.FieldNameDocumentId) Is DBNull.Value, "", detailedActivityLogReader(Resources.FieldNameDocumentId).ToString()), String))
                        entriesAdded = entriesAdded + 1
                        Me.processStatusUpdater.OnProcessStatusUpdate(Resources.StrUpdatingViewMessage, CInt(entriesAdded / activityEntriesCountDisplay * 100))
                        If Me.processStatusUpdater.IsCancelRequested OrElse _cancelLoad Then
                            Exit Do
                        End If
                    Loop
                End If
            Else
                ' The placeholder puts NoActivityDetails in the second cell for Move and Copy
                ' tasks and in the third cell otherwise, matching the two column layouts used
                ' above.
                If (TaskType = Resources.MoveFiles OrElse TaskType = Resources.CopyFiles) Then
                    AddRow(contentDataGrid, New Object() {Nothing, Resources.NoActivityDetails}, False, DataGridViewContentAlignment.TopLeft, _
                          DataGridViewContentAlignment.TopLeft, "")
                Else
                    AddRow(contentDataGrid, New Object() {Nothing, "", Resources.NoActivityDetails}, False, DataGridViewContentAlignment.TopLeft, _
                          DataGridViewContentAlignment.TopLeft, "")
                End If

            End If
            ' 100% is reported whether the load finished, was cancelled or showed only the
            ' placeholder.
            Me.processStatusUpdater.OnProcessStatusUpdate(Resources.StrUpdatingViewMessage, 100)
        Catch exp As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ActivityViewerCaption, Resources.LoadingActivityError, New Object() {Resources.msgDetailRowError, exp.Message})
        Finally
            ' The reader is closed before the connection it reads from, then the connection is
            ' closed and disposed.
            GridView.LockWindowUpdate(IntPtr.Zero)
            If Not detailedActivityLogReader Is Nothing Then
                If Not detailedActivityLogReader.IsClosed Then
                    detailedActivityLogReader.Close()
                End If
                detailedActivityLogReader = Nothing

            End If
            If Not conn Is Nothing Then
                If conn.State <> ConnectionState.Closed Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reports 0% and 100% around a synchronous TaskSummaryViewer.Load, which receives the task
    ''' name, task type, the settings browser and the settings HTML path under ActivityLogPath. No
    ''' handler is present, so any exception from Load reaches the caller.
    ''' </summary>
    Private Sub LoadTaskSettings()

        Me.processStatusUpdater.OnProcessStatusUpdate(Resources.StrLoadingSettingsMessage, 0)

        Dim settingsPageController As New TaskSummaryViewer(TaskName, Me.TaskType, CType(_settingsActivityView.ContentView, WebBrowser), ActivityLogPath & Resources.StrTaskSettingsHTMLFileName)
        settingsPageController.Load()

        Me.processStatusUpdater.OnProcessStatusUpdate(Resources.StrLoadingSettingsMessage, 100)

    End Sub

    ''' <summary>
    ''' Shows the embedded resolution page in the resolution browser, or fallback text when the
    ''' manifest resource is absent. On an exception the browser shows the error message between two
    ''' resource strings and the exception is logged.
    ''' </summary>
    Private Sub LoadResolutionTips()

        Dim resolutionBrowser As WebBrowser
        Dim fileStream As Stream = Nothing

        Try
            resolutionBrowser = CType(_resolutionActivityView.ContentView, WebBrowser)

            fileStream = Assembly.GetExecutingAssembly().GetManifestResourceStream(Resources.StrResolutionDefaultFilePath)
            If fileStream IsNot Nothing Then
                resolutionBrowser.DocumentStream = fileStream
            Else
                resolutionBrowser.DocumentText = Resources.StrNoResolutionContent
            End If

        Catch exp As Exception
            resolutionBrowser.DocumentText = Resources.StrErrorLoadingResolution & exp.Message & Resources.StrConfirmContactAdministrator
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ActivityViewerCaption, Resources.StrLoadingResolutionLogMessage, exp)
        Finally
            ' The stream is closed only when the browser is no longer busy, since while busy it
            ' may still be reading the stream it was given through DocumentStream.
            If resolutionBrowser.IsBusy = False Then
                If Not fileStream Is Nothing Then
                    fileStream.Close()
                    fileStream.Dispose()
                    fileStream = Nothing
                End If
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Builds a bold, light-gray row whose cells follow the grid's columns in order. Selection
    ''' colors equal the normal ones, so selecting the row does not change how it looks. The row is
    ''' added through Invoke on the grid's thread.
    ''' </summary>
    Private Sub AddFirstRow(ByVal contentGridView As DataGridView, ByVal ParamArray values() As Object)

        Dim firstRow As New DataGridViewRow()
        firstRow.CreateCells(contentGridView, values)
        firstRow.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
        firstRow.DefaultCellStyle.BackColor = Color.LightGray
        firstRow.DefaultCellStyle.SelectionBackColor = Color.LightGray
        firstRow.DefaultCellStyle.SelectionForeColor = Color.Black
        contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {firstRow})

    End Sub

    ''' <summary>
    ''' Same as AddFirstRow but with normal weight on white, again with selection colors matching so
    ''' the row never appears highlighted.
    ''' </summary>
    Private Sub AddWhiteRow(ByVal contentGridView As DataGridView, ByVal ParamArray values() As Object)

        Dim whiteRow As New DataGridViewRow()
        whiteRow.CreateCells(contentGridView, values)
        whiteRow.DefaultCellStyle.BackColor = Color.White
        whiteRow.DefaultCellStyle.SelectionBackColor = Color.White
        whiteRow.DefaultCellStyle.SelectionForeColor = Color.Black

        contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {whiteRow})
    End Sub

    ''' <summary>
    ''' The current row's Tag must hold the index of the cell whose value is a file path; rows
    ''' without a Tag are ignored. An existing file is opened through Process.Start with its
    ''' associated program, and a missing one triggers an information box. Other errors are logged,
    ''' not shown.
    ''' </summary>
    Private Sub LoadLinkRowFile(ByVal contentGridView As DataGridView)

        Dim selectedRow As DataGridViewRow = Nothing

        Try

            selectedRow = contentGridView.CurrentRow

            If (Not selectedRow Is Nothing AndAlso Not selectedRow.Tag Is Nothing) Then
                Dim linkedFile As String = CType(selectedRow.Cells(CInt(selectedRow.Tag)).Value, String)
                If File.Exists(linkedFile) Then
                    Process.Start(linkedFile)
                Else
                    MessageBox.Show(Resources.StrFileNotFoundMessage & linkedFile & Resources.FileMissing, Resources.StrFileNotFoundCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch exp As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrOpenLinkFileCaption, Resources.StrOpenLinkFileError, exp.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Any existing file at the destination is deleted first so the sections are written fresh.
    ''' SaveTaskStatistics, SaveTaskResult, SaveFileErrorActivityLog and SaveFileResultActivityLog
    ''' are each given the same path, in that order. On failure the error is logged and shown in a
    ''' message box owned by UpdaterUI, and 100% is not reported.
    ''' </summary>
    Private Sub SaveResult(ByVal destinationXlsFileName As String)
        Dim conn As OleDbConnection
        Dim insertCommand As OleDbCommand

        Try
            Me.processStatusUpdater.OnProcessStatusUpdate(Resources.StrSavingActivityLogMessage, 0)

            If File.Exists(destinationXlsFileName) Then
                File.Delete(destinationXlsFileName)
            End If

            Me.SaveTaskStatistics(destinationXlsFileName)
            Me.SaveTaskResult(destinationXlsFileName)
            Me.SaveFileErrorActivityLog(destinationXlsFileName)
            Me.SaveFileResultActivityLog(destinationXlsFileName)

            Me.processStatusUpdater.OnProcessStatusUpdate(Resources.StrSavingActivityLogMessage, 100)

        Catch exp As Exception

            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.SaveActivityCaption, Resources.ActivitySavingError, New Object() {Resources.ExcelSummaryCreationError, exp.Message})
            MessageBox.Show(Me.processStatusUpdater.UpdaterUI, exp.Message, Resources.StrSaveActivityLogCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            If Not insertCommand Is Nothing Then
                insertCommand.Dispose()
                insertCommand = Nothing
            End If
            If Not conn Is Nothing Then
                If conn.State <> ConnectionState.Closed Then
                    conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
