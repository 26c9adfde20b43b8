' Shows a tabular data source one page of 1000 records at a time in a grid, and can add up the
' on-disk size of the paths listed in a batch table. Paging and size summing both run through
' processStatusUpdater: a button or the Shown event calls StartProcess with a process name, and
' the ProcessStart handler switches on that name. Page loads read through PagewiseReader, or
' through FileInfoFetcher for external metadata files, copy rows into MetadataDataGridView, then
' refresh the navigation buttons. The shared fields _recordIndex, _recordCount and _stopLoading
' carry paging position, total count and cancellation between these calls.
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.Importing.Model.IO
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace Dialogs
Partial Public Class ShowMetadataForm

    ''' <summary>
    ''' The callback delegates wrap grid and form members so they can be passed to Invoke when the
    ''' grid is touched from the thread that handles ProcessStart.
    ''' </summary>
    Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
    Private Delegate Function AddGridViewColumnCallBack(ByVal columnName As String, ByVal caption As String) As Integer
    Private Delegate Sub ClearGridCallBack()
    Private Delegate Sub GeneralMethodCallBack()
    Private m_DataTable As DataTable
    ''' <summary>
    ''' Page size used for reading, for stepping _recordIndex and for the navigation range text.
    ''' </summary>
    Private Const PAGE_RECORD_COUNT As Integer = 1000
    ''' <summary>
    ''' Metadata mode hides the recalculate button and both size labels; the two-argument
    ''' constructor does not hide them.
    ''' </summary>
    Public Sub New(ByVal ismetadatafile As Boolean)
        Me.InitializeComponent()
        _ismetadatafile = ismetadatafile
        Me.Text = "Content View"
        If _ismetadatafile Then
            ButtonRecalculate.Visible = False
            lbTotal.Visible = False
            TotalSizeToMigrateLabel.Visible = False
        End If
    End Sub
    Private _ismetadatafile As Boolean = False
    Private _isExternalFile As Boolean = False
    Private _reader As IReadPage
    Private _tasksettings As TaskSettings
    Public Property m_tasksettings As TaskSettings
        Get
            Return _tasksettings
        End Get
        Set(ByVal value As TaskSettings)
            _tasksettings = value
        End Set
    End Property
    Public Property PagewiseReader() As IReadPage
        Get
            Return _reader
        End Get
        Set(ByVal value As IReadPage)
            _reader = value
        End Set
    End Property
    Private _showComputation As Boolean = True
    ''' <summary>
    ''' Setting this shows or hides the recalculate button and both size labels together, overriding
    ''' what the constructor chose.
    ''' </summary>
    Public Property ShowComputation() As Boolean
        Get
            Return _showComputation
        End Get
        Set(ByVal value As Boolean)
            _showComputation = value
            If _showComputation Then
                Me.ButtonRecalculate.Visible = True
                Me.lbTotal.Visible = True
                Me.TotalSizeToMigrateLabel.Visible = True
            Else
                Me.ButtonRecalculate.Visible = False
                Me.lbTotal.Visible = False
                Me.TotalSizeToMigrateLabel.Visible = False
            End If
        End Set
    End Property
    Private Sub ShowMetadataForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub
    Public Sub New(ByVal ismetadatafile As Boolean, ByVal isExternalFile As Boolean)
        Me.InitializeComponent()
        _ismetadatafile = ismetadatafile
        _isExternalFile = isExternalFile
        Me.Text = "Content View"
    End Sub

    Private _prepareRecordCountByItself As Boolean = False
    ''' <summary>
    ''' In the code shown, this flag only adds a "Counting records..." status message at the start
    ''' of each page load.
    ''' </summary>
    Public Property PrepareRecordCountByItself() As Boolean
        Get
            Return _prepareRecordCountByItself
        End Get
        Set(ByVal value As Boolean)
            _prepareRecordCountByItself = value
        End Set
    End Property
    Private _recordCount As Double = 0
    ''' <summary>
    ''' Total record count used for paging and for the size label; setting it clears
    ''' PrepareRecordCountByItself. Page loads never update it, so it stays 0 unless a caller sets
    ''' it.
    ''' </summary>
    Public Property RecordCount() As Double
        Get
            Return _recordCount
        End Get
        Set(ByVal value As Double)
            PrepareRecordCountByItself = False
            _recordCount = value
        End Set
    End Property
    Private _recordIndex As Integer = 0
    Private _columnCount As Integer = 0
    ''' <summary>
    ''' Assigning a table resets paging to the first record and caches its column count, so a
    ''' Nothing value throws here. Each page load replaces m_DataTable with the table just read.
    ''' </summary>
    Public Property DataTable() As DataTable
        Get
            Return m_DataTable
        End Get
        Set(ByVal value As DataTable)
            m_DataTable = value
            _recordIndex = 0
            _columnCount = m_DataTable.Columns.Count
        End Set
    End Property
    Private _itemsToImportMode As Boolean = False
    Public Property ItemsToImportMode() As Boolean
        Get
            Return _itemsToImportMode
        End Get
        Set(ByVal value As Boolean)
            _itemsToImportMode = value
        End Set
    End Property
    Private _taskName As String = String.Empty
    Public Property TaskName() As String
        Get
            Return _taskName
        End Get
        Set(ByVal value As String)
            _taskName = value
        End Set
    End Property
    ''' <summary>
    ''' ProcessStart and ProcessCancel from this updater drive all loading and size summing; a
    ''' cancel only raises _stopLoading.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.Sldb)
    Private _totalRecorCount As Long = 0
    Private Sub ShowMetadataForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' Title falls back to a generic name when no task name is set; items-to-import mode
            ' replaces it further down.
            If String.IsNullOrEmpty(TaskName) Then
                If _ismetadatafile Then
                    Me.Text = "Metadata View  "
                Else
                    Me.Text = "Content View  "
                End If
            Else
                If _ismetadatafile Then
                    Me.Text = "Metadata for the batch  - " & TaskName
                Else
                    Me.Text = "Content for the task  - " & TaskName
                End If
            End If
            ' Metadata mode reads file and sheet names from the metadata side of the reader;
            ' otherwise from the content side. An empty sheet name is shown as "None".
            If _ismetadatafile Then
                Me.MetadataPanel.Visible = True
                Me.FileNameLabel.Location = New Point(128, 8)
                Me.FileNameLabel.Text = Me.PagewiseReader.MetadataFileName
                Me.SheetNameLabel.Location = New Point(130, 29)
                Me.SheetNameLabel.Text = IIf(String.IsNullOrEmpty(Me.PagewiseReader.MetadataSheetName), "None", Me.PagewiseReader.MetadataSheetName)
            Else
                Me.MetadataPanel.Visible = False
                Me.FileNameLabel.Location = New Point(113, 8)
                Me.FileNameLabel.Text = Me.PagewiseReader.ContentFileName
                Me.SheetNameLabel.Location = New Point(110, 29)
                Me.SheetNameLabel.Text = IIf(String.IsNullOrEmpty(Me.PagewiseReader.ContentSheetName), "None", Me.PagewiseReader.ContentSheetName)
            End If
            ' Placed after the title logic so this title wins over the metadata or content title.
            If _itemsToImportMode Then
                Me.Text = "Items To Import"
                Me.BatchPage.Visible = False
            End If
            Me.Refresh()
            ' The first page is loaded through the updater with the "LoadPage" name, which resets
            ' _recordIndex to 0.
            processStatusUpdater.StartProcess(Me, "LoadPage", Nothing)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ShowMetadataForm", "ShowMetadataForm_Shown", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Cancellation flag shared by page loading and size summing; each run clears it before work
    ''' starts, and each row loop checks it.
    ''' </summary>
    Private _stopLoading As Boolean = False
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        _stopLoading = True
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Filled by GetAvailableExplorerValues but not read afterwards; only contentSize feeds the
        ' total.
        Dim files As Integer
        Dim folders As Integer
        Select Case e.ProcessName
            Case "LoadPage", "PreviousPage", "NextPage"
                Dim rowIndex As Integer = 0
                Dim rowCount As Double = PAGE_RECORD_COUNT
                Try
                    processStatusUpdater.MarqueeStyle = True
                    ' The grid update is suspended while the page is prepared; the IntPtr.Zero
                    ' call below releases it before rows are added, and again in Finally so it
                    ' runs even when loading throws.
                    Pelvera.DMS.GridView.BeginUpdate(MetadataDataGridView)
                    If PrepareRecordCountByItself Then
                        processStatusUpdater.OnProcessStatusUpdate("Counting records...", 0)
                    End If
                    processStatusUpdater.CanCancel = True
                    _stopLoading = False
                    ' Rows from the previous page are cleared first. The columns stay, so every
                    ' page must have the same column layout as the first one read.
                    ClearRows(MetadataDataGridView)
                    ' Next steps forward one page; an index past the total is pulled back one page
                    ' from the end, then floored at 0. Example: total 500, index 0 gives 1000,
                    ' then -500, then 0. Previous steps back and floors at 0; any other name
                    ' starts at 0.
                    If e.ProcessName = "NextPage" Then
                        _recordIndex += PAGE_RECORD_COUNT
                        If _recordIndex > _recordCount Then
                            _recordIndex = CInt(_recordCount - PAGE_RECORD_COUNT)
                        End If
                        If _recordIndex < 0 Then
                            _recordIndex = 0
                        End If
                    ElseIf e.ProcessName = "PreviousPage" Then
                        _recordIndex -= PAGE_RECORD_COUNT
                        If _recordIndex < 0 Then
                            _recordIndex = 0
                        End If
                    Else
                        _recordIndex = 0
                    End If
                    ' External metadata files are read through FileInfoFetcher instead of
                    ' PagewiseReader; both paths leave the page in m_DataTable.
                    If _ismetadatafile Then
                        If _isExternalFile Then
                            Pelvera.DMS.FileInfoFetcher.ReadMetadataFileAsPage(_recordIndex, PAGE_RECORD_COUNT)
                            m_DataTable = Pelvera.DMS.FileInfoFetcher.ExtractedMetadataTable()
                        Else
                            PagewiseReader.ReadMetadataFileAsPage(_recordIndex, PAGE_RECORD_COUNT)
                            m_DataTable = PagewiseReader.MetadataTable
                        End If
                    Else
                        PagewiseReader.ReadAsPage(_recordIndex, PAGE_RECORD_COUNT)
                        m_DataTable = PagewiseReader.ContentTable
                    End If
                    _columnCount = m_DataTable.Columns.Count
                    rowCount = m_DataTable.Rows.Count
                    ' Headers are built only when the grid has none, on the first page, and later
                    ' pages reuse them. In items-to-import mode the filter is meant to skip the
                    ' ItemStatus column and hidden columns.
                    If MetadataDataGridView.ColumnCount = 0 Then
                        For Each column As DataColumn In m_DataTable.Columns
                            If Not ItemsToImportMode OrElse column.ColumnName <> "ItemStatus" And Not (column.ColumnMapping = MappingType.Hidden) Then
                                AddColumn(MetadataDataGridView, column.ColumnName, column.Caption)
                            End If
                        Next
                    End If
                    ' Resizing sets AutoSizeColumnsMode to None, which the form's Resize handler
                    ' later turns back into Fill.
                    MetadataDataGridView.Invoke(New GeneralMethodCallBack(AddressOf ResizeGridview))
                    Pelvera.DMS.GridView.LockWindowUpdate(IntPtr.Zero)
                    MetadataDataGridView.Refresh()
                    processStatusUpdater.MarqueeStyle = False
                    processStatusUpdater.UpdaterUI.Refresh()
                    ' Rows are copied one at a time, checking _stopLoading before each, so a
                    ' cancel leaves a partly filled page.
                    For rowIndex = 1 To CInt(rowCount)
                        If _stopLoading Then
                            Exit For
                        End If
                        Dim row As DataRow = m_DataTable.Rows(rowIndex - 1)
                        ' The array is sized for all columns, and values are taken from the same
                        ' columns the headers were built from. Skipped columns leave the trailing
                        ' slots as Nothing.
                        Dim values(_columnCount - 1) As Object
                        Dim valueIndex As Integer = 0
                        ' Uses the same column filter as the header loop so values stay aligned
                        ' with the header positions.
                        For columnIndex As Integer = 0 To _columnCount - 1
                            If Not ItemsToImportMode OrElse m_DataTable.Columns(columnIndex).ColumnName <> "ItemStatus" And Not (m_DataTable.Columns(columnIndex).ColumnMapping = MappingType.Hidden) Then
                                values(valueIndex) = row(columnIndex)
                                valueIndex += 1
                            End If
                        Next
                        AddRow(MetadataDataGridView, values)
                        values = Nothing
                        values = Nothing
                        ' Percent is the share of rows copied so far; row 250 of 1000 reports 25.
                        processStatusUpdater.OnProcessStatusUpdate("Loading records...", CInt(rowIndex / rowCount * 100))
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("MetadataView", "processStatusUpdater_ProcessStart", ex.Message)
                Finally
                    Pelvera.DMS.GridView.LockWindowUpdate(IntPtr.Zero)
                    processStatusUpdater.OnProcessStatusUpdate("Loading records...", 100)
                    ' Runs on success, failure or cancel, so the buttons and range text always
                    ' match the final _recordIndex.
                    Me.Invoke(New GeneralMethodCallBack(AddressOf EnableNavigationButtons))
                End Try
            Case "CalculateTotalSize"
                ' Size summing reads the batch table for the reader's content file and sheet.
                ' Without task settings it walks an empty table and does nothing.
                processStatusUpdater.MarqueeStyle = False
                Dim processedCount As Integer = 0
                processStatusUpdater.OnProcessStatusUpdate("Calculating size...")
                processStatusUpdater.CanCancel = False
                Dim contentFileName As String = ""
                Dim contentSheetName As String = ""
                contentFileName = PagewiseReader.ContentFileName
                contentSheetName = PagewiseReader.ContentSheetName
                Dim batchTable As New DataTable()
                If m_tasksettings IsNot Nothing Then
                    batchTable = m_tasksettings.LoadBatchTable(contentFileName, contentSheetName)
                End If
                Dim totalCount As Double = batchTable.Rows.Count
                _stopLoading = False
                processStatusUpdater.CanCancel = True
                Dim totalSize As Long = 0
                For Each batchRow As DataRow In batchTable.Rows
                    Try
                        ' Each row is checked for a cancel request before work starts. Exit For
                        ' still runs Finally, so the label and progress update once more.
                        If Not processStatusUpdater.IsCancelRequested And Not _stopLoading Then
                            Dim contentSize As Long = 0
                            Dim originalSourcePath As String = ""
                            Dim sourcePath As String = ""
                            sourcePath = batchRow("SourcePath").ToString()
                            Dim traversal As String = "AllFilesAndFolders"
                            ' A path to an existing file adds its length. Otherwise a trailing
                            ' pattern is stripped by FolderTraversal, and the remaining folder is
                            ' measured with the matching traversal mode.
                            If File.Exists(sourcePath) Then
                                contentSize = File.GetFileLength(sourcePath)
                            Else
                                traversal = FolderTraversal(sourcePath, originalSourcePath)
                                If Directory.Exists(originalSourcePath) Then
                                    GetAvailableExplorerValues(originalSourcePath, traversal, files, folders, contentSize)
                                End If
                            End If
                            totalSize += contentSize
                        Else
                            Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ShowMetadataForm", "CalculateTotalSize", ex.Message)
                    Finally
                        ' Label and progress update after every row, including rows that threw, so
                        ' the total shown grows as rows finish.
                        CalculateAndDisplay(totalSize)
                        processedCount += 1
                        processStatusUpdater.OnProcessStatusUpdate("Calculating size...", CInt(processedCount / totalCount * 100))
                    End Try
                Next
                ' The updater is put back in marquee mode once summing ends.
                processStatusUpdater.MarqueeStyle = True
        End Select
    End Sub

    ''' <summary>
    ''' Counts files and folders and totals file size under a folder for one traversal mode.
    ''' contentSize is passed to GetFiles for the file-listing modes, and that call is the only
    ''' place it can be set for those modes. FoldersOnly and unknown modes give size 0, and any
    ''' exception resets all three outputs to 0.
    ''' </summary>
    Private Sub GetAvailableExplorerValues(ByVal sourcePath As String, ByVal folderTraversal As String, ByRef files As Integer, ByRef folders As Integer, ByRef contentSize As Long)
        Try
            files = 0
            folders = 0
            contentSize = 0
            Select Case folderTraversal
                Case "AllFilesAndFolders"
                    files = File.GetFiles(sourcePath, System.IO.SearchOption.AllDirectories, contentSize).Count
                    folders = Directory.GetFolders(sourcePath, System.IO.SearchOption.AllDirectories).Count
                Case "SingleFile"
                    contentSize = File.GetFileLength(sourcePath)
                    files = 1
                    folders = 0
                Case "AllFiles"
                    files = File.GetFiles(sourcePath, System.IO.SearchOption.AllDirectories, contentSize).Count
                    folders = 0
                Case "FoldersOnly"
                    contentSize = 0
                    files = 0
                    folders = Directory.GetFolders(sourcePath, System.IO.SearchOption.AllDirectories).Count
                Case "TopLevelFiles"
                    files = File.GetFiles(sourcePath, System.IO.SearchOption.TopDirectoryOnly, contentSize).Count
                    folders = 0
                Case Else
                    files = 0
                    folders = 0
                    contentSize = 0
            End Select
        Catch ex As Exception
            files = 0
            folders = 0
            contentSize = 0
        End Try
    End Sub

    ''' <summary>
    ''' CreateCells uses the grid's current columns and fills cells from values by position. The add
    ''' is marshalled to the UI thread when needed, and failures are only logged, so that row is
    ''' skipped.
    ''' </summary>
    Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values As Object())
        Try
            Dim row As New DataGridViewRow()
            row.CreateCells(contentGridView, values)
            If contentGridView.InvokeRequired Then
                contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {row})
            Else
                contentGridView.Rows.Add(row)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ShowMetadataForm", "AddRow", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a header column and makes it unsortable, marshalling through Invoke when needed; the
    ''' returned index locates the new column.
    ''' </summary>
    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal columnName As String, ByVal caption As String)
        Try
            Dim columnIndex As Integer
            If contentGridView.InvokeRequired Then
                columnIndex = CInt(contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {columnName, caption}))
            Else
                columnIndex = contentGridView.Columns.Add(columnName, caption)
            End If
            contentGridView.Columns(columnIndex).SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ShowMetadataForm", "AddColumn", New Object() {ex.Message, columnName, caption})
        End Try
    End Sub

    ''' <summary>
    ''' The clear always goes through Invoke, whichever thread calls it.
    ''' </summary>
    Private Sub ClearRows(ByVal contentGridView As DataGridView)
        Try
            contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ShowMetadataForm", "ClearRows", ex.Message)
        End Try
    End Sub

    Private Sub BackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackButton.Click
        processStatusUpdater.StartProcess(Me, "PreviousPage", Nothing)
    End Sub

    Private Sub NextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        processStatusUpdater.StartProcess(Me, "NextPage", Nothing)
    End Sub

    Private Sub Close_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Close_Button.Click
    End Sub

    ''' <summary>
    ''' Maps a trailing pattern to a traversal mode and returns the folder without it. Examples:
    ''' "C:\Data\*" gives AllFilesAndFolders, "C:\Data\+" gives FoldersOnly, "C:\Data\*.*" gives
    ''' AllFiles, "C:\Data\?" gives TopLevelFiles, each with "C:\Data". Any other path is kept whole
    ''' as AllFilesAndFolders.
    ''' </summary>
    Public Function FolderTraversal(ByVal sourcePath As String, ByRef OriginalSourcePath As String) As String
        Dim traversal As String = "AllFilesAndFolders"
        Try
            If sourcePath.EndsWith("\*") Then
                traversal = "AllFilesAndFolders"
                OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf("\"))
            ElseIf sourcePath.EndsWith("\+") Then
                traversal = "FoldersOnly"
                OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf("\"))
            ElseIf sourcePath.EndsWith("\*.*") Then
                traversal = "AllFiles"
                OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf("\"))
            ElseIf sourcePath.EndsWith("\?") Then
                traversal = "TopLevelFiles"
                OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf("\"))
            Else
                traversal = "AllFilesAndFolders"
                OriginalSourcePath = sourcePath
            End If
        Catch ex As Exception
            traversal = "AllFilesAndFolders"
            OriginalSourcePath = sourcePath
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SourcePathTraversal", "FolderTraversal", ex.Message)
        End Try
        Return traversal
    End Function

    ''' <summary>
    ''' The item count shown is _recordCount, not the number of batch rows summed. Zero bytes is
    ''' written out as "0 bytes"; other sizes go through StrFormatByteSize.
    ''' </summary>
    Private Sub CalculateAndDisplay(ByVal ContentSize As Long)
        If Me.InvokeRequired Then
            Me.Invoke(Sub()
                          If Not ContentSize.Equals(0L) Then
                              TotalSizeToMigrateLabel.Text = String.Format("Total size of {0} items : {1}", _recordCount.ToString("#,##0"), File.StrFormatByteSize(ContentSize))
                          Else
                              TotalSizeToMigrateLabel.Text = String.Format("Total size of {0} items : {1}", _recordCount.ToString("#,##0"), "0 bytes")
                          End If
                      End Sub)
        Else
            If Not ContentSize.Equals(0L) Then
                TotalSizeToMigrateLabel.Text = String.Format("Total size of {0} items : {1}", _recordCount, File.StrFormatByteSize(ContentSize))
            Else
                TotalSizeToMigrateLabel.Text = String.Format("Total size of {0} items : {1}", _recordCount, "0 bytes")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Next is enabled only when a full page ahead still starts inside the total. Example: index
    ''' 1000 of 2500 enables both buttons and shows "1,001 - 2,000 of 2,500". Index 2000 disables
    ''' Next and shows "2,001 - 2,500 of 2,500".
    ''' </summary>
    Private Sub EnableNavigationButtons()
        BackButton.Enabled = _recordIndex <> 0 OrElse _recordCount = 0
        NextButton.Enabled = _recordIndex + PAGE_RECORD_COUNT < _recordCount
        ' With a total of 0, both buttons end up disabled and the range shows "0 - 0 of 0", since
        ' the index is clamped to 0.
        If _recordCount = 0 Then
            BackButton.Enabled = False
            StatusLabel.Text = _recordIndex.ToString("#,##0") & " - " & IIf(NextButton.Enabled, (_recordIndex + PAGE_RECORD_COUNT).ToString("#,##0"), _recordCount.ToString("#,##0")) & " of " & _recordCount.ToString("#,##0")
        Else
            StatusLabel.Text = (_recordIndex + 1).ToString("#,##0") & " - " & IIf(NextButton.Enabled, (_recordIndex + PAGE_RECORD_COUNT).ToString("#,##0"), _recordCount.ToString("#,##0")) & " of " & _recordCount.ToString("#,##0")
        End If
    End Sub

    ''' <summary>
    ''' Column widths are fitted to content with auto sizing off.
    ''' </summary>
    Private Sub ResizeGridview()
        MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        Pelvera.DMS.GridView.ResizeGridView(MetadataDataGridView)
    End Sub

    ''' <summary>
    ''' A click inside a cell also refreshes the paging buttons and range text.
    ''' </summary>
    Private Sub MetadataDataGridView_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MetadataDataGridView.CellContentClick
        Me.Invoke(New GeneralMethodCallBack(AddressOf EnableNavigationButtons))
    End Sub

    Private Sub ShowMetadataForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub ButtonRecalculate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonRecalculate.Click
        processStatusUpdater.StartProcess(Me, "CalculateTotalSize", Nothing)
    End Sub

    ''' <summary>
    ''' After a page load has set auto sizing to None, the first resize switches columns to Fill so
    ''' they stretch with the form.
    ''' </summary>
    Private Sub ShowMetadataForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
            MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End If
    End Sub
End Class
End Namespace
