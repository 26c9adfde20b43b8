' Fills the summary activity grid of the task activity viewer from two XML logs in the activity
' log folder. The import log's single task-details element drives an "additional details" block
' and the database-column blocks, and each child of the metadata log produces a block of per-file
' rows. LoadSummaryActivityLog clears the grid and brackets all row additions between BeginUpdate
' and EndUpdate. It reports progress through processStatusUpdater, finishing at 100. Failures are
' written to the error log, and a load failure is also shown in the grid as a heading row.
Imports System.IO

Imports Pelvera.DMS.Controls
Imports VPADT = Pelvera.DMS.AllList.Task
Imports Pelvera.DMS
Imports Pelvera.DMS.AllList
Imports Pelvera.XPlica.Exporting
Imports Pelvera.Dockit.Importing
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.XPlica
Imports Pelvera.Windows.Application.Logging

Partial Public Class TaskActivityViewer
    Inherits TaskActivityViewerBase

#Region " Activity Log Controls "
    ''' <summary>
    ''' The ContentView of this view is the DataGridView that LoadSummaryActivityLog clears and
    ''' fills, so it must be assigned before that method runs.
    ''' </summary>
    Private _summaryActivityView As IAdvancedActivityPageView
#End Region

#Region "<<< Summary Activity Loading Method >>>"

    ''' <summary>
    ''' Rebuilds the grid from scratch on every call. Nothing from the metadata log or the database
    ''' columns is shown unless the import log loaded, because every section below sits inside the
    ''' _hasImportActivityLog branch.
    ''' </summary>
    Private Sub LoadSummaryActivityLog()

        Dim _importActivityLog As XElement = Nothing
        Dim _metadataActivityLog As XElement = Nothing
        ' Set only after XElement.Load succeeds, so a missing or malformed import log leaves it
        ' False and sends the method to the "task details not available" row.
        Dim _hasImportActivityLog As Boolean = False
        'Change the log file name as per the name given in Task Execution
        Dim _importActivityFileName As String
        Dim _metadataActivityFileName As String
        Dim _gridView As DataGridView
        ' Declared at method level so the database-column section further down can read it. It
        ' stays Nothing when the import log does not hold exactly one task-details element.
        Dim _taskDetailsTag As XElement = Nothing

        Try
            ' Rows are cleared before BeginUpdate, so stale rows from an earlier load never mix
            ' with the new ones.
            _gridView = _summaryActivityView.ContentView
            ClearRows(_gridView)
            Pelvera.DMS.GridView.BeginUpdate(_gridView)
            ' The inner Try lets a load failure be logged and shown as a row without aborting the
            ' method. If the import log loads but the metadata log fails, only the
            ' additional-details block is rendered.
            Try
                ' The file name is appended by plain concatenation, so ActivityLogPath has to end
                ' with a path separator for the file to be found.
                _importActivityFileName = ActivityLogPath & My.Resources.ComponentImportStringConstants.ImportActivityLogFileName
                If File.Exists(_importActivityFileName) Then
                    _importActivityLog = XElement.Load(_importActivityFileName)
                    _hasImportActivityLog = True
                End If
                ' The metadata log is optional: when its file is absent, _metadataActivityLog
                ' stays Nothing and the per-file and database sections are skipped.
                _metadataActivityFileName = ActivityLogPath & My.Resources.ComponentImportStringConstants.MetadataActivityLogFileName
                If File.Exists(_metadataActivityFileName) Then
                    _metadataActivityLog = XElement.Load(_metadataActivityFileName)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ApplicationStatusConstants.ComponentName, My.Resources.ApplicationStatusConstants.ErrorCategory, ex.Message)
                AddRow(_gridView, New Object() {ex.Message}, True, , DataGridViewContentAlignment.TopLeft)
            End Try
            If _hasImportActivityLog = True Then
                'Processing the Import log file for Task details
                Dim _taskDetails As IEnumerable(Of XElement) = _importActivityLog.Elements().Where(Function(taskDetail) String.Equals(taskDetail.Name.ToString(), My.Resources.ComponentImportStringConstants.TaskDetailsTriggerTagName))
                ' Zero or duplicate task-details elements both skip this block and also leave
                ' _taskDetailsTag Nothing, which suppresses the database-column section later.
                If _taskDetails.Count = 1 Then
                    _taskDetailsTag = _taskDetails.First()
                    If _taskDetailsTag IsNot Nothing Then
                        ' Each of the four attributes is required. A missing attribute makes
                        ' .Value throw, which lands in the outer Catch and stops the rest of the
                        ' rendering; CType expects text such as "True" or "42".
                        Dim _isSimulationMode As Boolean = CType(_taskDetailsTag.Attribute(My.Resources.ComponentImportStringConstants.IsSimulationMode).Value, Boolean)
                        Dim _recordsSkipped As Integer = CType(_taskDetailsTag.Attribute(My.Resources.ComponentImportStringConstants.RecordsSkippedCount).Value, Integer)
                        Dim _needToAppendRecords As Boolean = CType(_taskDetailsTag.Attribute(My.Resources.ComponentImportStringConstants.NeedToAppendRecords).Value, Boolean)
                        Dim _markEventsAsInactive As Boolean = CType(_taskDetailsTag.Attribute(My.Resources.ComponentImportStringConstants.MarkExistingEventsAsInactiveBeforeImport).Value, Boolean)
                        ' The heading appears only when at least one setting departs from the
                        ' plain case. For example, simulation False, 0 skipped, append True and
                        ' mark-inactive False produce no block at all.
                        If _isSimulationMode OrElse _recordsSkipped > 0 OrElse Not _needToAppendRecords OrElse _markEventsAsInactive Then
                            AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Task_Additional_Details_Heading}, True, , DataGridViewContentAlignment.TopLeft)
                            If _isSimulationMode Then
                                AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Is_Simulation_Mode, SayYesOrNo(_isSimulationMode)}, , , DataGridViewContentAlignment.TopLeft)
                                ' The simulation result location is built the same way as the log
                                ' paths, by appending the result file name to ActivityLogPath.
                                AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Simulation_Result_Location, ActivityLogPath & My.Resources.ComponentImportStringConstants.SimulationResultFileName}, , , DataGridViewContentAlignment.TopLeft)
                            End If

                            If _recordsSkipped > 0 Then
                                AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.No_of_records_skipped, _recordsSkipped.ToString()}, , , DataGridViewContentAlignment.TopLeft)
                            End If

                            If Not _needToAppendRecords Then
                                ' Inside this branch _needToAppendRecords is False. These three
                                ' task types show a "replace existing record" row with an empty
                                ' value, while every other type shows the check-in-as-new-version
                                ' label with SayYesOrNo(False).
                                If TaskType = My.Resources.Task_Constants.FolderSynchronizationTaskName Or TaskType = My.Resources.Task_Constants.ImportTaskName Or TaskType = My.Resources.Task_Constants.MetadataTaskName Then
                                    AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.ReplaceExistingRecord, ""}, , , DataGridViewContentAlignment.TopLeft)
                                Else
                                    AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.CheckInDocumentInNewVersionModel, SayYesOrNo(_needToAppendRecords)}, , , DataGridViewContentAlignment.TopLeft)
                                End If
                            End If

                            If _markEventsAsInactive Then
                                AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.MarkEventsAsInactive, SayYesOrNo(_markEventsAsInactive)}, , , DataGridViewContentAlignment.TopLeft)
                            End If
                        End If
                    End If
                End If
                'Processing the Metadata log file
                If _metadataActivityLog IsNot Nothing Then
                    ' Counts database-column blocks rather than file tags; it is the numerator of
                    ' the progress percentage further down.
                    Dim _documentsProcessed As Integer = 0

                    ' Every direct child is treated as a file entry whatever its element name.
                    ' Each one must carry the FileName, FolderCreated, DocumentCreated,
                    ' FileLockedStatus and CheckedOutByCurrentUserStatus attributes, read with
                    ' CBool.
                    For Each _fileTag As XElement In _metadataActivityLog.Elements()
                        Dim _fileName As String = String.Empty
                        ' The third cell takes _fileName, which is always String.Empty at this
                        ' point.
                        AddRow(_gridView, New Object() {_fileTag.Attribute(My.Resources.ComponentImportStringConstants.FileName).Value, "", _fileName}, True, , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.FolderExisting, SayYesOrNo(CBool(_fileTag.Attribute(My.Resources.ComponentImportStringConstants.FolderCreated).Value))}, , , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.DocumentExisting, SayYesOrNo(CBool(_fileTag.Attribute(My.Resources.ComponentImportStringConstants.DocumentCreated).Value))}, , , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.DocumentLocked, SayYesOrNo(CBool(_fileTag.Attribute(My.Resources.ComponentImportStringConstants.FileLockedStatus).Value))}, , , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.CheckedOutByUser, SayYesOrNo(CBool(_fileTag.Attribute(My.Resources.ComponentImportStringConstants.CheckedOutByCurrentUserStatus).Value))}, , , DataGridViewContentAlignment.TopLeft)

                        'Processing the columns which has default value
                        Dim _defaultValuecolumn As IEnumerable(Of XElement) = _fileTag.Elements().Where(Function(metadataColumn) String.Equals(metadataColumn.Name.ToString(), My.Resources.ComponentImportStringConstants.ColumnTagName))
                        ' The section heading and the column-header row are added only when the
                        ' file entry has at least one matching column element.
                        If _defaultValuecolumn.Count > 0 Then
                            AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Default_Value}, True, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopLeft)
                            AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Name, My.Resources.ComponentImportStringConstants.Value, My.Resources.ComponentImportStringConstants.Has_Value_Assigned}, True, , DataGridViewContentAlignment.TopLeft)
                            Dim _mappedColumnList As List(Of XElement) = _defaultValuecolumn.ToList()
                            ' Recomputed for each column, so one mapped column does not carry its
                            ' flag over to the next.
                            Dim _isMapped As Boolean = False
                            For Each column As XElement In _mappedColumnList
                                If column.Attribute(My.Resources.ComponentImportStringConstants.isMapped) IsNot Nothing Then
                                    'If value not empty then need to display true
                                    _isMapped = Convert.ToBoolean(column.Attribute(My.Resources.ComponentImportStringConstants.isMapped).Value)
                                Else
                                    ' An absent mapped attribute counts as not mapped. A present
                                    ' one must parse with Convert.ToBoolean, or the outer Catch
                                    ' ends the load.
                                    _isMapped = False
                                End If
                                ' The name cell is the column's FileName attribute followed by the
                                ' mapped-from-source suffix when _isMapped is True. For example, a
                                ' mapped column "Title" shows "Title" plus that suffix, and an
                                ' unmapped one shows "Title" alone.
                                AddRow(_gridView, New Object() {column.Attribute(My.Resources.ComponentImportStringConstants.FileName).Value & IIf(_isMapped, My.Resources.ComponentImportStringConstants.MappedFromSourceDocument, ""), column.Attribute(My.Resources.ComponentImportStringConstants.Value).Value, SayYesOrNo(CBool(column.Attribute(My.Resources.ComponentImportStringConstants.HasValueAssigned).Value))}, , , DataGridViewContentAlignment.TopLeft)
                            Next
                        End If

                        'Processing the Content Types changes
                        Dim _contentType As IEnumerable(Of XElement) = _fileTag.Elements().Where(Function(contentType) String.Equals(contentType.Name.ToString(), My.Resources.ComponentImportStringConstants.ContentTypeChangedForFileTagName))
                        ' Content-type changes get their own heading pair only when at least one
                        ' matching element exists under this file entry.
                        If _contentType.Count > 0 Then
                            AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Content_Type_Details}, True, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopLeft)
                            AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Document_Name, My.Resources.ComponentImportStringConstants.Content_Type_has_been_changed}, True, , DataGridViewContentAlignment.TopLeft)
                            Dim _contentTypeColumnList As List(Of XElement) = _contentType.ToList()
                            For Each column As XElement In _contentTypeColumnList
                                ' The contentType attribute holds a Boolean text that becomes the
                                ' Yes/No "has been changed" cell.
                                AddRow(_gridView, New Object() {column.Attribute(My.Resources.ComponentImportStringConstants.FileName).Value, SayYesOrNo(CBool(column.Attribute(My.Resources.ComponentImportStringConstants.contentType).Value))}, , , DataGridViewContentAlignment.TopLeft)
                            Next
                        End If
                    Next

                    'Processing the Database column details of the task
                    Dim _databaseColumns As IEnumerable(Of XElement) = If(_taskDetailsTag Is Nothing, Enumerable.Empty(Of XElement)(), _taskDetailsTag.Elements().Where(Function(taskdetail) String.Equals(taskdetail.Name.ToString(), My.Resources.ComponentImportStringConstants.DatabaseColumns)))
                    ' Each database-column element yields its own block of eleven rows. The block
                    ' runs from the section heading through the connection and query details and
                    ' ends with a blank separator row.
                    For Each databaseColumn As XElement In _databaseColumns.ToList()
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Database_Columns_Details}, True, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Database_Connection_Details}, True, , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Database_Server, databaseColumn.Attribute(My.Resources.ComponentImportStringConstants.DatabaseServerName).Value, ""}, , , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Database_Name, databaseColumn.Attribute(My.Resources.ComponentImportStringConstants.DatabaseName).Value, ""}, , , DataGridViewContentAlignment.TopLeft)
                        ' Timeouts are shown as the raw attribute text with the seconds suffix
                        ' appended, not parsed as numbers.
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Connection_Timeout, databaseColumn.Attribute(My.Resources.ComponentImportStringConstants.ConnectionTimeout).Value & My.Resources.ComponentImportStringConstants.Seconds_Suffix, ""}, , , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Query_Details}, True, , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Table_Name, databaseColumn.Attribute(My.Resources.ComponentImportStringConstants.TableName).Value, ""}, , , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Query_Type, databaseColumn.Attribute(My.Resources.ComponentImportStringConstants.QueryType).Value, ""}, , , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Query_Text, databaseColumn.Attribute(My.Resources.ComponentImportStringConstants.QueryText).Value, ""}, , , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Command_Timeout, databaseColumn.Attribute(My.Resources.ComponentImportStringConstants.CommandTimeout).Value & My.Resources.ComponentImportStringConstants.Seconds_Suffix, ""}, , , DataGridViewContentAlignment.TopLeft)
                        AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Records_Fetched, databaseColumn.Attribute(My.Resources.ComponentImportStringConstants.RecordsFetched).Value, ""}, , , DataGridViewContentAlignment.TopLeft)
                        ' The blank two-cell row visually separates consecutive database blocks.
                        AddRow(_gridView, New Object() {"", ""}, , , DataGridViewContentAlignment.TopLeft)
                        _documentsProcessed += 1
                        ' VB's / operator divides as Double, so with 3 elements the reports are
                        ' CInt(33.33)=33, CInt(66.67)=67 and 100. Count() re-runs the query on
                        ' each pass, and with zero elements the loop never runs, so there is no
                        ' division by zero.
                        Me.processStatusUpdater.OnProcessStatusUpdate(My.Resources.ApplicationStatusConstants.SucessfullImportLogMessage, CInt(_documentsProcessed / _databaseColumns.Count() * 100))
                    Next
                End If
            Else
                ' Reached when the import log file is missing or failed to load, even if a
                ' metadata log exists.
                AddRow(_gridView, New Object() {My.Resources.ComponentImportStringConstants.Task_Details_Not_Available}, True, , DataGridViewContentAlignment.TopLeft)
            End If
            ' Reports completion once every section has rendered without an exception, whether or
            ' not any rows were added.
            Me.processStatusUpdater.OnProcessStatusUpdate(My.Resources.ApplicationStatusConstants.SucessfullImportLogMessage, 100)
        Catch ex As Exception
            ' Only logs; any rows added before the failure remain in the grid.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ApplicationStatusConstants.ComponentName, My.Resources.ApplicationStatusConstants.ErrorCategory, ex.Message)
        Finally
            ' Runs on every exit path, including after exceptions, so the BeginUpdate made above
            ' is always paired with this EndUpdate.
            Pelvera.DMS.GridView.EndUpdate(_gridView)
            Pelvera.DMS.GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub

#End Region

End Class
