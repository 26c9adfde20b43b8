' Shows the activity log of one task at a time, filling header text boxes from a controller and
' one tab per page view supplied by a viewer, with next and previous moving between tasks. Page
' loading and saving go through a process status updater: the dialog calls StartProcess with the
' name "load" or "save" and the page view, and the updater's ProcessStart event dispatches to the
' matching routine here. Pages load only when selected and not yet marked loaded, and moving to
' another task clears those marks so the selected page loads again. The viewer must derive from
' TaskActivityViewerBase, since the constructor and the ActivityViewer setter cast it directly.
Imports Pelvera.DMS
Imports Pelvera.DMS.Controls
Imports System.Runtime.InteropServices
Imports Pelvera.Windows.Application.UI

Namespace Dialogs
Public Class ActivityLogViewerDialog

    ''' <summary>
    ''' The updater's ProcessStart and ProcessCancel events are handled below, and the same instance
    ''' is handed to the viewer base.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.Win32Thread)
    Private totalProcessCount As Integer
    Private startProcessIndex As Integer


    ''' <summary>
    ''' The page view passed to StartProcess arrives as ProcessStartInfo and is cast back to
    ''' IActivityPageView; any process name other than "load" or "save" does nothing.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, _
                    ByVal e As ProcessStartEventArgs) _
                    Handles processStatusUpdater.ProcessStart

        Me.Refresh()

        ' Cancellation is switched off before the load or save begins.
        processStatusUpdater.CanCancel = False

        Select Case e.ProcessName
            Case "load"

                LoadTaskActivityPage(CType(e.ProcessStartInfo, IActivityPageView))

            Case "save"

                SaveTaskActivityPage(CType(e.ProcessStartInfo, IActivityPageView))

        End Select

    End Sub
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, _
                               ByVal e As ProcessCancelEventArgs) _
                               Handles processStatusUpdater.ProcessCancel

        ' The viewer is asked to cancel loading of the page last recorded in _pageViewName, and
        ' its answer becomes e.Cancel.
        e.Cancel = _activityViewer.CancelLoad(_pageViewName)

    End Sub


#Region " Initialization "

    Private _activityViewer As ITaskActivityViewer
    ''' <summary>
    ''' Becomes True on the first activation, after which setting ActivityViewer reloads the dialog
    ''' at once instead of waiting for OnActivated.
    ''' </summary>
    Private isActivated As Boolean = False
    ''' <summary>
    ''' True only while LoadTaskActivityPages rebuilds the tabs, so the selection changes it causes
    ''' do not each start a page load.
    ''' </summary>
    Private bSelectionByLoadTaskActivityPages As Boolean = False

    ''' <summary>
    ''' Sets the task activity viewer
    ''' </summary>
    ''' <value>The task activity viewer interface pointer</value>
    ''' <remarks>This has to be set by the caller.</remarks>
    Public WriteOnly Property ActivityViewer() As ITaskActivityViewer
        Set(ByVal Value As ITaskActivityViewer)
            ' Repeats the constructor's wiring for the new viewer; once the form has been
            ' activated it also refreshes the header, rebuilds the tabs and loads the selected
            ' page.
            _activityViewer = Value
            _viewerBase = CType(_activityViewer, TaskActivityViewerBase)
            _viewerBase.SetProcessStatusUpdater(processStatusUpdater)
            SaveButton.Visible = _viewerBase.CanSerialize
            OpenLogFolderButton.Visible = _viewerBase.CanOpenLogFolder
            If isActivated = True Then

                Call LoadTaskActivity()
                LoadTaskActivityPages()
                Me.Refresh()
                LoadSelectedTaskActivityPage()


            End If
        End Set
    End Property

    Private _activityController As ITaskActivityController
    Private _pageViewName As String
    Private _viewerBase As TaskActivityViewerBase

    ''' <summary>
    ''' Gets or sets the banner text
    ''' </summary>
    ''' <value>The banner text.</value>
    ''' <remarks>This has to be set by the caller</remarks>
    Public Property BannerText() As String
        Get
            Return BannerLabel.Text
        End Get
        Set(ByVal Value As String)
            BannerLabel.Text = Value
            ' Repainting at once makes the new text visible even while long work holds the UI
            ' thread.
            BannerLabel.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Initializes the viewer.
    ''' </summary>
    ''' <param name="activityController">TaskActivityController - Refers task activity log</param>
    ''' <remarks>activityController has to be set by the caller</remarks>
    Public Sub New(ByVal activityController As ITaskActivityController, ByVal activityViewer As ITaskActivityViewer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _activityController = activityController
        ' The viewer is cast to TaskActivityViewerBase here, and that cast throws if the viewer
        ' does not derive from it.
        _activityViewer = activityViewer
        _viewerBase = CType(_activityViewer, TaskActivityViewerBase)
        _viewerBase.SetProcessStatusUpdater(Me.processStatusUpdater)
        ' Save and open-folder buttons show only when the viewer base reports the capability.
        SaveButton.Visible = _viewerBase.CanSerialize
        OpenLogFolderButton.Visible = _viewerBase.CanOpenLogFolder


    End Sub

    ''' <summary>
    ''' First time load of the viewer
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)


        MyBase.OnActivated(e)
        ' OnActivated runs each time the form gains focus, so the flag limits the initial load to
        ' the first activation.
        If Me.isActivated = False Then
            Me.isActivated = True


            Me.Refresh()
            Call LoadTaskActivity()

            Me.Select()
            If Not _activityViewer Is Nothing Then


                LoadTaskActivityPages()
                Me.Refresh()
                LoadSelectedTaskActivityPage()


            End If


        End If
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Takes the selected tab's first control as its page view, which is how LoadTaskActivityPages
    ''' builds each tab. If that view is not loaded, it runs a "load" process, enables the tab
    ''' container according to Unlock and marks the view loaded. The view then stays loaded until
    ''' ReloadTaskActivityPages clears the flag.
    ''' </summary>
    Private Sub LoadSelectedTaskActivityPage()
        Dim tabPage As TabPage
        Dim pageView As IActivityPageView

        If TaskActivityPageContainer.TabPages.Count > 0 Then
            tabPage = TaskActivityPageContainer.TabPages.Item(TaskActivityPageContainer.SelectedIndex)
            If Not tabPage Is Nothing Then

                pageView = CType(tabPage.Controls.Item(0), IActivityPageView)
                cmdNext.Enabled = _activityController.CanMoveNext
                cmdPrevious.Enabled = _activityController.CanMovePrevious()
                Me.Refresh()

                If pageView.IsLoaded = False Then
                    processStatusUpdater.CanCancel = False
                    processStatusUpdater.StartProcess(Me, "load", pageView)
                    ' The tab container stays usable only when the task history reports Unlock.
                    TaskActivityPageContainer.Enabled = CType(_activityController, ITaskHistory).Unlock
                    tabPage.ToolTipText = pageView.Description
                    pageView.IsLoaded = True
                End If
            End If
        End If
    End Sub

    Private Sub LoadTaskActivityPage(ByVal pageView As IActivityPageView)
        Try
            ' The name is stored first so the cancel handler targets the page being loaded.
            _pageViewName = pageView.PageViewName

            ' Initialize always runs, while Load runs only when Unlock is True; an exception from
            ' either ends the routine without reaching the caller.
            _activityViewer.Initialize(pageView.PageViewName)
            If (CType(_activityController, ITaskHistory).Unlock) Then
                _activityViewer.Load(pageView.PageViewName)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub SaveTaskActivityPage(ByVal pageView As IActivityPageView)

        _pageViewName = pageView.PageViewName

        ' Writes the page under its name to the file chosen in ActivitySaveFileDialog, so the
        ' dialog must have returned OK first.
        _viewerBase.Serialize(pageView.PageViewName, ActivitySaveFileDialog.FileName)


    End Sub
    ''' <summary>
    ''' Does nothing without a controller. Otherwise it copies header fields, reading times and
    ''' remarks through ITaskHistory, syncs the navigation buttons, passes task name, type and log
    ''' path to the viewer, and marks the task as read.
    ''' </summary>
    Private Sub LoadTaskActivity()

        If Not _activityController Is Nothing Then

            txtTaskName.Text = _activityController.TaskName
            txtStartTime.Text = CType(_activityController, ITaskHistory).StartTime
            txtEndTime.Text = CType(_activityController, ITaskHistory).EndTime
            txtElapsedTime.Text = CType(_activityController, ITaskHistory).ElapsedTime
            txtRemarks.Text = CType(_activityController, ITaskHistory).Remarks
            cmdNext.Enabled = _activityController.CanMoveNext
            cmdPrevious.Enabled = _activityController.CanMovePrevious


            _activityViewer.TaskName = _activityController.TaskName
            _activityViewer.TaskType = _activityController.TaskType
            _activityViewer.ActivityLogPath = CType(_activityController, ITaskHistory).ActivityLogPath
            _activityController.SetFlagAsRead()

        End If
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the tabs from the viewer's pages, skipping null items and items that are
    ''' not IActivityPageView. For example, three items with one null give two tabs. The first tab
    ''' is selected when any exist.
    ''' </summary>
    Private Sub LoadTaskActivityPages()

        Dim pageView As IActivityPageView
        Dim tabPage As TabPage

        bSelectionByLoadTaskActivityPages = True

        If Not _activityViewer Is Nothing AndAlso Not _activityController Is Nothing Then

            TaskActivityPageContainer.TabPages.Clear()


            _activityViewer.TaskName = _activityController.TaskName
            _activityViewer.TaskType = _activityController.TaskType


            For Each item As Object In _activityViewer.TaskActivityPages
                If (Not item Is Nothing) AndAlso (TypeOf item Is IActivityPageView) Then
                    pageView = CType(item, IActivityPageView)

                    pageView.View.Dock = DockStyle.Fill

                    tabPage = New TabPage(pageView.PageViewName)
                    ' The page view is the tab's only control, which the index 0 lookups elsewhere
                    ' rely on.
                    tabPage.Controls.Add(CType(pageView, Control))
                    tabPage.ToolTipText = pageView.Description
                    TaskActivityPageContainer.TabPages.Add(tabPage)


                End If

            Next

            If TaskActivityPageContainer.TabPages.Count > 0 Then
                TaskActivityPageContainer.TabPages.Item(0).[Select]()
            End If
        End If
        bSelectionByLoadTaskActivityPages = False
    End Sub

    ''' <summary>
    ''' Resetting every IsLoaded flag makes the next LoadSelectedTaskActivityPage load the selected
    ''' page again for the current task.
    ''' </summary>
    Private Sub ReloadTaskActivityPages()
        Dim tabPage As TabPage
        For Each tabPage In TaskActivityPageContainer.TabPages

            CType(tabPage.Controls.Item(0), IActivityPageView).IsLoaded = False
            'Then it wont be loaded, thus LoadselectedTaskActivityPage will reload the page.

        Next
    End Sub

    Private Sub TaskActivityPageContainer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskActivityPageContainer.SelectedIndexChanged
        ' Selection changes made by the rebuild are ignored, because its callers load the selected
        ' page themselves.
        If Not bSelectionByLoadTaskActivityPages Then
            LoadSelectedTaskActivityPage()
        End If
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click

        ' The controller moves first, so the header and pages reloaded below reflect the new task.
        _activityController.DoNext()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Call LoadTaskActivity()
        Call ReloadTaskActivityPages()
        Call LoadSelectedTaskActivityPage()
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click

        ' Mirrors the next button, moving the controller backwards before reloading.
        _activityController.DoPrevious()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Call LoadTaskActivity()
        Call ReloadTaskActivityPages()
        Call LoadSelectedTaskActivityPage()
        System.Windows.Forms.Cursor.Current = Cursors.Default


    End Sub

    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        If _viewerBase.CanSerialize Then

            If ActivitySaveFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim pageView As IActivityPageView
                Dim tabPage As TabPage
                ' The process working directory is switched to the common user data path before
                ' the save starts.
                Environment.CurrentDirectory = Pelvera.DMS.TaskManager.CommonUserDataPath

                If TaskActivityPageContainer.TabPages.Count > 0 Then
                    tabPage = TaskActivityPageContainer.TabPages.Item(TaskActivityPageContainer.SelectedIndex)
                    If Not tabPage Is Nothing Then
                        pageView = CType(tabPage.Controls.Item(0), IActivityPageView)
                        ' Only the selected tab's page is saved.
                        processStatusUpdater.StartProcess(Me, "save", pageView)
                    End If
                End If


            End If


        End If

    End Sub

    Private Sub OpenLogFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenLogFolderButton.Click
        ' Opens the log folder only when the viewer base reports it can.
        If _viewerBase.CanOpenLogFolder Then
            _viewerBase.OpenActivityLogFolder()
        End If
    End Sub

#End Region
End Class
End Namespace
