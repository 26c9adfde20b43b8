Imports Pelvera.DMS.Controls
Imports Pelvera.Dockit.AllList.Controls

' The viewer's pages: the constructor builds them, and Initialize, Load and Serialize hand a page's
' name to the routine that fills or saves it.
Partial Public Class TaskActivityViewer

    Public Const StatisticsPageName As String = "Statistics"
    Public Const SummaryPageName As String = "Summary"
    Public Const ErrorsPageName As String = "Errors"
    Public Const DetailedLogPageName As String = "Detailed Log"
    Public Const SettingsPageName As String = "Settings"

    Public Sub New(taskName As String, taskType As String)
        Me.TaskName = taskName
        Me.TaskType = taskType
        CanSerialize = True
        CanOpenLogFolder = True

        _taskStatisticsView = New AdvancedActivityPageView(StatisticsPageName)
        _summaryActivityView = New AdvancedActivityPageView(SummaryPageName)

        Dim errorView As New FilterableActivityPageView(ErrorsPageName)
        _errorActivityView = errorView
        _erroredActivityFilterCheckbox = CType(CType(errorView, IFilterableActivityPageView).ErrorControl, ToolStripButton)
        _erroredWarningActivityFilterCheckbox = CType(CType(errorView, IFilterableActivityPageView).WarningControl, ToolStripButton)
        _erroredIgnoredActivityFilterCheckbox = CType(CType(errorView, IFilterableActivityPageView).IgnoredControl, ToolStripButton)
        _erroredSuccessActivityFilterCheckbox = CType(CType(errorView, IFilterableActivityPageView).SuccessControl, ToolStripButton)
        AddHandler _erroredActivityFilterCheckbox.Click, Sub() LoadErrorsActivityLog(_erroredWarningActivityFilterCheckbox.Checked, _erroredActivityFilterCheckbox.Checked)

        Dim detailedView As New FilterableActivityPageView(DetailedLogPageName)
        _detailedActivityView = detailedView
        _detailedErrorActivityFilterCheckbox = CType(CType(detailedView, IFilterableActivityPageView).ErrorControl, ToolStripButton)
        _detailedWarningActivityFilterCheckbox = CType(CType(detailedView, IFilterableActivityPageView).WarningControl, ToolStripButton)
        _detailedIgnoredActivityFilterCheckbox = CType(CType(detailedView, IFilterableActivityPageView).IgnoredControl, ToolStripButton)
        _detailedSuccessActivityFilterCheckbox = CType(CType(detailedView, IFilterableActivityPageView).SuccessControl, ToolStripButton)
        For Each filterButton In {_detailedErrorActivityFilterCheckbox, _detailedWarningActivityFilterCheckbox, _detailedIgnoredActivityFilterCheckbox, _detailedSuccessActivityFilterCheckbox}
            AddHandler filterButton.Click, Sub() LoadDetailedActivityLog(_detailedErrorActivityFilterCheckbox.Checked, _detailedWarningActivityFilterCheckbox.Checked, _detailedIgnoredActivityFilterCheckbox.Checked, _detailedSuccessActivityFilterCheckbox.Checked)
        Next

        _settingsActivityView = New BrowserPageView(SettingsPageName)

        TaskActivityPages = New List(Of IActivityPageView) From {_taskStatisticsView, _summaryActivityView, _errorActivityView, _detailedActivityView, _settingsActivityView}
    End Sub

    ''' <summary>Gives a grid page its columns the first time it is shown.</summary>
    Public Overrides Sub Initialize(pageViewName As String)
        _cancelLoad = False
        Select Case pageViewName
            Case StatisticsPageName
                AddColumns(CType(_taskStatisticsView.ContentView, DataGridView), "Library", "Items", "Attachments", "Failed", "Succeeded", "")
            Case SummaryPageName
                AddColumns(CType(_summaryActivityView.ContentView, DataGridView), "Name", "Value", "Details")
        End Select
    End Sub

    Private Sub AddColumns(grid As DataGridView, ParamArray captions() As String)
        If grid.Columns.Count > 0 Then Return
        For Each caption In captions
            AddColumn(grid, If(caption = "", "Count", caption), caption, GetType(String))
        Next
    End Sub

    Public Overrides Sub Load(pageViewName As String)
        Select Case pageViewName
            Case StatisticsPageName : LoadTaskStatistics()
            Case SummaryPageName
                ' SharePoint migration runs leave a results file; import runs leave import and
                ' metadata activity logs.
                If TaskType IsNot Nothing AndAlso TaskType.Contains("XPlica") Then LoadTaskResults() Else LoadSummaryActivityLog()
            Case ErrorsPageName : LoadErrorsActivityLog()
            Case DetailedLogPageName : LoadDetailedActivityLog()
            Case SettingsPageName : LoadTaskSettings()
        End Select
    End Sub

    ''' <summary>A page whose content is a browser, for the task summary's HTML.</summary>
    Private Class BrowserPageView
        Inherits UserControl
        Implements IActivityPageView

        Private ReadOnly _browser As New WebBrowser With {.Dock = DockStyle.Fill}
        Private ReadOnly _pageViewName As String

        Public Sub New(pageViewName As String)
            _pageViewName = pageViewName
            Controls.Add(_browser)
        End Sub

        Public ReadOnly Property PageViewName As String Implements IActivityPageView.PageViewName
            Get
                Return _pageViewName
            End Get
        End Property

        Public Property Description As String = String.Empty Implements IActivityPageView.Description
        Public Property IsLoaded As Boolean Implements IActivityPageView.IsLoaded

        Public ReadOnly Property ContentView As Object Implements IActivityPageView.ContentView
            Get
                Return _browser
            End Get
        End Property

        Public ReadOnly Property View As Object Implements IActivityPageView.View
            Get
                Return Me
            End Get
        End Property
    End Class

    ''' <summary>Every page saves the whole activity log as one workbook.</summary>
    Public Overrides Sub Serialize(pageViewName As String, fileName As String)
        SaveResult(fileName)
    End Sub
End Class
