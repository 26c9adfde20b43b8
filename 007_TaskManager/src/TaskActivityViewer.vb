' Fills the task statistics grid from an XML activity log that holds per-library counts and sizes
' as attributes. LoadTaskStatistics loads the file once and walks the matching library elements
' twice. The first pass sums every library's values into totals. The second pass formats each
' library into its own row, adding a mail-count column when a library reports mail counts. The
' totals row is built last from the first-pass sums, and parse errors are logged per library so
' one bad element does not stop the rest.
Option Explicit On

Imports Pelvera.DMS
Imports System.IO
Imports Pelvera.Dockit
Imports Pelvera.Dockit.Importing
Imports Pelvera.Dockit.Task
Imports Pelvera.Windows.Application.Usage
Imports QuanoVex
Imports Pelvera.Dockit.AllList.Common
Imports Pelvera.DMS.Controls
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Common.DotNetUtils
Imports System.Xml.Linq
Imports Pelvera.DMS.AllList
Imports Pelvera.DMS.Exporting
Imports System.Resources

Partial Public Class TaskActivityViewer
    Inherits TaskActivityViewerBase

#Region "Task statistics"
    ''' <summary>
    ''' View whose ContentView must be a DataGridView; LoadTaskStatistics casts it with DirectCast,
    ''' so any other control type throws InvalidCastException, which the outer Catch logs.
    ''' </summary>
    Private _taskStatisticsView As IAdvancedActivityPageView
    ''' <summary>
    ''' Rebuilds the statistics grid from scratch, showing one row per library plus a totals row,
    ''' and reports progress through processStatusUpdater. It ends at 100 percent on every path that
    ''' gets past the cast.
    ''' </summary>
    Private Sub LoadTaskStatistics()
        Dim dataGridView As DataGridView
        Try
            ' The cast comes before BeginUpdate, so a failed cast skips the grid work entirely,
            ' but the Finally block still runs.
            dataGridView = DirectCast(_taskStatisticsView.ContentView, DataGridView)
            ' Old rows are removed first so that repeated loads do not stack on earlier results.
            ClearRows(dataGridView)
            GridView.BeginUpdate(dataGridView)
            Try
                ' The resource file name is appended directly to ActivityLogPath with no separator
                ' added here, so ActivityLogPath must already end in one.
                Dim xmlfile As String = ActivityLogPath & My.Resources.TaskStatisticsFile
                If File.Exists(xmlfile) Then
                    ' Only direct children of the root are considered, and Name.ToString()
                    ' includes any namespace in braces. A namespaced element therefore will not
                    ' equal the plain DocumentLibrary name and is ignored. The query is deferred,
                    ' so Count and each ToList below re-run the filter over the tree already in
                    ' memory.
                    Dim libraries = System.Xml.Linq.XElement.Load(xmlfile).Elements().Where(Function(library) String.Equals(library.Name.ToString(), My.Resources.DocumentLibrary))
                    Dim rowCount, skippedCount As Integer
                    Dim totalItemSize As Double
                    Dim averageItemSize As String
                    rowCount = 0
                    skippedCount = 0
                    totalItemSize = 0
                    averageItemSize = ""
                    Dim successAttachments, failedAttachments, failedFields, failedCustomProperties, successMail,
                        failedMail, successFields, successCustomProperties As Integer
                    Dim totalFieldSize, totalIndexSize, totalMailSize As Double
                    Dim averageTaskSizeInMaxiMB, averageIndexSizeInMaxiMB, averageFileSizeInMaxiMB As String
                    successAttachments = 0
                    failedAttachments = 0
                    failedFields = 0
                    failedCustomProperties = 0
                    successMail = 0
                    failedMail = 0
                    successFields = 0
                    successCustomProperties = 0
                    totalFieldSize = 0
                    totalIndexSize = 0
                    totalMailSize = 0
                    averageTaskSizeInMaxiMB = ""
                    averageIndexSizeInMaxiMB = ""
                    averageFileSizeInMaxiMB = ""
                    ' An existing file with no matching elements falls to the Else branch and
                    ' shows the NoDocumentLibraries message instead of a totals row.
                    If Not libraries Is Nothing AndAlso libraries.Count > 0 Then
                        Dim count, total As Integer
                        count = 0
                        ' The number of library elements is the denominator for the progress
                        ' percentage reported in the second pass.
                        total = libraries.Count
                        ' One column object is created and reused; the count = 1 guards below keep
                        ' it from being inserted into the grid more than once.
                        Dim column As New DataGridViewColumn
                        column.CellTemplate = New DataGridViewTextBoxCell
                        column.Name = My.Resources.MaximizedAveColumn
                        column.HeaderText = My.Resources.MaximizedAveColumnHeader
                        ' First pass: only sums totals. Its per-library formatted strings are
                        ' local and are not shown.
                        For Each library As XElement In libraries.ToList()
                            Dim newCount As Integer
                            Dim newSkipped As Integer
                            Dim newSize As Double
                            Dim newAverageSize As String
                            Dim newSuccessAttachments, newFailedAttachments, newSuccessFields, newSuccessCustomProperties, newSuccessMail,
                                newFailedMail, newFailedFields, newFailedCustomProperties As Integer
                            Dim newTotalFieldSize, newTotalMailSize, newTotalIndexSize As Double
                            Dim newTaskSizeInMaxiMB, newIndexSizeInMaxiMB, newFileSizeInMaxiMB As String
                            newCount = 0
                            newSkipped = 0
                            newSize = 0
                            newAverageSize = ""
                            newSuccessAttachments = 0
                            newFailedAttachments = 0
                            newSuccessFields = 0
                            newSuccessCustomProperties = 0
                            newSuccessMail = 0
                            newFailedMail = 0
                            newFailedFields = 0
                            newFailedCustomProperties = 0
                            newTotalFieldSize = 0
                            newTotalMailSize = 0
                            newTotalIndexSize = 0
                            newTaskSizeInMaxiMB = ""
                            newIndexSizeInMaxiMB = ""
                            newFileSizeInMaxiMB = ""
                            Dim libraryName As String = String.Empty
                            Try
                                ' A missing attribute makes .Value throw on Nothing, which jumps
                                ' to the Catch. This skips every accumulation line at the end of
                                ' the Try, so that library adds nothing to any total.
                                libraryName = library.Attribute(My.Resources.ListTitle).Value
                                newCount = CInt(library.Attribute(My.Resources.DocumentsCount).Value)
                                newSkipped = CInt(library.Attribute(My.Resources.SkippedCount).Value)
                                newSize = CDbl(library.Attribute(My.Resources.TotalSize).Value)
                                ' Sizes are multiplied by 1024 and passed to ConvertSize as a
                                ' string. For example, 2.5 becomes 2560, passed as "2560".
                                If Not newSize.Equals(0) Then
                                    newAverageSize = ProductStatisticsManager.ConvertSize(CStr(newSize * 1024))
                                End If
                                ' An empty attachment attribute counts as 0 instead of failing
                                ' conversion; a missing one still throws.
                                newSuccessAttachments = If(String.IsNullOrEmpty(library.Attribute(My.Resources.SuccessfulAttachments).Value), 0, Convert.ToInt32(library.Attribute(My.Resources.SuccessfulAttachments).Value))
                                newFailedAttachments = If(String.IsNullOrEmpty(library.Attribute(My.Resources.FailedAttachments).Value), 0, Convert.ToInt32(library.Attribute(My.Resources.FailedAttachments).Value))
                                newSuccessFields = CInt(library.Attribute(My.Resources.SuccessFieldCount).Value)
                                newFailedFields = CInt(library.Attribute(My.Resources.FailedFieldCount).Value)
                                newTotalFieldSize = CDbl(library.Attribute(My.Resources.TotalFieldSize).Value)
                                newTotalIndexSize = CDbl(library.Attribute(My.Resources.IndexedSize).Value)
                                newTotalMailSize = CDbl(library.Attribute(My.Resources.TotalMailSize).Value)
                                newSuccessCustomProperties = CInt(library.Attribute(My.Resources.SuccessCustomPropertyCount).Value)
                                newFailedCustomProperties = CInt(library.Attribute(My.Resources.FailedCustomPropertyCount).Value)
                                newSuccessMail = CInt(library.Attribute(My.Resources.UpdateCount).Value)
                                newFailedMail = CInt(library.Attribute(My.Resources.DocumentsNodeCount).Value)
                                If Not newTotalFieldSize.Equals(0) Then
                                    newTaskSizeInMaxiMB = ProductStatisticsManager.ConvertSize(CStr(newTotalFieldSize * 1024))
                                End If
                                If Not newTotalIndexSize.Equals(0) Then
                                    newIndexSizeInMaxiMB = ProductStatisticsManager.ConvertSize(CStr(newTotalIndexSize * 1024))
                                End If
                                If Not newTotalMailSize.Equals(0) Then
                                    newFileSizeInMaxiMB = ProductStatisticsManager.ConvertSize(CStr(newTotalMailSize * 1024))
                                End If
                                ' All sums happen only after every attribute has parsed, so a
                                ' library counts toward the totals completely or not at all.
                                rowCount += newCount
                                skippedCount += newSkipped
                                totalItemSize += newSize
                                successAttachments += newSuccessAttachments
                                failedAttachments += newFailedAttachments
                                failedFields += newFailedFields
                                failedCustomProperties += newFailedCustomProperties
                                successFields += newSuccessFields
                                successCustomProperties += newSuccessCustomProperties
                                totalFieldSize += newTotalFieldSize
                                totalIndexSize += newTotalIndexSize
                                totalMailSize += newTotalMailSize
                                successMail += newSuccessMail
                                failedMail += newFailedMail
                            Catch ex As Exception
                                ' Only the message is logged; the loop continues with the next
                                ' library.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ExecutionLog, My.Resources._Error, ex.Message)
                            End Try
                        Next
                        ' Despite the average names, these hold the converted sums across all
                        ' libraries, not divided by any count. A zero sum shows NotAvailable
                        ' instead of a converted size.
                        averageItemSize = If(totalItemSize.Equals(0), My.Resources.NotAvailable, ProductStatisticsManager.ConvertSize(CStr(totalItemSize * 1024)))
                        averageTaskSizeInMaxiMB = If(totalFieldSize.Equals(0), My.Resources.NotAvailable, ProductStatisticsManager.ConvertSize(CStr(totalFieldSize * 1024)))
                        averageIndexSizeInMaxiMB = If(totalIndexSize.Equals(0), My.Resources.NotAvailable, ProductStatisticsManager.ConvertSize(CStr(totalIndexSize * 1024)))
                        averageFileSizeInMaxiMB = If(totalMailSize.Equals(0), My.Resources.NotAvailable, ProductStatisticsManager.ConvertSize(CStr(totalMailSize * 1024)))
                        ' Second pass: re-parses each library and adds its display row.
                        For Each library As XElement In libraries.ToList()
                            Dim newCount As Integer
                            Dim newSkipped As Integer
                            Dim newSize As Double
                            Dim newAverageSize As String
                            Dim newSuccessAttachments, newFailedAttachments, newSuccessFields, newSuccessCustomProperties, newFailedFields,
                                newSuccessMail, newFailedMail, newFailedCustomProperties As Integer
                            Dim newTotalFieldSize, newTotalMailSize, newTotalIndexSize As Double
                            Dim newTaskSizeInMaxiMB, newIndexSizeInMaxiMB, newFileSizeInMaxiMB As String
                            newCount = 0
                            newSkipped = 0
                            newSize = 0
                            newAverageSize = ""
                            newSuccessAttachments = 0
                            newFailedAttachments = 0
                            newSuccessFields = 0
                            newSuccessCustomProperties = 0
                            newFailedFields = 0
                            newSuccessMail = 0
                            newFailedMail = 0
                            newFailedCustomProperties = 0
                            newTotalFieldSize = 0
                            newTotalMailSize = 0
                            newTotalIndexSize = 0
                            newTaskSizeInMaxiMB = ""
                            newIndexSizeInMaxiMB = ""
                            newFileSizeInMaxiMB = ""
                            Dim libraryName As String = String.Empty
                            ' Unlike the first pass, a failure here leaves only the values parsed
                            ' before it. The row is still added below with the rest at their
                            ' defaults, 0 or an empty string.
                            Try
                                libraryName = library.Attribute(My.Resources.ListTitle).Value
                                newCount = CInt(library.Attribute(My.Resources.DocumentsCount).Value)
                                newSkipped = CInt(library.Attribute(My.Resources.SkippedCount).Value)
                                newSize = CDbl(library.Attribute(My.Resources.TotalSize).Value)
                                ' Mail counts are read early in this pass, so they survive a later
                                ' attribute failure and still decide whether the row includes the
                                ' mail column.
                                newSuccessMail = CInt(library.Attribute(My.Resources.UpdateCount).Value)
                                newFailedMail = CInt(library.Attribute(My.Resources.DocumentsNodeCount).Value)
                                ' Zero sizes show NotAvailable here, whereas the first pass left
                                ' them as an empty string.
                                newAverageSize = If(newSize.Equals(0), My.Resources.NotAvailable, ProductStatisticsManager.ConvertSize(CStr(newSize * 1024)))
                                newSuccessAttachments = If(String.IsNullOrEmpty(library.Attribute(My.Resources.SuccessfulAttachments).Value), 0, Convert.ToInt32(library.Attribute(My.Resources.SuccessfulAttachments).Value))
                                newFailedAttachments = If(String.IsNullOrEmpty(library.Attribute(My.Resources.FailedAttachments).Value), 0, Convert.ToInt32(library.Attribute(My.Resources.FailedAttachments).Value))
                                newSuccessFields = CInt(library.Attribute(My.Resources.SuccessFieldCount).Value)
                                newFailedFields = CInt(library.Attribute(My.Resources.FailedFieldCount).Value)
                                newTotalFieldSize = CDbl(library.Attribute(My.Resources.TotalFieldSize).Value)
                                newTotalIndexSize = CDbl(library.Attribute(My.Resources.IndexedSize).Value)
                                newTotalMailSize = CDbl(library.Attribute(My.Resources.TotalMailSize).Value)
                                newSuccessCustomProperties = CInt(library.Attribute(My.Resources.SuccessCustomPropertyCount).Value)
                                newFailedCustomProperties = CInt(library.Attribute(My.Resources.FailedCustomPropertyCount).Value)
                                ' IIf evaluates both branches, so ConvertSize is called even when
                                ' the size is zero. CStr turns IIf's Object result back into a
                                ' string.
                                newTaskSizeInMaxiMB = CStr(IIf(newTotalFieldSize.Equals(0), My.Resources.NotAvailable, ProductStatisticsManager.ConvertSize(CStr(newTotalFieldSize * 1024))))
                                newIndexSizeInMaxiMB = CStr(IIf(newTotalIndexSize.Equals(0), My.Resources.NotAvailable, ProductStatisticsManager.ConvertSize(CStr(newTotalIndexSize * 1024))))
                                newFileSizeInMaxiMB = CStr(IIf(newTotalMailSize.Equals(0), My.Resources.NotAvailable, ProductStatisticsManager.ConvertSize(CStr(newTotalMailSize * 1024))))
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ExecutionLog, My.Resources._Error, ex.Message)
                            End Try
                            ' Counted before the branches so row numbering and the first-row
                            ' column check also cover libraries whose parse failed.
                            count += 1
                            ' A library with any update or document-node count gets the extra
                            ' column value.
                            If newSuccessMail > 0 Or newFailedMail > 0 Then
                                ' Not binds looser than =, so this is true when TaskType equals
                                ' neither the Word nor the Excel resource.
                                If Not TaskType = My.Resources.Word And Not TaskType = My.Resources.Excel Then
                                    If count = 1 Then
                                        ' Index 3 lines up with the mail value's position in the
                                        ' row: name 0, skipped/count 1, attachments 2, mail 3. The
                                        ' column is inserted only when the first library reaches
                                        ' this branch.
                                        dataGridView.Columns.Insert(3, column)
                                    End If
                                    ' Row cells are: name with its ordinal, skipped/count/size,
                                    ' attachments with task size, mail counts, failed
                                    ' fields/properties with file size, and successful
                                    ' fields/properties with index size.
                                    AddWhiteRow(dataGridView, _
                                    count.ToString(My.Resources.CultureInfo) + My.Resources.ColonSignWithSpaces + libraryName, _
                                    newSkipped.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newCount.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + newAverageSize, _
                                    newSuccessAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newFailedAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + newTaskSizeInMaxiMB, _
                                    newSuccessMail & My.Resources.RowCountSeparator & newFailedMail & My.Resources.CountSuffix, _
                                    newFailedFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newFailedCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + newFileSizeInMaxiMB, _
                                    newSuccessFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newSuccessCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + newIndexSizeInMaxiMB)
                                Else
                                    ' Word and Excel rows have no skipped/count/size cell, so the
                                    ' mail value sits at index 2.
                                    If count = 1 Then
                                        dataGridView.Columns.Insert(2, column)
                                    End If
                                    ' Values use CharacterText as their suffix and carry no
                                    ' converted sizes.
                                    AddWhiteRow(dataGridView, _
                                    count.ToString(My.Resources.CultureInfo) + My.Resources.ColonSignWithSpaces + libraryName, _
                                    newSuccessAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newFailedAttachments.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText, _
                                    newSuccessMail & My.Resources.RowCountSeparator & newFailedMail & My.Resources.CountSuffix, _
                                    newFailedFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newFailedCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText, _
                                    newSuccessFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newSuccessCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText)
                                End If
                            Else
                                ' Same layout as the mail branch, minus the mail cell.
                                If Not TaskType = My.Resources.Word And Not TaskType = My.Resources.Excel Then
                                    AddWhiteRow(dataGridView, _
                                    count.ToString(My.Resources.CultureInfo) + My.Resources.ColonSignWithSpaces + libraryName, _
                                    newSkipped.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newCount.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + newAverageSize, _
                                    newSuccessAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newFailedAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + newTaskSizeInMaxiMB, _
                                    newFailedFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newFailedCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + newFileSizeInMaxiMB, _
                                    newSuccessFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newSuccessCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + newIndexSizeInMaxiMB)
                                Else
                                    AddWhiteRow(dataGridView, _
                                    count.ToString(My.Resources.CultureInfo) + My.Resources.ColonSignWithSpaces + libraryName, _
                                    newSuccessAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newFailedAttachments.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText, _
                                    newFailedFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newFailedCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText, _
                                    newSuccessFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + newSuccessCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText)
                                End If
                                ' Integer division is not used: 1 of 3 gives 33.33, which converts
                                ' to 33; 2 of 3 gives 66.67, which converts to 67.
                                processStatusUpdater.OnProcessStatusUpdate(My.Resources.ComputingTaskStatistics, CType((count / total) * 100, Integer))
                            End If
                        Next
                        ' The totals row includes the mail cell when any library's counts were
                        ' summed as non-zero in the first pass.
                        If successMail > 0 Or failedMail > 0 Then
                            If Not TaskType = My.Resources.Word And Not TaskType = My.Resources.Excel Then
                                ' The totals row uses TotalCountSeparator for the mail pair, where
                                ' library rows use RowCountSeparator.
                                AddFirstRow(dataGridView, My.Resources.Total, skippedCount.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + rowCount.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + averageItemSize, successAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + failedAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + averageTaskSizeInMaxiMB, _
                                successMail & My.Resources.TotalCountSeparator & failedMail & My.Resources.CountSuffix, _
                                failedFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + failedCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + averageFileSizeInMaxiMB, _
                                successFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + successCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + averageIndexSizeInMaxiMB)
                            Else
                                AddFirstRow(dataGridView, My.Resources.Total, successAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + failedAttachments.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText, successMail & My.Resources.TotalCountSeparator & failedMail & My.Resources.CountSuffix, _
                                failedFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + failedCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText, successFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + successCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText)
                            End If
                        Else
                            If Not TaskType = My.Resources.Word And Not TaskType = My.Resources.Excel Then
                                ' The trailing empty string keeps this call at the same six
                                ' strings as the mail-branch call above.
                                AddFirstRow(dataGridView, My.Resources.Total, skippedCount.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + rowCount.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + averageItemSize, successAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + failedAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + averageTaskSizeInMaxiMB, _
                                failedFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + failedCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + averageFileSizeInMaxiMB, _
                                successFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + successCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.FilesText + averageIndexSizeInMaxiMB, _
                                "")
                            Else
                                ' The empty string keeps this call at the same count as the
                                ' Word/Excel mail-branch call.
                                AddFirstRow(dataGridView, My.Resources.Total, successAttachments.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + failedAttachments.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText, _
                                failedFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + failedCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText, successFields.ToString(My.Resources.CultureInfo) + My.Resources.FieldsText + successCustomProperties.ToString(My.Resources.CultureInfo) + My.Resources.CharacterText, _
                                "")
                            End If
                        End If

                    Else
                        ' Shown when the file exists but holds no library elements.
                        AddRow(dataGridView, New Object() {My.Resources.NoDocumentLibraries}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                    End If
                Else
                    ' Shown when the statistics file does not exist at the expected path.
                    AddRow(dataGridView, New Object() {My.Resources.NoDocumentLibraries}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                End If

            Catch ex As Exception
                ' Failures outside the per-library handlers, such as malformed XML in Load, are
                ' logged and also shown to the user as a grid row.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ExecutionLog, My.Resources._Error, ex.Message)
                AddRow(dataGridView, New Object() {ex.Message}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
            End Try
            ' Reached after both success and handled failure, so the progress indicator always
            ' finishes.
            processStatusUpdater.OnProcessStatusUpdate(My.Resources.ComputingTaskStatistics, 100)
        Catch ex As Exception
            ' Reached mainly when the cast or the grid calls around the inner block throw; nothing
            ' is shown in the grid.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ExecutionLog, My.Resources._Error, ex.Message)
        Finally
            ' Runs on every path, so the BeginUpdate above is always paired with EndUpdate.
            GridView.EndUpdate(dataGridView)
            ' Called with IntPtr.Zero after EndUpdate on every path.
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub
#End Region

End Class
