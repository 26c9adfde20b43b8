' Builds a table of per-process activity statistics from an XML process log and writes it to
' FileName through OpenXmlManager. The one method first lays out a header row whose columns depend
' on TaskType. It then reads each process element, turns its counts, CPU times and sizes into text
' cells, and adds one row per process plus a summed total row. A job column is inserted once a
' process reports job values, so the order of later value arrays has to match that column
' position. Progress goes through processStatusUpdater, and exceptions are logged rather than
' rethrown.
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Usage
Imports System.IO

Partial Public Class TaskActivityViewer
    Inherits Pelvera.DMS.Controls.TaskActivityViewerBase

    ''' <summary>
    ''' Exports the statistics to FileName. Exceptions are caught at two levels: inside the loop,
    ''' one bad process element is logged and skipped; outside it, the whole export is logged and
    ''' abandoned.
    ''' </summary>
    Private Sub SaveTaskStatistics(ByVal FileName As String)
        Dim dtTask As New DataTable
        Try
            ' Progress starts at 0 under the export status before any table or file work.
            processStatusUpdater.OnProcessStatusUpdate(csExportTaskStatistics, 0)
            dtTask.Columns.Add(csAttributeValue)
            ' Job operations and library merges get four columns: attribute, job done, size and
            ' CPU. Every other task type gets five: attribute, date/time, document count, size and
            ' CPU.
            If Not (TaskType = csJobOperation Or TaskType = csLibraryMerge) Then dtTask.Columns.Add(csActivityDateTime)
            If Not (TaskType = csJobOperation Or TaskType = csLibraryMerge) Then
                dtTask.Columns.Add(csDocumentCount)
            Else
                dtTask.Columns.Add(csJobDone)
            End If
            dtTask.Columns.Add(csFileSize)
            dtTask.Columns.Add(csCPUUsage)
            ' The labels are stored as the first data row, not only as column names. This row is
            ' kept in datarow1 so a later job column can receive its label.
            Dim datarow1 As DataRow = dtTask.NewRow()
            datarow1(csAttributeValue) = csAttributeValue
            If Not (TaskType = csJobOperation Or TaskType = csLibraryMerge) Then
                datarow1(csActivityDateTime) = csMinMaxAvg
            End If
            If Not (TaskType = csJobOperation Or TaskType = csLibraryMerge) Then
                datarow1(csDocumentCount) = csDocumentCount
            Else
                datarow1(csJobDone) = csJobDone
            End If
            datarow1(csFileSize) = csFileSize
            datarow1(csCPUUsage) = csCPUUsage
            dtTask.Rows.Add(datarow1)
            ' The path is built by plain string concatenation, so no separator is added between
            ' ActivityLogPath and csProcessLog.
            Dim xmlFullPath As String = ActivityLogPath & csProcessLog
            If File.Exists(xmlFullPath) Then
                Dim xmlDoc As XElement = XElement.Load(xmlFullPath)
                ' Only direct children of the root are searched. XName.ToString includes a
                ' namespace in braces, so namespaced elements will not match cs_Process.
                Dim taskNodes As IEnumerable(Of XElement) = xmlDoc.Elements().Where(Function(library) String.Equals(library.Name.ToString(), cs_Process))
                ' If the file exists but holds no matching elements, the table keeps only its
                ' header row. No total row and no no-data row is added in that case.
                If Not taskNodes Is Nothing AndAlso taskNodes.Count > 0 Then
                    ' iMaxCount is the number of all matching elements, while iCount only counts
                    ' elements that parsed. If some elements fail, the last progress value can
                    ' stay below 100.
                    Dim iCount As Integer = 0, iMaxCount As Integer = taskNodes.Count, iTotalCPUTime As Integer = 0
                    Dim iTotalDocumentCount As Integer = 0, dTotalFileSize As Double = 0, sTotalFileSize As String = String.Empty
                    Dim iTotalMinDocCount As Integer = 0, iTotalMinCPUTime As Integer = 0, iTotalMaxDocCount As Integer = 0
                    Dim iTotalMaxCPUTime As Integer = 0, iTotalJobDone As Integer = 0, iTotalJobCount As Integer = 0
                    Dim iTotalAvgDocCount As Integer = 0, iTotalAvgCPUTime As Integer = 0, dTotalMinFileSize As Double = 0
                    Dim dTotalAvgFileSize As Double = 0, dTotalMaxFileSize As Double = 0, sTotalMinFileSize As String = String.Empty
                    Dim sTotalAvgFileSize As String = String.Empty, sTotalMaxFileSize As String = String.Empty
                    For Each TaskNode As XElement In taskNodes.ToList()
                        Try
                            Dim iCPUTime As Integer = 0, iDocumentCount As Integer = 0, dFileSize As Double = 0
                            Dim sFileSize As String = String.Empty, iMinDocCount As Integer = 0, iMinCPUTime As Integer = 0
                            Dim iJobDone As Integer = 0, iJobCount As Integer = 0, iAvgDocCount As Integer = 0
                            Dim iAvgCPUTime As Integer = 0, iMaxDocCount As Integer = 0, iMaxCPUTime As Integer = 0
                            Dim dMinFileSize As Double = 0, dMaxFileSize As Double = 0, dAvgFileSize As Double = 0
                            Dim sMinFileSize As String = String.Empty, sMaxFileSize As String = String.Empty, sAvgFileSize As String = String.Empty
                            Dim sTaskName As String = String.Empty
                            ' A missing attribute makes .Value throw, and text that cannot convert
                            ' to the numeric target throws as well. Either way the catch below
                            ' logs it and skips the whole element.
                            sTaskName = TaskNode.Attribute(cs_ProcessName).Value
                            iCPUTime = TaskNode.Attribute(cs_CPUtime).Value
                            iDocumentCount = TaskNode.Attribute(cs_DocumentProcessedCount).Value
                            dFileSize = TaskNode.Attribute(cs_FileSize).Value
                            iJobDone = TaskNode.Attribute(cs_JobDone).Value
                            iJobCount = TaskNode.Attribute(cs_JobCount).Value
                            ' The stored size is multiplied by 1024 and passed to ConvertSize as
                            ' text, so 2.5 becomes "2560". An exact zero shows csNotAvailable
                            ' instead. IIf evaluates both branches, so ConvertSize still runs when
                            ' the size is zero.
                            sFileSize = IIf(dFileSize.Equals(0.0), csNotAvailable, ProductStatisticsManager.ConvertSize(CStr(dFileSize * 1024)))
                            ' Only the minimum count and minimum CPU time treat an empty attribute
                            ' as 0, which avoids Convert.ToInt32 failing on empty text. The other
                            ' numeric attributes still fail on empty text.
                            iMinDocCount = If(String.IsNullOrEmpty(TaskNode.Attribute(cs_MinDocumentCount).Value), 0, Convert.ToInt32(TaskNode.Attribute(cs_MinDocumentCount).Value))
                            iMinCPUTime = If(String.IsNullOrEmpty(TaskNode.Attribute(cs_MinCPUTime).Value), 0, Convert.ToInt32(TaskNode.Attribute(cs_MinCPUTime).Value))
                            iAvgDocCount = TaskNode.Attribute(cs_AvgDocumentCount).Value
                            iMaxDocCount = TaskNode.Attribute(cs_MaxDocumentCount).Value
                            dAvgFileSize = TaskNode.Attribute(cs_AvgFileSize).Value
                            dMaxFileSize = TaskNode.Attribute(cs_MaxFileSize).Value
                            dMinFileSize = TaskNode.Attribute(cs_MinFileSize).Value
                            iAvgCPUTime = TaskNode.Attribute(cs_AvgCPUTime).Value
                            iMaxCPUTime = TaskNode.Attribute(cs_MaxCPUTime).Value
                            sMinFileSize = IIf(dMinFileSize.Equals(0.0), csNotAvailable, ProductStatisticsManager.ConvertSize(CStr(dMinFileSize * 1024)))
                            sMaxFileSize = IIf(dMaxFileSize.Equals(0.0), csNotAvailable, ProductStatisticsManager.ConvertSize(CStr(dMaxFileSize * 1024)))
                            sAvgFileSize = IIf(dAvgFileSize.Equals(0.0), csNotAvailable, ProductStatisticsManager.ConvertSize(CStr(dAvgFileSize * 1024)))
                            ' The counter advances only after every attribute has parsed, so the
                            ' numbers in the first cell stay consecutive across elements that
                            ' succeed.
                            iCount = iCount + 1
                            ' The job column is inserted by the first counted process that has job
                            ' values. SetOrdinal places it among the existing
                            ' columns, and the job entry in each value array below must stay in
                            ' step with that position. AcceptChanges then commits the header label
                            ' written into datarow1.
                            If iJobDone > 0 Or iJobCount > 0 Then
                                If Not (TaskType = csJobOperation Or TaskType = csLibraryMerge) Then
                                    If Not dtTask.Columns.Contains(csFileAvgCount) Then
                                        ' Ordinal 3 gives the column order attribute, date/time,
                                        ' document count, job, size, CPU. The six values below
                                        ' then land as: name, total cell under date/time, min
                                        ' under document count, job done/count under job, max
                                        ' under size, avg under CPU.
                                        dtTask.Columns.Add(csFileAvgCount).SetOrdinal(3)
                                        datarow1(csFileAvgCount) = csFileAvgCountHeader
                                        dtTask.AcceptChanges()
                                    End If
                                    ' Each statistics cell joins a document count, its CPU time
                                    ' after a literal " (", and the size text, using the separator
                                    ' constants. The total cell uses csTotalSizeSeparator and the
                                    ' min/max/avg cells use csSizeSeparator.
                                    AddRow(dtTask, New Object() {iCount.ToString & csSeperator & sTaskName, iDocumentCount.ToString & " (" & iCPUTime.ToString & csTotalSizeSeparator &
                                        sFileSize, iMinDocCount.ToString & " (" & iMinCPUTime.ToString & csSizeSeparator & sMinFileSize,
                                        CStr(iJobDone) & csForwardSlash & CStr(iJobCount) & csRoundFileCount, iMaxDocCount.ToString & " (" & iMaxCPUTime.ToString & csSizeSeparator &
                                        sMaxFileSize, iAvgDocCount.ToString & " (" & iAvgCPUTime.ToString & csSizeSeparator & sAvgFileSize})
                                Else
                                    If Not dtTask.Columns.Contains(csFileAvgCount) Then
                                        ' For job and merge types, ordinal 2 puts the job column
                                        ' right after job done. The five values then map to name,
                                        ' min, job, max and avg.
                                        dtTask.Columns.Add(csFileAvgCount).SetOrdinal(2)
                                        datarow1(csFileAvgCount) = csFileAvgCountHeader
                                        dtTask.AcceptChanges()
                                    End If

                                    AddRow(dtTask, New Object() {iCount.ToString & csSeperator & sTaskName, iMinDocCount.ToString & " (" & iMinCPUTime.ToString & csSizeSeparator &
                                        sMinFileSize, CStr(iJobDone) & csForwardSlash & CStr(iJobCount) & csRoundFileCount, iMaxDocCount.ToString & " (" & iMaxCPUTime.ToString & csSizeSeparator &
                                      sMaxFileSize, iAvgDocCount.ToString & " (" & iAvgCPUTime.ToString & csSizeSeparator & sAvgFileSize})

                                End If
                            Else
                                ' Rows in this branch carry no job cell. Ordinary types get five
                                ' values and job or merge types get four, which is the width of
                                ' the table before any job column is added.
                                If Not (TaskType = csJobOperation Or TaskType = csLibraryMerge) Then
                                    AddRow(dtTask, New Object() {iCount.ToString & csSeperator & sTaskName, iDocumentCount.ToString & " (" & iCPUTime.ToString & csTotalSizeSeparator &
                                        sFileSize, iMinDocCount.ToString & " (" & iMinCPUTime.ToString & csSizeSeparator & sMinFileSize, iMaxDocCount.ToString & " (" & iMaxCPUTime.ToString & csSizeSeparator &
                                       sMaxFileSize, iAvgDocCount.ToString & " (" & iAvgCPUTime.ToString & csSizeSeparator & sAvgFileSize})
                                Else
                                    AddRow(dtTask, New Object() {iCount.ToString & csSeperator & sTaskName, iMinDocCount.ToString & " (" & iMinCPUTime.ToString & csSizeSeparator &
                                    sMinFileSize, iMaxDocCount.ToString & " (" & iMaxCPUTime.ToString & csSizeSeparator &
                                        sMaxFileSize, iAvgDocCount.ToString & " (" & iAvgCPUTime.ToString & csSizeSeparator & sAvgFileSize})

                                End If

                            End If
                            ' "/" is floating-point division and CInt rounds half to even. For 3
                            ' elements, the first two give 33 and 67.
                            processStatusUpdater.OnProcessStatusUpdate(csProcessingTaskStatistics, CInt(iCount / iMaxCount * 100))
                            ' Only elements that reached this point are added to the totals. The
                            ' min, max and avg totals are sums across processes, not a min, max or
                            ' avg of them: max counts 10 and 4 give 14.
                            iTotalCPUTime = iTotalCPUTime + iCPUTime
                            iTotalDocumentCount = iTotalDocumentCount + iDocumentCount
                            dTotalFileSize = dTotalFileSize + dFileSize
                            iTotalMinDocCount = iTotalMinDocCount + iMinDocCount
                            iTotalMinCPUTime = iTotalMinCPUTime + iMinCPUTime
                            iTotalMaxDocCount = iTotalMaxDocCount + iMaxDocCount
                            iTotalMaxCPUTime = iTotalMaxCPUTime + iMaxCPUTime
                            iTotalAvgDocCount = iTotalAvgDocCount + iAvgDocCount
                            iTotalAvgCPUTime = iTotalAvgCPUTime + iAvgCPUTime
                            dTotalMinFileSize = dTotalMinFileSize + dMinFileSize
                            dTotalAvgFileSize = dTotalAvgFileSize + dAvgFileSize
                            dTotalMaxFileSize = dTotalMaxFileSize + dMaxFileSize
                            iTotalJobDone = iTotalJobDone + iJobDone
                            iTotalJobCount = iTotalJobCount + iJobCount
                        Catch ex As Exception
                            ' The failure is logged and the loop moves on to the next element. A
                            ' row already added for this element stays in the table.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(csApplicationName, csTaskStatistics, ex.Message)
                        End Try
                    Next

                    ' Summed sizes are formatted the same way as the per-process sizes, so a zero
                    ' sum shows csNotAvailable.
                    sTotalFileSize = IIf(dTotalFileSize.Equals(0.0), csNotAvailable, ProductStatisticsManager.ConvertSize(CStr(dTotalFileSize * 1024)))
                    sTotalMinFileSize = IIf(dTotalMinFileSize.Equals(0.0), csNotAvailable, ProductStatisticsManager.ConvertSize(CStr(dTotalMinFileSize * 1024)))
                    sTotalAvgFileSize = IIf(dTotalAvgFileSize.Equals(0.0), csNotAvailable, ProductStatisticsManager.ConvertSize(CStr(dTotalAvgFileSize * 1024)))
                    sTotalMaxFileSize = IIf(dTotalMaxFileSize.Equals(0.0), csNotAvailable, ProductStatisticsManager.ConvertSize(CStr(dTotalMaxFileSize * 1024)))

                    ' The total row gets a job cell only when the summed job values are positive.
                    ' Its cell order then follows the same layouts as the per-process rows above.
                    If iTotalJobDone > 0 Or iTotalJobCount > 0 Then
                        If Not (TaskType = csJobOperation Or TaskType = csLibraryMerge) Then
                            AddRow(dtTask, New Object() {csTotal, iTotalDocumentCount.ToString & " (" & iTotalCPUTime.ToString & csTotalSizeSeparator &
                            sTotalFileSize, iTotalMinDocCount.ToString & " (" & iTotalMinCPUTime.ToString & csSizeSeparator & sTotalMinFileSize, CStr(iTotalJobDone) & csForwardSlash & CStr(iTotalJobCount) & csRoundFileCount, iTotalMaxDocCount.ToString & " (" & iTotalMaxCPUTime.ToString & csSizeSeparator &
                           sTotalMaxFileSize, iTotalAvgDocCount.ToString & " (" & iTotalAvgCPUTime.ToString & csSizeSeparator & sTotalAvgFileSize})
                        Else
                            AddRow(dtTask, New Object() {csTotal, iTotalMinDocCount.ToString & " (" & iTotalMinCPUTime.ToString & csSizeSeparator &
                             sTotalMinFileSize, CStr(iTotalJobDone) & csForwardSlash & CStr(iTotalJobCount) & csRoundFileCount, iTotalMaxDocCount.ToString & " (" & iTotalMaxCPUTime.ToString & csSizeSeparator &
                             sTotalMaxFileSize, iTotalAvgDocCount.ToString & " (" & iTotalAvgCPUTime.ToString & csSizeSeparator & sTotalAvgFileSize})
                        End If

                    ElseIf Not (TaskType = csJobOperation Or TaskType = csLibraryMerge) Then
                        AddRow(dtTask, New Object() {csTotal, iTotalDocumentCount.ToString & " (" & iTotalCPUTime.ToString & csTotalSizeSeparator &
                            sTotalFileSize, iTotalMinDocCount.ToString & " (" & iTotalMinCPUTime.ToString & csSizeSeparator & sTotalMinFileSize, iTotalMaxDocCount.ToString & " (" & iTotalMaxCPUTime.ToString & csSizeSeparator &
                           sTotalMaxFileSize, iTotalAvgDocCount.ToString & " (" & iTotalAvgCPUTime.ToString & csSizeSeparator & sTotalAvgFileSize})
                    Else
                        AddRow(dtTask, New Object() {csTotal, iTotalMinDocCount.ToString & " (" & iTotalMinCPUTime.ToString & csSizeSeparator &
                            sTotalMinFileSize, iTotalMaxDocCount.ToString & " (" & iTotalMaxCPUTime.ToString & csSizeSeparator & sTotalMaxFileSize,
                           iTotalAvgDocCount.ToString & " (" & iTotalAvgCPUTime.ToString & csSizeSeparator & sTotalAvgFileSize})
                    End If
                End If
            Else
                ' When the log file does not exist, a single message row follows the header. This
                ' differs from an existing file with no process elements.
                AddRow(dtTask, New Object() {csNoDataAvailableforTheSelectedPeriod})
            End If
            ' Progress is set to 100 and the bar switched to marquee style before the write runs.
            processStatusUpdater.OnProcessStatusUpdate(csSaveProcessStatistics, 100)
            processStatusUpdater.MarqueeStyle = True
            ' The header row is written along with the data, because it is stored as the table's
            ' first row.
            OpenXmlManager.Write(FileName, csProcessStatistics, dtTask)
        Catch ex As Exception
            ' A failure while loading the XML or writing the file lands here and is not rethrown.
            ' The caller gets no signal that the export failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(csApplicationName, csTaskStatistics, ex.Message)
        Finally
            ' Disposal runs whether the export succeeded or was caught.
            If Not dtTask Is Nothing Then
                dtTask.Dispose()
                dtTask = Nothing
            End If
        End Try
    End Sub

End Class
