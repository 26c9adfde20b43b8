' The activity viewer's texts, and the task types of scheduled work whose runs it shows.
Partial Public Class TaskActivityViewer

    Private Const ClickHereToView As String = "Click here to view"
    Private Const ErrorOccured As String = "Error occured"
    Private Const NotPromotedColumn As String = "Not promoted column"
    Private Const PromotedColumn As String = "Promoted column"
    Private Const SyncItem As String = "Sync item"
    Private Const UpdatedToColumn As String = "Updated to column"
    Private Const csActivityDateTime As String = "Activity date time"
    Private Const csApplicationName As String = "Application name"
    Private Const csAttributeValue As String = "Attribute value"
    Private Const csCPUUsage As String = "Cpu usage"
    Private Const csDocumentCount As String = "Document count"
    Private Const csExportTaskStatistics As String = "Export task statistics"
    Private Const csFileAvgCount As String = "File avg count"
    Private Const csFileAvgCountHeader As String = "File avg count header"
    Private Const csFileSize As String = "File size"
    Private Const csForwardSlash As String = "/"
    Private Const csJobDone As String = "Job done"
    Private Const csJobOperation As String = "Job operation"
    Private Const csLibraryMerge As String = "Library merge"
    Private Const csMinMaxAvg As String = "Min / Max / Avg"
    Private Const csNoDataAvailableforTheSelectedPeriod As String = "No data availablefor the selected period"
    Private Const csNotAvailable As String = "Not available"
    Private Const csProcessLog As String = "Process log"
    Private Const csProcessStatistics As String = "Process statistics"
    Private Const csProcessingTaskStatistics As String = "Processing task statistics"
    Private Const csRoundFileCount As String = "Round file count"
    Private Const csSaveProcessStatistics As String = "Save process statistics"
    Private Const csSeperator As String = " : "
    Private Const csSizeSeparator As String = " "
    Private Const csTaskStatistics As String = "Task statistics"
    Private Const csTotal As String = "Total"
    Private Const csTotalSizeSeparator As String = " "
    Private Const cs_AvgCPUTime As String = "Avg cpu time"
    Private Const cs_AvgDocumentCount As String = "Avg document count"
    Private Const cs_AvgFileSize As String = "Avg file size"
    Private Const cs_CPUtime As String = "Cp utime"
    Private Const cs_DocumentProcessedCount As String = "Document processed count"
    Private Const cs_FileSize As String = "File size"
    Private Const cs_JobCount As String = "Job count"
    Private Const cs_JobDone As String = "Job done"
    Private Const cs_MaxCPUTime As String = "Max cpu time"
    Private Const cs_MaxDocumentCount As String = "Max document count"
    Private Const cs_MaxFileSize As String = "Max file size"
    Private Const cs_MinCPUTime As String = "Min cpu time"
    Private Const cs_MinDocumentCount As String = "Min document count"
    Private Const cs_MinFileSize As String = "Min file size"
    Private Const cs_Process As String = "Process"
    Private Const cs_ProcessName As String = "Process name"
    Private Const EmptyString As String = ""

    Private NotInheritable Class ScheduledTaskTypes
        Public Const StubBreak As String = "StubBreak"
        Public Const CleanStub As String = "CleanStub"
        Public Const DownloadFromCloud As String = "DownloadFromCloud"
        Public Const Reporting As String = "Reporting"
        Public Const ListBasedSynchronization As String = "ListBasedSynchronization"
    End Class

    Private Shared Function SayYesOrNo(value As Boolean) As String
        Return If(value, "Yes", "No")
    End Function

    ''' <summary>Adds the run's error entries to the saved workbook as a sheet.</summary>
    Private Sub SaveFileErrorActivityLog(fileName As String)
        SaveActivityLogSheet(fileName, ErrorsPageName, My.Settings.ActivityLogTableQuery & My.Resources.Activity_LogQuerywhere & My.Resources.ActivityLogOrErr)
    End Sub

    ''' <summary>Adds every entry of the run's activity log to the saved workbook as a sheet.</summary>
    Private Sub SaveFileResultActivityLog(fileName As String)
        SaveActivityLogSheet(fileName, DetailedLogPageName, My.Settings.ActivityLogTableQuery)
    End Sub

    Private Sub SaveActivityLogSheet(fileName As String, sheetName As String, query As String)
        Dim table As New DataTable(sheetName)
        Using connection As New System.Data.OleDb.OleDbConnection(Pelvera.DMS.FileInfoFetcher.GenerateConnectionString(ActivityLogPath & My.Settings.ErrorLogFile, My.Settings.DefaultDatabasePwd))
            Using adapter As New System.Data.OleDb.OleDbDataAdapter(query, connection)
                adapter.Fill(table)
            End Using
        End Using
        OpenXmlManager.Write(fileName, sheetName, table)
    End Sub
End Class
