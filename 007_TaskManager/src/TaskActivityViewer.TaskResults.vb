' Fills the task-results grid from two optional XML files in the task's activity log folder. The
' results file gives the process summary, and the metadata-changes file gives per-item change
' details. The grid is cleared and put into a batched update first, then rows are appended in
' display order. The batched update is closed in the Finally block, whatever happens. Progress is
' reported through processStatusUpdater while metadata items are rendered, and once more at the
' end.
Imports System.Drawing.Printing
Imports System.Reflection.Assembly
Imports Pelvera.DMS.Records
Imports Pelvera.DMS.Controls
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.ApplicationServices
Imports Pelvera.Windows.Application.Logging
Imports System.IO
Imports Pelvera.DMS
Imports Pelvera.Dockit.Importing
Imports Pelvera.Dockit.Importing.ProcessManagement
Imports Pelvera.DMS.AllList.Updating
Imports Pelvera.DMS.Importing
Imports System.Runtime.InteropServices
Imports Pelvera.SharePoint.Remoting.Client
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.DMS.Importing.ProcessManagement
Imports System.Threading.Thread
Imports System.Globalization.CultureInfo
Imports System.ServiceModel
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Extensions
Imports Pelvera.XPlica.Runtime
Imports Pelvera.XPlica.Exporting

Partial Public Class TaskActivityViewer

    Inherits TaskActivityViewerBase
#Region "Private Fields"


#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Rebuilds the grid on _summaryActivityView from the files under ActivityLogPath. Each AddRow
    ''' call appends one row, so the order of calls is the on-screen order. Errors are logged, never
    ''' rethrown; an exception part-way leaves the rows added so far in place.
    ''' </summary>
    Private Sub LoadTaskResults()
        Dim grid As DataGridView = Nothing
        Try
            Dim resultsDocument As XElement
            Dim metadataChangesDocument As XElement
            ' The content view must be a DataGridView; any other type throws here and only the
            ' outer handler logs it.
            grid = DirectCast(_summaryActivityView.ContentView, DataGridView)
            ' Old rows are removed before BeginUpdate, so the clearing is not part of the batched
            ' update.
            ClearRows(grid)
            GridView.BeginUpdate(grid)
            ' Stays True unless reading or parsing either file throws. It decides between
            ' rendering the documents and showing the failure rows.
            Dim loadSuccessfull As Boolean = True
            Try
                ' A missing file is not an error: its document stays Nothing, and the matching
                ' section below is skipped.
                Dim resultfileName As String = String.Concat(Me.ActivityLogPath, "\", Constants.TaskResultsFileName)
                If File.Exists(resultfileName) = True Then
                    resultsDocument = XElement.Load(resultfileName)
                End If
                Dim metadatafilename As String = String.Concat(Me.ActivityLogPath, "\", Constants.MetadataChangesFileName)
                If File.Exists(metadatafilename) = True Then
                    metadataChangesDocument = XElement.Load(metadatafilename)
                End If
            Catch ex As Exception
                ' A read or parse failure is logged and shown as a single header row holding the
                ' exception message. Neither section is rendered after that.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MsgTemplate007, Constants.ColTasks, ex.Message)
                AddRow(grid, New Object() {ex.Message}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                loadSuccessfull = False
            End Try
            If loadSuccessfull = True Then
                ' Only direct children of the results root whose name equals Constants.Process
                ' count. With no results file, the sequence is empty.
                Dim processDetailsDocument = If(resultsDocument Is Nothing, Enumerable.Empty(Of XElement)(), resultsDocument.Elements().Where(Function(processDetails) String.Equals(processDetails.Name.ToString(), Constants.Process)))
                ' The summary sections are drawn only when exactly one such element exists; zero
                ' or two or more skip straight to the metadata section.
                If processDetailsDocument.Count() = 1 AndAlso processDetailsDocument IsNot Nothing Then
                    Dim processDetails = processDetailsDocument.First()
                    ' The Aborted, TotalCount and Success attributes are read without a null
                    ' check. If one is missing or unconvertible, the outer handler catches the
                    ' exception and the grid stops at the rows already added.
                    Dim importAborted = CBool(processDetails.Attribute(Constants.Aborted).Value)
                    Dim importTotalCount = CInt(processDetails.Attribute(Constants.TotalCount).Value)
                    Dim importSuccess = CBool(processDetails.Attribute(Constants.Success).Value)
                    ' The optional ProcessStatus and ProcessResult attributes fall back to an
                    ' empty string when absent.
                    Dim processStatusFromProcess As String = CStr(If(processDetails.Attribute(Constants.ProcessStatus) Is Nothing, "", processDetails.Attribute(Constants.ProcessStatus).Value))
                    Dim processResultFromProcess As String = CStr(If(processDetails.Attribute(Constants.ProcessResult) Is Nothing, "", processDetails.Attribute(Constants.ProcessResult).Value))
                    ' Errors are flagged only when the status text exactly equals Constants.Error.
                    Dim hasErrors As Boolean = CBool(IIf(processStatusFromProcess = Constants.Error, True, False))
                    Dim moveProcessResult As MoveProcessResult
                    ' -1 is the marker for "no move result". It is used when the attribute is
                    ' absent or holds Constants.MoveProcessResultNotAvailable, and it hides the
                    ' process-status section further down.
                    If processDetails.Attribute(Constants.MoveProcessResult) Is Nothing OrElse String.Equals(processDetails.Attribute(Constants.MoveProcessResult).Value, Constants.MoveProcessResultNotAvailable) Then
                        moveProcessResult = CType(-1, MoveProcessResult)
                    Else
                        ' Any other value must parse as an integer; non-numeric text throws into
                        ' the outer handler.
                        moveProcessResult = CType(Int32.Parse(processDetails.Attribute(Constants.MoveProcessResult).Value), MoveProcessResult)
                    End If

                    ' These three task types get an extra Summary block first, showing the
                    ' ProcessResult text as the total items processed. After that, both branches
                    ' render the same Import Summary rows.
                    If TaskType = ScheduledTaskTypes.StubBreak Or TaskType = ScheduledTaskTypes.CleanStub Or TaskType = ScheduledTaskTypes.DownloadFromCloud Then
                        AddRow(grid, New Object() {Constants.Summary, Constants.Column, Constants.Value}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.TotalItemsProcessed, processResultFromProcess}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.EmptyString}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.ImportSummary, Constants.Column, Constants.Value}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.ContentReference, processStatusFromProcess}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        ' Abort takes precedence over errors. Aborted gives the aborted message,
                        ' otherwise errors give ErrorOccured, otherwise the cell is empty.
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.Status, IIf(importAborted = True, Constants.TaskExecutionHasBeenAborted, IIf(hasErrors = True, ErrorOccured, EmptyString))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        If importAborted = True Then
                            ' For an aborted run, the error-log row is a link row pointing to the
                            ' execution error log XML in the activity folder.
                            AddLinkRow(grid, New Object() {EmptyString, Constants.ErrorLogFile, Me.ActivityLogPath & "\" & Constants.TaskExecutionErrorLogXmlFileName}, True, 2)
                        Else
                            ' Without an abort, the error-log cell is an ordinary text row showing
                            ' ClickHereToView only when errors were flagged.
                            AddRow(grid, New Object() {EmptyString, Constants.ErrorLogFile, IIf(hasErrors = True, ClickHereToView, EmptyString)}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        End If
                    Else
                        ' Import Summary path for all other task types; it mirrors the rows of the
                        ' first branch.
                        AddRow(grid, New Object() {Constants.ImportSummary, Constants.Column, Constants.Value}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.ContentReference, processStatusFromProcess}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.Status, IIf(importAborted = True, Constants.TaskExecutionHasBeenAborted, IIf(hasErrors = True, ErrorOccured, EmptyString))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        If importAborted = True Then
                            AddLinkRow(grid, New Object() {EmptyString, Constants.ErrorLogFile, Me.ActivityLogPath & "\" & Constants.TaskExecutionErrorLogXmlFileName}, True, 2)
                        Else
                            AddRow(grid, New Object() {EmptyString, Constants.ErrorLogFile, IIf(hasErrors = True, ClickHereToView, EmptyString)}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        End If
                    End If
                    AddRow(grid, New Object() {EmptyString}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                    AddRow(grid, New Object() {Constants.Source, Constants.Column, Constants.Value}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                    ' The attribute's value is passed here. A missing attribute
                    ' passes Nothing.
                    AddRow(grid, New Object() {Constants.EmptyString, Constants.Connector, CStr(processDetails.Attribute(Constants.ConnectorName))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                    ' The location value is passed in the same way as the connector value above.
                    AddRow(grid, New Object() {Constants.EmptyString, Constants.Location, CStr(processDetails.Attribute(Constants.LocationColumn))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                    AddRow(grid, New Object() {EmptyString}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                    ' Shown only when a move result was recorded and the task is neither Reporting
                    ' nor ListBasedSynchronization.
                    If moveProcessResult <> -1 AndAlso (TaskType <> ScheduledTaskTypes.Reporting And TaskType <> ScheduledTaskTypes.ListBasedSynchronization) Then
                        AddRow(grid, New Object() {Constants.ProcessStatusHeader, Constants.Column, Constants.Value}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        ' The three known outcomes each add a link to the processing results file.
                        ' Any other numeric value shows the error status with no link.
                        Select Case moveProcessResult
                            Case MoveProcessResult.CompleteSuccess
                                AddRow(grid, New Object() {EmptyString, Constants.IndexProcessingResult, Constants.CompletedSuccessfully}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                                AddLinkRow(grid, New Object() {EmptyString, Constants.ProcessingResultFile, ActivityLogPath & "\" & Constants.ProcessingResultsFile}, True, 2)
                            Case MoveProcessResult.Cancelled
                                AddRow(grid, New Object() {EmptyString, Constants.IndexProcessingResult, Constants.CancelledByServerAdministrator}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                                AddLinkRow(grid, New Object() {EmptyString, Constants.ProcessingResultFile, ActivityLogPath & "\" & Constants.ProcessingResultsFile}, True, 2)
                            Case MoveProcessResult.CompleteWithErrors
                                AddRow(grid, New Object() {EmptyString, Constants.IndexProcessingResult, Constants.CompletedWithErrors}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                                AddLinkRow(grid, New Object() {EmptyString, Constants.ProcessingResultFile, ActivityLogPath & "\" & Constants.ProcessingResultsFile}, True, 2)
                            Case Else
                                AddRow(grid, New Object() {EmptyString, Constants.IndexProcessingResult, Constants.MoveProcessErrorStatus}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        End Select
                        AddRow(grid, New Object() {EmptyString}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                    End If

                End If
                ' The metadata section is independent of the process summary and still renders
                ' when the results file is missing or has no single Process element.
                If Not metadataChangesDocument Is Nothing Then
                    Dim processedCount As Integer = 0
                    ' Used as the denominator for progress. When it is zero, the loop below never
                    ' runs, so the division is never reached.
                    Dim totalCount As Integer = metadataChangesDocument.Elements().Count()
                    Dim itemCount = 1
                    If totalCount > 0 Then
                        AddRow(grid, New Object() {Constants.MetadataModifiedItems, Constants.EmptyString, Constants.EmptyString}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                    End If
                    ' Each direct child element is one modified item. Its rows come in this order:
                    ' a numbered header, the flag rows, the content types, the metadata columns,
                    ' and a blank separator.
                    For Each childNode In metadataChangesDocument.Elements()
                        Dim readerError As String = String.Empty
                        ' The item number starts at 1 and prefixes the item's Name attribute. The
                        ' third cell is always empty, because readerError is freshly set to
                        ' String.Empty on each pass.
                        AddRow(grid, New Object() {CStr(itemCount) & SyncItem & childNode.Attribute(Constants.NameColumn).Value, "", readerError}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        itemCount = itemCount + 1
                        AddRow(grid, New Object() {Constants.MetadataChangeDetails, Constants.Item, Constants.Value}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        ' The four flag attributes must each be present and convertible to
                        ' Boolean; SayYesOrNo turns each into the displayed text.
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.ItemIsModifed, SayYesOrNo(CBool(childNode.Attribute(Constants.IsModifed).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.IsTextContentModifedLabel, SayYesOrNo(CBool(childNode.Attribute(Constants.IsTextContentModifed).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.IsSinglePagerDocumentModifedLabel, SayYesOrNo(CBool(childNode.Attribute(Constants.IsSinglePagerDocumentModifed).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.IsMetadataModifedLabel, SayYesOrNo(CBool(childNode.Attribute(Constants.IsMetadataModifed).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.ModifyUserIDLabel, childNode.Attribute(Constants.ModifyUserID).Value}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        AddRow(grid, New Object() {Constants.EmptyString, Constants.ModifiedTimeLabel, childNode.Attribute(Constants.ModifiedTime).Value}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        ' Only child elements named Constants.ContentType are listed. An item
                        ' without any of them skips this block entirely.
                        Dim contentTypeNodes = childNode.Elements().Where(Function(contentTypeDetail) String.Equals(contentTypeDetail.Name.ToString(), Constants.ContentType))
                        If contentTypeNodes.Count() > 0 Then
                            AddRow(grid, New Object() {Constants.ContentTypeInformation, Constants.ContentTypeValueHeader}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                            ' The label suffix is appended to the first content type only and is
                            ' then cleared. For types A and B, the rows read A followed by the
                            ' label, then just B.
                            Dim contentTypeName As String = Constants.ContentTypeNameLabel
                            For Each contentTypeNode In contentTypeNodes.ToList()
                                AddRow(grid, New Object() {EmptyString, contentTypeNode.Attribute(Constants.NameColumn).Value & contentTypeName}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                                contentTypeName = EmptyString
                            Next
                        End If
                        Dim metadataColumnNodes = childNode.Elements().Where(Function(metadataColumn) String.Equals(metadataColumn.Name.ToString(), Constants.MetadataColumn))
                        If metadataColumnNodes.Count() > 0 Then
                            AddRow(grid, New Object() {Constants.MetadataColumns, Constants.ChangeType, Constants.IsReadOnlyHeader}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                            ' IsPromoted is optional and defaults to False for each column that
                            ' lacks it.
                            Dim isPromoted As Boolean = False
                            For Each metadataColumnNode In metadataColumnNodes.ToList()
                                If Not metadataColumnNode.Attribute(Constants.IsPromotedColumn) Is Nothing Then
                                    isPromoted = Convert.ToBoolean(metadataColumnNode.Attribute(Constants.IsPromotedColumn).Value)
                                Else
                                    isPromoted = False
                                End If
                                ' The second cell joins the column name, the promoted or
                                ' not-promoted marker, the change type and the UpdatedToColumn
                                ' suffix. IsReadOnly is required and drives the third cell.
                                AddRow(grid, New Object() {EmptyString, metadataColumnNode.Attribute(Constants.NameColumn).Value & IIf(isPromoted = True, PromotedColumn, NotPromotedColumn) & metadataColumnNode.Attribute(Constants.MetadataChangeType).Value & UpdatedToColumn, SayYesOrNo(CBool(metadataColumnNode.Attribute(Constants.IsReadOnly).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                            Next
                        End If
                        AddRow(grid, New Object() {EmptyString}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        processedCount = processedCount + 1
                        ' The percentage is processedCount over totalCount, times 100, with CInt
                        ' rounding half to even. For example, 1 of 8 gives 12.5, which is reported
                        ' as 12, and 8 of 8 gives 100.
                        processStatusUpdater.OnProcessStatusUpdate(Constants.ColTaskResults, CInt(processedCount / totalCount * 100))
                    Next
                End If
            Else
                ' Reached only after a load failure, below the row that already holds the
                ' exception message.
                AddRow(grid, New Object() {Constants.ExecuteTaskReflectionException}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
            End If
            ' Progress is forced to 100 on every path that gets here. This covers runs with no
            ' metadata items, where the loop never reports anything.
            processStatusUpdater.OnProcessStatusUpdate(Constants.ColTaskResults, 100)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MsgTemplate007, Constants.ColTasks, ex.Message)
        Finally
            ' Runs even after an exception, so the batched update opened by BeginUpdate is always
            ' closed.
            GridView.EndUpdate(grid)
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub
#End Region

End Class
