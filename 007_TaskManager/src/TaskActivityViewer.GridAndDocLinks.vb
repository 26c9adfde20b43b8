' Fills this viewer's result sheets, grids and report links. A result sheet is added to an Excel
' workbook over OLE DB: CreateResultSheet builds the sheet name and a create query from resource
' strings, and CreateSheet runs that query. Grid rows, columns and clears are built on the calling
' thread. Only the final Rows.Add, Rows.Insert, Rows.Clear or Columns.Add is passed through
' Control.Invoke with the typed delegates below, so a worker thread can fill a grid. Navigation
' clicks in the report browser are cancelled and replaced by metadata, mapping, batch, single
' sign-on or validation dialogs. IsLeftButtonUsed is set by the mouse-up handler and read by the
' double-click handler, so a mouse-up must be seen before a double-click can open a link row.
Imports System.Data.OleDb
Imports System.IO
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.DMS
Imports Pelvera.DMS.Controls
Imports Pelvera.Windows.Application.Logging


Partial Public Class TaskActivityViewer
    Inherits Pelvera.DMS.Controls.TaskActivityViewerBase

    ''' <summary>
    ''' Holds whether the last mouse-up on a link grid came from the left button; it stays False
    ''' until a mouse-up is seen, so earlier double-clicks open nothing.
    ''' </summary>
    Private IsLeftButtonUsed As Boolean

#Region "Create Result Sheet"

    ''' <summary>
    ''' Returns the name of the sheet it created, or "" when CreateSheet reports failure. The column
    ''' list depends on TaskType: pre-validation and pre-mapping tasks get the pre-metadata columns,
    ''' and every other task type gets the standard result columns. An exception is logged and not
    ''' rethrown, so the caller gets whatever name had been assigned when it happened.
    ''' </summary>
    Private Function CreateResultSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String

        Try
            ' IIf yields an Object that & turns into text, so sheetNumber 0 gives the bare
            ' ResultSheet name and sheetNumber 3 gives that name followed by "3", which lets
            ' several result sheets coexist in one workbook.
            CreateResultSheet = Resources.ResultSheet & IIf(sheetNumber = 0, "", sheetNumber)

            Dim query As String, success As Boolean

            'Pre Validation Result sheet
            If TaskType = Resources.PreValidation OrElse TaskType = Resources.PreMapping Then
                'Corrected Meta data of Pre Validation
                query = Resources.CreateResultSheetQuery & CreateResultSheet & Resources.CreatePreMetadataResultSheetColumns
            Else
                'Corrected Meta data of Dockit Task
                query = Resources.CreateResultSheetQuery & CreateResultSheet & Resources.CreateResultSheetColumn
            End If

            'Create the Result Sheet sheet in xls file
            success = CreateSheet(xlsConnectionString, query)

            'Return an empty sheet name if problem in Result Sheet creation
            If success = False Then
                ' An empty name is the failure signal for callers, because the error itself was
                ' already logged and shown by CreateSheet.
                CreateResultSheet = ""
            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ProjectName, Resources.ClassName_TaskActivityViewer_CreateResultSheet, ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Opens a fresh OLE DB connection for this one statement and runs the query as a non-query,
    ''' returning True when it succeeds. On any failure it logs the query with the message, shows an
    ''' error box owned by processStatusUpdater.UpdaterUI and returns False. The Finally block
    ''' disposes the command and the connection whether or not the statement succeeded.
    ''' </summary>
    Private Function CreateSheet(ByVal xlsConnectionString As String, ByVal query As String) As Boolean

        Dim xlsConnection As OleDbConnection = Nothing
        Dim xlsCommand As OleDbCommand = Nothing
        CreateSheet = True

        Try
            ' Reports the sheet-creation status at progress 0 before the workbook is touched, so
            ' the message is visible while the connection opens.
            processStatusUpdater.OnProcessStatusUpdate(Resources.ResultSheetCreating, 0)
            xlsConnection = New OleDbConnection(xlsConnectionString)
            xlsConnection.Open()
            xlsCommand = New OleDbCommand()
            xlsCommand.Connection = xlsConnection

            ' Both branches run the same text; the task-type difference has already been built
            ' into the query by CreateResultSheet.
            If TaskType = Resources.PreValidation OrElse TaskType = Resources.PreMapping Then
                xlsCommand.CommandText = query
                xlsCommand.ExecuteNonQuery()
            Else
                xlsCommand.CommandText = query
                xlsCommand.ExecuteNonQuery()
            End If
            CreateSheet = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ProjectName, Resources.ClassName_TaskActivityViewer_CreateSheet, query, ex.Message)
            MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, Resources.MessageBox_TaskActivityViewer_CreateSheet_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            CreateSheet = False
        Finally
            If xlsCommand IsNot Nothing Then
                xlsCommand.Dispose()
                xlsCommand = Nothing
            End If

            If xlsConnection IsNot Nothing Then
                ' The connection may still be closed here if Open threw, so Close is only called
                ' on an opened connection before it is disposed.
                If xlsConnection.State <> ConnectionState.Closed Then
                    xlsConnection.Close()
                End If

                xlsConnection.Dispose()
                xlsConnection = Nothing
            End If
        End Try
    End Function

#End Region 'Create Result Sheet

#Region "Adding Rows in Gridview"

    ''' <summary>
    ''' These delegate types match the signatures of Rows.Clear, Rows.Add(row), Rows.Insert(index,
    ''' row) and Columns.Add(column), so those grid methods can be handed to Control.Invoke and run
    ''' on the grid's owning thread; Invoke returns the Integer results of the Add calls.
    ''' </summary>
    Private Delegate Sub ClearGridCallBack()
    Private Delegate Sub GridViewMethodCallBack(ByVal contentGridView As DataGridView)
    Private Delegate Sub GeneralMethodCallBack()
    Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
    Private Delegate Sub InsertGridViewRowCallBack(ByVal rowIndex As Integer, ByVal row As DataGridViewRow)
    Private Delegate Function AddGridViewColumnCallBack(ByVal column As System.Windows.Forms.DataGridViewColumn) As Integer

    ''' <summary>
    ''' Values are mapped by position onto the table's columns through ItemArray, so they must not
    ''' outnumber the columns; trailing columns without a value keep their defaults.
    ''' </summary>
    Private Sub AddRow(ByVal table As DataTable, ByVal values() As Object)
        Dim dataRow As DataRow = table.NewRow()

        dataRow.ItemArray = values
        table.Rows.Add(dataRow)
    End Sub

    ''' <summary>
    ''' CreateCells builds one cell per grid column in column order and fills them from values by
    ''' position. The row is styled while still detached: optional bold font, a row alignment, and a
    ''' separate alignment for the first cell. If the grid has a doclink column, that cell is
    ''' centred and the column width is reset to 30 on every call. If the grid has a download column
    ''' and tag is non-empty, tag becomes that cell's tooltip. Only the final add is marshalled.
    ''' </summary>
    Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values() As Object, Optional ByVal boldFont As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal cellAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal tag As String = "")
        Dim newRow As New DataGridViewRow()

        newRow.CreateCells(contentGridView, values)
        If boldFont Then
            newRow.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        newRow.DefaultCellStyle.Alignment = alignment
        ' The first cell always gets cellAlignment, so the grid must have at least one column.
        newRow.Cells(0).Style.Alignment = cellAlignment

        'if datagridview has a doclink column,
        'center the content of column
        If contentGridView.Columns.Contains(Resources.Doclink) Then
            Dim doclinkColumnIndex = contentGridView.Columns.Item(Resources.Doclink).Index

            newRow.Cells.Item(doclinkColumnIndex).Style.Alignment = DataGridViewContentAlignment.TopCenter
            contentGridView.Columns.Item(Resources.Doclink).Width = 30

        End If

        If contentGridView.Columns.Contains(Resources.Download) AndAlso Not String.IsNullOrEmpty(tag) Then
            Dim downloadColumnIndex = contentGridView.Columns.Item(Resources.Download).Index

            'assign the tooltip for the download column
            newRow.Cells.Item(downloadColumnIndex).ToolTipText = tag
            newRow.Cells.Item(downloadColumnIndex).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        End If

        'adding rows to GridView
        contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {newRow})

    End Sub

    ''' <summary>
    ''' Builds a plain top-left row and stores linkColumnIndex in the row's Tag, so handlers can
    ''' tell from the row alone which column, if any, is its link. When open is True the third cell
    ''' is drawn underlined and blue to look like a hyperlink, so link grids need at least three
    ''' columns.
    ''' </summary>
    Private Sub AddLinkRow(ByVal contentGridView As DataGridView, ByVal values() As Object, ByVal open As Boolean, ByVal linkColumnIndex As Integer)
        Dim newRow As New DataGridViewRow()

        newRow.CreateCells(contentGridView, values)
        newRow.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        'adding tag value(-1 or anyvalue 0 or above) for link column(ex: Type column), 
        'to know which column is link - viewing/ Downloading content to process link open 
        newRow.Tag = linkColumnIndex

        If open Then
            newRow.Cells(2).Style.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Underline)
            newRow.Cells(2).Style.ForeColor = Color.Blue
        End If

        'adding rows to GridView
        contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {newRow})
    End Sub

    ''' <summary>
    ''' Inserts at rowIndex when that position is inside the grid and appends otherwise. With 3
    ''' existing rows, rowIndex 1 inserts before the second row, while rowIndex 3 or 5 appends at
    ''' the end. A negative index still goes to Rows.Insert, which rejects it. The row count is read
    ''' on the calling thread before the call is marshalled.
    ''' </summary>
    Private Sub InsertRow(ByVal contentGridView As DataGridView, ByVal values() As Object, Optional ByVal rowIndex As Integer = 0, Optional ByVal boldFont As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
        Dim newRow As New DataGridViewRow()

        newRow.CreateCells(contentGridView, values)
        If boldFont Then
            newRow.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        newRow.DefaultCellStyle.Alignment = alignment

        'adding rows to GridView
        If rowIndex < contentGridView.Rows.Count Then
            contentGridView.Invoke(New InsertGridViewRowCallBack(AddressOf contentGridView.Rows.Insert), New Object() {rowIndex, newRow})
        Else
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {newRow})
        End If
    End Sub

    ''' <summary>
    ''' Clearing goes through Invoke like the other row changes, so it runs on the grid's thread
    ''' even when called from a worker.
    ''' </summary>
    Private Sub ClearRows(ByVal contentGridView As DataGridView)
        contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
    End Sub
    ''' <summary>
    ''' Switching to Fill and straight back to None stretches the columns to the grid's width once
    ''' and then leaves those widths fixed and user-adjustable, before the shared
    ''' GridView.ResizeGridView routine makes its own pass.
    ''' </summary>
    Private Sub ResizeGridView(ByVal contentGridView As DataGridView)
        contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        Pelvera.DMS.GridView.ResizeGridView(contentGridView)
    End Sub
    ''' <summary>
    ''' For image columns the type argument is not used. The column is fixed at 70 pixels, cannot be
    ''' resized and treats its values as icons. NullValue is Nothing, so empty cells draw nothing
    ''' instead of the image column's default placeholder. Text columns get their ValueType after
    ''' being added, through the index that Columns.Add returns.
    ''' </summary>
    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As Type, Optional ByVal isImagecolumn As Boolean = False)
        If isImagecolumn Then
            Dim column As New DataGridViewImageColumn()

            column.Name = name
            column.HeaderText = caption
            column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            column.Width = 70
            column.ValuesAreIcons = True
            column.DefaultCellStyle.NullValue = Nothing
            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            column.Resizable = DataGridViewTriState.False

            contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {column})
        Else
            Dim column As New DataGridViewTextBoxColumn()

            column.Name = name
            column.DefaultCellStyle.NullValue = Nothing
            column.HeaderText = caption
            ' Invoke returns the Object result of Columns.Add, which is the new column's index and
            ' is converted back to Integer here.
            Dim index As Integer = CInt(contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {column}))
            contentGridView.Columns(index).ValueType = type
        End If
    End Sub

#End Region

#Region "DocLink Click"

    ''' <summary>
    ''' Handles clicks on links in the task details report page by comparing the target path with
    ''' resource page names. Each match cancels the navigation, so the browser stays on the report
    ''' and a dialog opens instead. Content, mapping and category reports each accept two page
    ''' names, one for the first page of a multipage report and one for later pages. Paths that
    ''' match none of the five cases navigate normally. Exceptions are logged.
    ''' </summary>
    Private Sub TaskDetailsBrowser_Navigating(ByVal sender As Object, ByVal e As Windows.Forms.WebBrowserNavigatingEventArgs)
        Dim tasksettings As TaskSettings = Nothing

        Try
            ' Or evaluates both comparisons, which is harmless here because neither has side
            ' effects.
            If e.Url.AbsolutePath = Resources.ContentReportPageNameInFirstMultipage Or e.Url.AbsolutePath = Resources.ContentReportPageNameInNotFirstMultipage Then
                e.Cancel = True

                'If the user has not mapped the metadata properties which is available in doclink, 
                'then we should show an information the metadata properties for this document.
                Dim csvPath As String = String.Empty

                'open Content dialog
                Dim contentForm As New Dialogs.ShowMetadataForm(False)

                'hide the Calculation tab
                contentForm.ShowComputation = False

                ' Content settings are read from the settings file in this viewer's activity log
                ' folder, whereas the other branches load TaskSettings from the shared tasks
                ' folder.
                tasksettings = New TaskSettings(Me.TaskName, Me.TaskType, Me.ActivityLogPath & Resources.SettingsFileName)

                tasksettings.IsPagewiseWork = True

                ' Tasks created by reimport keep their content in a separate reimport CSV, so that
                ' file is shown instead of the normal task CSV.
                If tasksettings.CreatedThroughReimportFeature = True Then
                    csvPath = tasksettings.TaskSettingsReimportCSVFile
                Else
                    csvPath = tasksettings.TaskSettingsCSVFile
                End If


                ' When the file is missing, only a message naming the expected path is shown and
                ' no dialog opens.
                If File.Exists(csvPath) Then
                    Try
                        'this variable is used in the dialog to enable reupdate button 
                        'and view metadata properties. 
                        tasksettings.ContentFileName = csvPath
                        ' The content file name must be set before the table is validated, and the
                        ' validation must run before TotalSourceCount is read for the record
                        ' count.
                        tasksettings.IsValidContentTable()

                        contentForm.PagewiseReader = tasksettings
                        contentForm.RecordCount = tasksettings.TotalSourceCount

                        'disable the bar charts and checkboxes which are availaible in top right corner. 
                        contentForm.PrepareRecordCountByItself = True

                        'viewmetadataCount should be True to avoid the top right checkboxes.
                        contentForm.ItemsToImportMode = True
                        ' The dialog is modal, owned by the settings view's parent form, and is
                        ' disposed in Finally whether it closed normally or threw.
                        contentForm.ShowDialog(Me._settingsActivityView.View.ParentForm)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, Resources.MetadataCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Finally
                        contentForm.Dispose()
                    End Try
                Else
                    MessageBox.Show(String.Format(Resources.InformationExists, csvPath), Resources.MetadataCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            ElseIf e.Url.AbsolutePath = Resources.MappingReportPageNameInFirstMultipage Or e.Url.AbsolutePath = Resources.MappingReportPageNameInNotFirstMultipage Then
                e.Cancel = True

                'open Content dialog
                Dim contentForm As New Dialogs.ShowMetadataForm(True)

                'hide the calculation tab
                contentForm.ShowComputation = False

                ' The True argument is the only difference from the content dialog's construction;
                ' the data comes from the mapping metadata file and sheet recorded in the task
                ' settings.
                tasksettings = New TaskSettings(Me.TaskName, Me.TaskType, Pelvera.DMS.TaskManager.TasksFolderPath)

                tasksettings.IsPagewiseWork = True

                If File.Exists(tasksettings.MappingMetadata.MetadataFile) Then
                    Try
                        ' The mapping template instance is created before the metadata file and
                        ' sheet are assigned and validated; TotalMeatadataCount is read only after
                        ' IsValidMetadataTable has run.
                        MappingSettings.CreateInstance(tasksettings.MappingMetadata.TemplateName, False)
                        tasksettings.MetadataFileName = tasksettings.MappingMetadata.MetadataFile
                        tasksettings.MetadataSheetName = tasksettings.MappingMetadata.MetadataSheet
                        tasksettings.IsValidMetadataTable()

                        contentForm.RecordCount = tasksettings.TotalMeatadataCount
                        contentForm.PagewiseReader = tasksettings

                        'disable the bar charts and checkboxes which are availaible in top right corner. 
                        contentForm.PrepareRecordCountByItself = True

                        contentForm.ShowDialog(Me._settingsActivityView.View.ParentForm)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, Resources.MappingCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Finally
                        contentForm.Dispose()
                    End Try
                Else
                    MessageBox.Show(String.Format(Resources.InformationExists, tasksettings.MappingMetadata.MetadataFile), Resources.MappingCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            ElseIf e.Url.AbsolutePath = Resources.CategoryReportPageNameInFirstMultipage Or e.Url.AbsolutePath = Resources.CategoryReportPageNameInNotFirstMultipage Then
                e.Cancel = True

                'open content dialog
                Dim contentform As New Dialogs.ShowMetadataForm(False)

                'hide calculation tab
                contentform.ShowComputation = False

                tasksettings = New TaskSettings(Me.TaskName, Me.TaskType, Pelvera.DMS.TaskManager.TasksFolderPath)

                tasksettings.IsPagewiseWork = True
                ' The dialog receives the settings object before the batch file check, so it holds
                ' them even if the file turns out to be missing.
                contentform.m_tasksettings = tasksettings
                'no need check "TaskActivityViewer.CategoryReportPageNameInFirstMultipage" 
                'because it assigns to 'ContentFileName' property
                If File.Exists(tasksettings.BatchFile.BatchFileName) Then

                    Try
                        tasksettings.ContentFileName = tasksettings.BatchFile.BatchFileName
                        tasksettings.ContentSheetName = tasksettings.BatchFile.BatchSheetName
                        tasksettings.IsValidContentTable()

                        contentform.PagewiseReader = tasksettings
                        contentform.RecordCount = tasksettings.TotalSourceCount

                        'disable the bar charts and checkboxes which are availaible in top right corner. 
                        contentform.PrepareRecordCountByItself = True

                        contentform.ShowDialog(Me._settingsActivityView.View.ParentForm)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, Resources.BatchDetailsCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Finally
                        contentform.Dispose()
                    End Try
                Else
                    MessageBox.Show(String.Format(Resources.InformationExists, tasksettings.BatchFile.BatchFileName), Resources.BatchDetailsCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                'Event raised when click the WebSSO link
            ElseIf e.Url.AbsolutePath = Resources.WebSingleSignOnURL Then
                ' The single sign-on assistant is launched first, then the dashboard dialog is
                ' shown modally and disposed by the Using block.
                e.Cancel = True
                Dialogs.WebSsoDashboardDialog.LaunchAssistant()
                Using websso As New Dialogs.WebSsoDashboardDialog(String.Empty)
                    websso.ShowDialog()
                End Using

            ElseIf e.Url.AbsolutePath = Resources.ValidationSummary Then

                ' The summary opens only when ValidationLastRun has text; otherwise the click does
                ' nothing, since navigation is already cancelled.
                e.Cancel = True

                'to remember content file - which we send from dockit for batch validation content file - metadata file 
                Dim fileName As String = ""

                tasksettings = New TaskSettings(Me.TaskName, Me.TaskType, Pelvera.DMS.TaskManager.TasksFolderPath)

                Dim prevalidaterun As String = tasksettings.ValidationLastRun

                'if lastrun has value only we open the dialog
                'lastrun has value - only if validation done . if not - doccount is null - cell empty
                If Not String.IsNullOrEmpty(prevalidaterun) Then
                    Dim prevalidate As New Dialogs.PrevalidationViewer
                    prevalidate.TaskName = tasksettings.TaskName
                    prevalidate.TaskType = tasksettings.TaskType

                    ' The content source depends on task type. Pre-metadata tasks use the batch
                    ' file and sheet, pre-validation and pre-mapping tasks use the mapping
                    ' metadata file and sheet, and all other tasks use the task CSV, or the
                    ' reimport CSV for reimported tasks. A missing file leaves ContentFileName as
                    ' loaded from the settings.
                    If tasksettings.TaskType = Resources.PreMetadataValidation OrElse tasksettings.TaskType = Resources.PreMetadata Then
                        If File.Exists(tasksettings.BatchFile.BatchFileName) Then
                            tasksettings.ContentFileName = tasksettings.BatchFile.BatchFileName
                            tasksettings.ContentSheetName = tasksettings.BatchFile.BatchSheetName
                        End If

                    ElseIf tasksettings.TaskType = Resources.PreValidation OrElse tasksettings.TaskType = Resources.PreMapping Then
                        If File.Exists(tasksettings.MappingMetadata.MetadataFile) Then
                            tasksettings.ContentFileName = tasksettings.MappingMetadata.MetadataFile
                            tasksettings.ContentSheetName = tasksettings.MappingMetadata.MetadataSheet
                        End If
                    Else
                        'we assign this content file to the Metadatafile name - it trick for dialog to unhide validateMeta and ApplyMeta button
                        If tasksettings.CreatedThroughReimportFeature Then

                            fileName = tasksettings.TaskSettingsReimportCSVFile
                            If File.Exists(fileName) Then
                                tasksettings.ContentFileName = fileName
                            End If
                        Else
                            fileName = tasksettings.TaskSettingsCSVFile
                            If File.Exists(fileName) Then
                                tasksettings.ContentFileName = fileName
                            End If
                        End If
                    End If

                    ' Validation runs on whichever content file was chosen above, before the
                    ' settings are handed to the viewer as its page-wise reader.
                    tasksettings.IsValidContentTable()

                    tasksettings.IsPagewiseWork = True

                    prevalidate.PagewiseReader = tasksettings

                    'always dont open grid ezxcept open the count for itemstoimportmode
                    prevalidate.ItemsToImportMode = True

                    ' Validation results are read from a folder built from the resource format
                    ' with the tasks folder and the task name.
                    prevalidate.ActivityLogPath = String.Format(Resources.ValidationResultRelativeFolder, Pelvera.DMS.TaskManager.TasksFolderPath, Me.TaskName)
                    Dim lastRunTime As DateTime = DateTime.Now
                    ' TryParse overwrites lastRunTime on failure too, with DateTime.MinValue, so
                    ' Now is set again when the last-run text does not parse.
                    If Not DateTime.TryParse(prevalidaterun, lastRunTime) Then
                        lastRunTime = DateTime.Now
                    End If
                    prevalidate.lastRun = lastRunTime

                    ' Shown without an owner window and disposed right after it closes.
                    prevalidate.ShowDialog()
                    prevalidate.Dispose()

                End If

            End If

        Catch ex As Exception

            ' Any failure in the branches above is logged only; the navigation may already have
            ' been cancelled by then.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ProjectName, Resources.ClassName_TaskActivityViewer, ex.Message)
        Finally
            tasksettings = Nothing
        End Try

    End Sub

#End Region 'DocLink Click

#Region "Doclink in Gridview"

    ''' <summary>
    ''' Only a double-click whose last mouse-up was the left button opens the row's file, so
    ''' right-button double-clicks are ignored.
    ''' </summary>
    Private Sub GridView_LinkRow_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        If IsLeftButtonUsed Then
            LoadLinkRowFile(DirectCast(sender, DataGridView))
        End If
    End Sub

    Private Sub GridView_LinkRow_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Plain Enter opens the current link row's file, the keyboard counterpart of a
        ' double-click; Handled stops the grid from processing the key further. Enter with Alt,
        ' Ctrl or Shift is left to the grid.
        If e.KeyCode = Keys.Enter And Not e.Alt And Not e.Control And Not e.Shift Then
            LoadLinkRowFile(DirectCast(sender, DataGridView))
            e.Handled = True
        End If
    End Sub

    Private Sub GridView_LinkRow_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Every mouse-up overwrites the flag, so it always reflects the most recent button
        ' released over the grid.
        IsLeftButtonUsed = (e.Button = Windows.Forms.MouseButtons.Left)
    End Sub

    ''' <summary>
    ''' While cells are formatted, each cell holding an Icon gets its tooltip from its own Tag, so
    ''' icon cells can explain themselves. CStr turns a Nothing tag into an empty tooltip; cells
    ''' with other values keep their tooltips.
    ''' </summary>
    Private Sub GridView_Icon_ToolTip(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
        Dim contentGridView As DataGridView = DirectCast(sender, DataGridView)

        If e.Value IsNot Nothing AndAlso e.Value.GetType() = GetType(Icon) Then

            contentGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = CStr(contentGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag)
        End If
    End Sub
#End Region

#Region "Other methods"

    ''' <summary>
    ''' Scales any bitmap to the system small-icon size with bicubic interpolation. The result is an
    ''' Icon made from an HICON created from the scaled bitmap before that bitmap is disposed. For
    ''' example, a 32x32 source on a system whose small icon size is 16x16 is drawn into a 16x16
    ''' target.
    ''' </summary>
    Private Function ResizeIcon(ByVal bitmapSource As Bitmap) As Icon
        Dim iconSize As Size = SystemInformation.SmallIconSize
        Using target As New Bitmap(iconSize.Width, iconSize.Height)
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(target)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(bitmapSource, New Rectangle(Point.Empty, iconSize))
            End Using
            Return Icon.FromHandle(target.GetHicon)
        End Using
    End Function
    ''' <summary>
    ''' Builds the same small-icon-sized Icon from the system Information icon, which is turned into
    ''' a temporary bitmap, drawn scaled and then disposed.
    ''' </summary>
    Private Function ResizeIcon() As Icon
        Dim iconSize As Size = SystemInformation.SmallIconSize
        Using target As New Bitmap(iconSize.Width, iconSize.Height)
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(target)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                Using infoBitmap As Bitmap = System.Drawing.SystemIcons.Information.ToBitmap()
                    g.DrawImage(infoBitmap, New Rectangle(Point.Empty, iconSize))
                End Using
            End Using
            Return Icon.FromHandle(target.GetHicon)
        End Using
    End Function
#End Region

End Class
