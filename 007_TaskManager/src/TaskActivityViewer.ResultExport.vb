' Exports a task's results as a spreadsheet. SaveTaskResult reads the task's process XML and
' options XML from ActivityLogPath and flattens them into a three-column DataTable of category,
' description and value rows. It then hands that table to OpenXmlManager.Write under FileName. The
' process file decides whether a summary is produced at all, and the options file adds one block
' per task page. Progress is reported through processStatusUpdater as pages are written, and any
' exception inside the method is logged through ErrorLog instead of being raised to the caller.
Imports Pelvera.DMS, Pelvera.RibbonLibrary
Imports System.IO
Imports System.Xml.Serialization
Imports Pelvera.Windows.Application.Data
Imports System.Linq
Imports System.Xml.Linq
Imports Pelvera.Dockit.Importing
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Logging
Partial Public Class TaskActivityViewer
    Inherits Pelvera.DMS.Controls.TaskActivityViewerBase
    ''' <summary>
    ''' Builds the export table in a fixed order: a header row, then the summary from the process
    ''' file's single TaskOptions element, then optional final-security rows, then a numbered
    ''' section per task page from the options file. Every Attribute(...).Value read without a null
    ''' check throws when the attribute is absent. That exception, and any failed conversion, lands
    ''' in the outer Catch, which logs the error and skips the write, so no file is produced.
    ''' </summary>
    Private Sub SaveTaskResult(ByVal FileName As String)
        Dim blnIsValidResult As Boolean = False
        Dim dtExcel As New DataTable()
        Try
            ' Progress starts at 0 before any file is read; later updates come once per task page
            ' and at 100 just before the write.
            processStatusUpdater.OnProcessStatusUpdate(My.Messages.ExportFailedItems, 0)
            dtExcel.Columns.Add(My.Messages.C_Category)
            dtExcel.Columns.Add(My.Messages.C_Description)
            dtExcel.Columns.Add(My.Messages.C_Value)
            ' The first data row repeats the column names, so the sheet opens with a visible
            ' header line.
            Dim rowExcel As DataRow = dtExcel.NewRow()
            rowExcel(My.Messages.C_Category) = My.Messages.C_Category
            rowExcel(My.Messages.C_Description) = My.Messages.C_Description
            rowExcel(My.Messages.C_Value) = My.Messages.C_Value
            dtExcel.Rows.Add(rowExcel)
            ' Both stay Nothing when their file is missing or loading fails; the options element
            ' is tested for Nothing further down, while the process element is guarded by
            ' blnIsValidResult.
            Dim xelementTaskOptions As XElement, xelementTaskProcess As XElement
            Try
                Dim strTaskProcess = ActivityLogPath & My.Messages.TaskProcessFileName
                If File.Exists(strTaskProcess) Then
                    xelementTaskProcess = XElement.Load(strTaskProcess)
                    ' Only the process file decides whether a summary is produced; if the options
                    ' file exists but the process file does not, the table still ends in the
                    ' error-message row.
                    blnIsValidResult = True
                End If
                Dim strTaskOptions = ActivityLogPath & My.Messages.TaskOptionsFileName
                If File.Exists(strTaskOptions) Then
                    xelementTaskOptions = XElement.Load(strTaskOptions)

                End If
            Catch exload As Exception
                ' A load failure is logged, its message is written into the table, and the export
                ' carries on. If the process file failed, the ErrorMessage row follows as well
                ' because the flag was never set. If only the options file failed, the summary is
                ' still written but without page sections.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Messages.LoadTaskResultXml, My.Messages.Errorlog, exload.Message)
                AddRow(dtExcel, New Object() {exload.Message})
            End Try
            If (blnIsValidResult) Then

                ' Children are matched by exact element name. The TaskOptions query must find
                ' exactly one match; otherwise the whole summary block is skipped and only the
                ' page sections, if any, are written.
                Dim xelementTaskOptionsQ = From taskProcess In xelementTaskProcess.Elements Where String.Equals(taskProcess.Name.ToString(), My.Messages.TaskOptions)
                Dim xelementTaskPageSaveQ = From taskProcess In xelementTaskProcess.Elements Where String.Equals(taskProcess.Name.ToString(), My.Messages.TaskPageSType)
                If xelementTaskOptionsQ.Count = 1 Then

                    Dim xelementTaskOptions1 = xelementTaskOptionsQ.First

                    If (xelementTaskOptions1 IsNot Nothing) Then
                        ' BulkAll, MoveProcess and IsAllDone are converted implicitly from
                        ' attribute text, so each must be present and hold a value that converts,
                        ' such as "True" or "1". StructureType and ExporteFolder fall back to an
                        ' empty string when missing.
                        Dim xelementBulkAll As Boolean = xelementTaskOptions1.Attribute(My.Messages.BulkAll).Value
                        Dim xelementMoveProcess As Integer = xelementTaskOptions1.Attribute(My.Messages.MoveProcess).Value
                        Dim xelementIsAllDone As Boolean = xelementTaskOptions1.Attribute(My.Messages.IsAllDone).Value
                        Dim xelementSType As String = If(xelementTaskOptions1.Attribute(My.Messages.StructureType) Is Nothing, "", xelementTaskOptions1.Attribute(My.Messages.StructureType).Value)
                        Dim txtExportedFolrer As String = If(xelementTaskOptions1.Attribute(My.Messages.ExporteFolder) Is Nothing, "", xelementTaskOptions1.Attribute(My.Messages.ExporteFolder).Value)
                        ' start EXO-1020                        
                        Dim IsMove As Boolean = IIf(xelementSType = My.Messages.Move, True, False)
                        ' End EXO-1020

                        Dim moveProcessResult As Pelvera.Dockit.Importing.ProcessManagement.MoveProcessResult

                        ' -1 marks "no move result" and is used when the attribute is missing or
                        ' holds the none value; any other text must parse as an integer, or
                        ' Integer.Parse throws into the outer Catch.
                        If xelementTaskOptions1.Attribute(My.Messages.MoveProcessResult) Is Nothing OrElse String.Equals(xelementTaskOptions1.Attribute(My.Messages.MoveProcessResult).Value, My.Messages.MoveProcessResultNoneValue) Then

                            moveProcessResult = -1
                        Else
                            moveProcessResult = Integer.Parse(xelementTaskOptions1.Attribute(My.Messages.MoveProcessResult).Value)

                        End If
                        ' Folder-set export and inline export tasks get an extra Data Source
                        ' section with the exported folder before the Structure section; the
                        ' remaining rows are the same in both branches.
                        If (TaskType = My.Messages.DMSExportFoldersetJobType Or TaskType = My.Messages.DMSExportFoldersetJobType_Existing Or TaskType = My.Messages.DASExportInLine) Then

                            AddRow(dtExcel, New Object() {My.Messages.Category_DataSource, My.Messages.Description_Name, My.Messages.C_Description})
                            AddRow(dtExcel, New Object() {"", My.Messages.ExportedFolder, txtExportedFolrer})
                            AddRow(dtExcel, New Object() {My.Messages.CategoryStructure, My.Messages.Description_Name, My.Messages.C_Description})
                            AddRow(dtExcel, New Object() {"", My.Messages.StaticStructureTypeTitle, xelementSType})
                            ' The make-directory cell is YES when BulkAll is set, otherwise NO for
                            ' a move and blank for anything else; for example, BulkAll False with
                            ' structure type Move gives NO.
                            AddRow(dtExcel, New Object() {"", My.Messages.StaticMakedirTitle, IIf(xelementBulkAll, My.Messages.YES, IIf(IsMove, My.Messages.NO, ""))})
                            ' With BulkAll, the log path is the activity log folder joined with
                            ' the static log file name; otherwise a move shows not-applicable and
                            ' other types leave the cell blank.
                            If (xelementBulkAll) Then
                                AddRow(dtExcel, New Object() {"", My.Messages.StaticLogPath, Me.ActivityLogPath & My.Messages.StaticLogFile})
                            Else
                                AddRow(dtExcel, New Object() {"", My.Messages.StaticLogPath, IIf(IsMove, My.Messages.NOTAPPLICABLE, "")})
                            End If
                        Else

                            AddRow(dtExcel, New Object() {My.Messages.CategoryStructure, My.Messages.Description_Name, My.Messages.C_Description})

                            AddRow(dtExcel, New Object() {"", My.Messages.StaticStructureTypeTitle, xelementSType})

                            AddRow(dtExcel, New Object() {"", My.Messages.StaticMakedirTitle, IIf(xelementBulkAll, My.Messages.YES, IIf(IsMove, My.Messages.NO, ""))})

                            If (xelementBulkAll) Then
                                AddRow(dtExcel, New Object() {"", My.Messages.StaticLogPath, Me.ActivityLogPath & My.Messages.StaticLogFile})
                            Else
                                AddRow(dtExcel, New Object() {"", My.Messages.StaticLogPath, IIf(IsMove, My.Messages.NOTAPPLICABLE, "")})
                            End If

                        End If

                        AddRow(dtExcel, New Object() {My.Messages.CategoryOptions, My.Messages.Description_Name, My.Messages.C_Description})

                        ' Duplicate and version types are read with no null check, so an options
                        ' element lacking either attribute aborts the export.
                        AddRow(dtExcel, New Object() {"", My.Messages.DuplicateType, xelementTaskOptions1.Attribute(My.Messages.DuplicatesType).Value})
                        AddRow(dtExcel, New Object() {"", My.Messages.VersionType, xelementTaskOptions1.Attribute(My.Messages.VersionsType).Value})
                        AddRow(dtExcel, New Object() {""})
                        ' The final security section appears only when a move result was recorded
                        ' and the task type is not a plain DAS or DMS export. DMS, SharePoint LOB
                        ' and item-security results also point to the copy-security log, while any
                        ' other value is shown as none without a log path.
                        If (moveProcessResult <> -1 AndAlso (TaskType <> My.Messages.DASExportType And TaskType <> My.Messages.DMSExportType)) Then
                            AddRow(dtExcel, New Object() {My.Messages.FinalSecurityStructure, My.Messages.Description_Name, My.Messages.C_Description})
                            Select Case moveProcessResult
                                Case Pelvera.Dockit.Importing.ProcessManagement.MoveProcessResult.DMS
                                    AddRow(dtExcel, New Object() {"", My.Messages.FinalTypeofSecurity, My.Messages.MoveProcessResultDMS})
                                    AddRow(dtExcel, New Object() {"", My.Messages.FunctionName, ActivityLogPath & My.Messages.CopySecurityModelLogfile})

                                Case Pelvera.Dockit.Importing.ProcessManagement.MoveProcessResult.SharePointLOB
                                    AddRow(dtExcel, New Object() {"", My.Messages.FinalTypeofSecurity, My.Messages.MoveProcessResultSharePoint})
                                    AddRow(dtExcel, New Object() {"", My.Messages.FunctionName, ActivityLogPath & My.Messages.CopySecurityModelLogfile})
                                Case Pelvera.Dockit.Importing.ProcessManagement.MoveProcessResult.ItemSecurity
                                    AddRow(dtExcel, New Object() {"", My.Messages.FinalTypeofSecurity, My.Messages.MoveProcessResultItemSecurity})
                                    AddRow(dtExcel, New Object() {"", My.Messages.FunctionName, ActivityLogPath & My.Messages.CopySecurityModelLogfile})
                                Case Else
                                    AddRow(dtExcel, New Object() {"", My.Messages.FinalTypeofSecurity, My.Messages.MoveProcessResultNone})
                            End Select
                            AddRow(dtExcel, New Object() {""})
                        End If
                    End If
                End If

                ' Page sections come from the separate options file and are written even when the
                ' summary block above was skipped, as long as the process file loaded.
                If (xelementTaskOptions IsNot Nothing) Then
                    Dim count = 0
                    ' totalCount is taken before the loop and used as the divisor for progress;
                    ' the loop body only runs when there are elements, so the division below never
                    ' sees zero.
                    Dim totalCount = xelementTaskOptions.Elements.Count()
                    Dim tmpCount = 1
                    If (totalCount > 0) Then
                        AddRow(dtExcel, New Object() {My.Messages.TaskPagesCategory, "", ""})
                    End If

                    For Each xElementTaskPage In xelementTaskOptions.Elements
                        Dim strfolderFilterName As String = String.Empty

                        ' Each page heading is numbered from 1 in document order and combined with
                        ' the page's Title attribute; the third cell is always empty here.
                        AddRow(dtExcel, New Object() {tmpCount & My.Messages.TaskPageSuffixTitle & xElementTaskPage.Attribute(My.Messages.C_Title).Value, "", strfolderFilterName})
                        tmpCount = tmpCount + 1
                        AddRow(dtExcel, New Object() {My.Messages.CategoryPageDetails, My.Messages.PageDetails_Name, My.Messages.C_Description})
                        ' Flags are converted with CBool from attribute text and shown through
                        ' SayYesOrNo; a missing flag attribute throws and ends the export.
                        AddRow(dtExcel, New Object() {"", My.Messages.PageDetailsCopyInsideFolderLib, SayYesOrNo(CBool(xElementTaskPage.Attribute(My.Messages.CopyInsideFolderLib).Value))})
                        AddRow(dtExcel, New Object() {"", My.Messages.PageDetailsCopySecurity, SayYesOrNo(CBool(xElementTaskPage.Attribute(My.Messages.CopySecurity).Value))})
                        AddRow(dtExcel, New Object() {"", My.Messages.PageDetailsMaintainFolderStructure, SayYesOrNo(CBool(xElementTaskPage.Attribute(My.Messages.MaintainFolderStructure).Value))})
                        AddRow(dtExcel, New Object() {"", My.Messages.PageDetailsMaintainCheckOutState, SayYesOrNo(CBool(xElementTaskPage.Attribute(My.Messages.MaintainCheckOutState).Value))})
                        ' The source folder cell is taken from the TargetFolder attribute, and the
                        ' destination cell from DestinationFolder.
                        AddRow(dtExcel, New Object() {"", My.Messages.PageDetailsSourceFolder, xElementTaskPage.Attribute(My.Messages.TargetFolder).Value})
                        AddRow(dtExcel, New Object() {"", My.Messages.PageDetailsDestinationFolder, xElementTaskPage.Attribute(My.Messages.DestinationFolder).Value})
                        Dim xelementMapColumnUpdate = From contentTypeName In xElementTaskPage.Elements Where String.Equals(contentTypeName.Name.ToString(), My.Messages.ColumnMapUpDate)
                        If xelementMapColumnUpdate.Count > 0 Then
                            AddRow(dtExcel, New Object() {My.Messages.CategoryColumnMaps, My.Messages.ContentTypeTitle})
                            ' Only the first column-map entry gets the TasklogSpace suffix; the
                            ' suffix is cleared after the first row, so later entries show the
                            ' title alone.
                            Dim strfolderFilterNamestart As String = My.Messages.TasklogSpace
                            For Each xeimportFolderFilter In xelementMapColumnUpdate.ToList()
                                AddRow(dtExcel, New Object() {"", xeimportFolderFilter.Attribute(My.Messages.C_Title).Value & strfolderFilterNamestart})
                                strfolderFilterNamestart = ""
                            Next
                        End If
                        Dim xelementFolderFilterUpdate = From metadataColumnName In xElementTaskPage.Elements Where String.Equals(metadataColumnName.Name.ToString(), My.Messages.ImportFolderFlt)
                        If xelementFolderFilterUpdate.Count > 0 Then
                            AddRow(dtExcel, New Object() {My.Messages.CategoryFolderFilters, My.Messages.MetadataTitle, My.Messages.ValueTitle})
                            ' isAddNotNot is reassigned for every filter and defaults to False
                            ' when IsAddNot is absent, so one filter's setting never carries over
                            ' to the next. True selects the includes wording and False the
                            ' excludes wording.
                            Dim isAddNotNot As Boolean = False
                            For Each xeimportFolderFilter In xelementFolderFilterUpdate.ToList()
                                ' Start EXO-1765
                                If (xeimportFolderFilter.Attribute(My.Messages.IsAddNot) IsNot Nothing) Then
                                    isAddNotNot = Convert.ToBoolean(xeimportFolderFilter.Attribute(My.Messages.IsAddNot).Value)
                                Else
                                    isAddNotNot = False
                                End If
                                ' End EXO-1765
                                AddRow(dtExcel, New Object() {"", xeimportFolderFilter.Attribute(My.Messages.C_Title).Value & (IIf(isAddNotNot, My.Messages.sIncludes, My.Messages.sExcludes)) & xeimportFolderFilter.Attribute(My.Messages.values).Value & My.Messages.Values1, SayYesOrNo(CBool(xeimportFolderFilter.Attribute(My.Messages.IncludeSubFolder).Value))})
                            Next
                        End If
                        AddRow(dtExcel, New Object() {""})
                        count = count + 1
                        ' The percentage is pages done over total pages; with 3 pages the updates
                        ' are CInt(33.33)=33, CInt(66.67)=67 and 100.
                        processStatusUpdater.OnProcessStatusUpdate(My.Messages.ExportTaskPagesStatus, CInt((count / totalCount) * 100))
                        ' Start EXO-1765
                        AddRow(dtExcel, New Object() {"", ""})
                        AddRow(dtExcel, New Object() {"", ""})
                        ' End EXO-1765
                    Next
                End If
            Else
                ' Reached when the process file was missing or failed to load; the table then
                ' holds only the header, any load error and this row.
                AddRow(dtExcel, New Object() {My.Messages.ErrorMessage})
            End If
            processStatusUpdater.OnProcessStatusUpdate(My.Messages.ExportFile, 100)

            ' After the final 100 update, the status display switches to marquee style for the
            ' duration of the write.
            processStatusUpdater.MarqueeStyle = True

            ' The table is written to FileName under the TaskResults name; an exception here is
            ' also caught and logged, leaving no result for the caller to check.
            OpenXmlManager.Write(FileName, My.Messages.TaskResults, dtExcel)

        Catch e As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Messages.MoveTasksExportResult, My.Messages.Errorlog, My.Messages.SaveTaskActivityResultError, e.Message)
        Finally
            'is introduced to remove the data to avoid out of memory issue.
            If dtExcel IsNot Nothing Then
                ' Dispose runs whether or not the write succeeded, releasing the table's rows
                ' after each export.
                dtExcel.Dispose()
                dtExcel = Nothing
            End If
        End Try
    End Sub

End Class
