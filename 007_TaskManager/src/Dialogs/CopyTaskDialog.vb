' Collects a new name and optional run-as credentials for copying an existing task, validates
' them, and performs the copy. Both constructors store the source name and call
' InvalidateScheduleSettings, which enables the credential controls only when the source's
' schedule is enabled and then prefills the run-as name. On OK, cmdOK_Click runs a chain of
' checks, and only when they pass does it fill the backing fields and pick a task manager by task
' type. Callers read DestinationName, UserName and Password after an OK result.
Imports QuanoVex.ScheduleTaskSettings

Namespace Dialogs
Public Class CopyTaskDialog
    Dim _sourceName As String
    Dim _destinationName As String
    Dim _userName As String
    Dim _password As String
    Dim _taskType As String
    Dim _taskManager As Pelvera.DMS.TaskManager

    Public Sub New(ByVal sourceName As String)
        '  Calls the designer generated code.
        InitializeComponent()

        ' Going through the property also fills txtSourceName, which cmdOK_Click compares against.
        ' It must come before InvalidateScheduleSettings, which loads settings by SourceName.
        Me.SourceName = sourceName
        _taskManager = Nothing

        InvalidateScheduleSettings()
    End Sub

    Public Sub New(ByVal sourceName As String, ByVal taskType As String)
        '  Calls the designer generated code.
        InitializeComponent()

        Me.SourceName = sourceName
        _taskManager = Nothing
        ' The one-argument constructor leaves _taskType as Nothing, so its copies take the DMS
        ' task manager branch.
        _taskType = taskType

        InvalidateScheduleSettings()
    End Sub

    Public Property SourceName() As String
        Get
            Return _sourceName
        End Get
        Set(ByVal Value As String)
            _sourceName = Value
            txtSourceName.Text = Value
        End Set
    End Property

    Public ReadOnly Property DestinationName() As String
        Get
            Return _destinationName
        End Get
    End Property

    Public Property UserName() As String
        Get
            Return _userName
        End Get
        Set(ByVal Value As String)
            _userName = Value
        End Set
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return _password
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim threadStartRequired As Boolean = False
        ' Every check uses the trimmed text, so "  Backup " is validated as "Backup".
        Dim destinationName As String = txtDestinationName.Text.Trim

        Dim scheduleSettings As QuanoVex.ScheduleTaskSettings = New QuanoVex.ScheduleTaskSettings
        _taskManager = New Pelvera.DMS.TaskManager

        ' Checks run in order and the first failure only shows a message. threadStartRequired
        ' stays False, so no DialogResult is set and the dialog stays open.
        If destinationName.Length = 0 Then
            MessageBox.Show("Specify a name for the new task.", "Task Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf destinationName.Length > 100 Then
            ' Only lengths above 100 are rejected, so a name of exactly 100 characters passes.
            MessageBox.Show("Specify a name less than 100 characters for the new task.", "Task Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf String.Compare(destinationName, txtSourceName.Text, True) = 0 Then
            MessageBox.Show("The new task name cannot be same as the current task name.", "Task Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf destinationName = ".." Or destinationName = "." Or destinationName.StartsWith("..") _
        Or destinationName.Contains("..") Or Not Pelvera.DMS.TaskManager.IsValidFileName(destinationName) Then
            ' This is reached for ".", "..", any name containing "..", such as "a..b", or any name
            ' IsValidFileName refuses.
            MessageBox.Show(Me, String.Format(My.Resources.Dialogs.NewFolderMessage, My.Resources.Common.InvalidPath), "Task Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf Pelvera.DMS.TaskManager.IsTaskExists(destinationName) Then
            MessageBox.Show("Task " & destinationName & " already exists.", "Task Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf scheduleSettings.IsTaskExists(SourceName) Then
            ' Credentials are demanded only when the source already has schedule settings and
            ' scheduling is enabled. The password is not trimmed, so a password of spaces is
            ' accepted, while the run-as name must have non-blank text.
            If scheduleSettings.IsTaskExists(destinationName) Then
                MessageBox.Show("Schedule information for task " & destinationName & " has already been configured.", "Task Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf Me.txtRunAs.Enabled AndAlso Me.txtRunAs.Text.Trim.Length = 0 Then
                MessageBox.Show(My.Resources.Dialogs.UsernameRequired, "Task Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf Me.txtPassword.Enabled AndAlso Me.txtPassword.Text = "" Then
                MessageBox.Show(My.Resources.Dialogs.PasswordRequired, "Task Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                threadStartRequired = True
            End If
        Else
            ' When the source has no schedule settings, the credential boxes are not checked and
            ' the copy proceeds with whatever they hold.
            threadStartRequired = True
        End If

        If threadStartRequired Then
            Try
                _destinationName = Me.txtDestinationName.Text.Trim
                Me.UserName = Me.txtRunAs.Text.Trim
                ' The password is kept untrimmed, matching how it was validated.
                _password = Me.txtPassword.Text

                Cursor.Current = Cursors.WaitCursor

                Pelvera.DMS.TaskManager.OnProcessStatusUpdate(My.Resources.Dialogs.CopyingTask & Pelvera.Windows.Application.Text.StringFormat.Quotes(Me.DestinationName) & My.Resources.Common.ThreeDots)

                Dim copied As Boolean
                ' Task types starting with the XPlica resource text use the XPlica manager. Any
                ' other type, or Nothing, uses the DMS-side TaskManager. Both receive the same
                ' four values.
                If _taskType IsNot Nothing AndAlso _taskType.StartsWith(My.Resources.Common.XPlica) Then
                    Dim ITaskManager As Pelvera.XPlica.ITaskManager = New Pelvera.XPlica.UIManagement.TaskManager
                    copied = ITaskManager.CopyTask(Me.SourceName, Me.DestinationName, Me.UserName, Me.Password)
                Else
                    Dim ITaskManager As Pelvera.DMS.ITaskManager = New Global.TaskManager.TaskManager
                    copied = ITaskManager.CopyTask(Me.SourceName, Me.DestinationName, Me.UserName, Me.Password)
                End If

                ' DialogResult is set to OK only when CopyTask reports the task copied.
                Me.DialogResult = If(copied, System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel)

            Catch ex As Exception
                ' Any exception is logged with the source name and turned into Cancel, so the
                ' caller sees the same result as a copy that returned False.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Labels.TaskDialog, My.Resources.Dialogs.CopiedTaskFailed, Me.SourceName, ex.Message)
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End Try
        End If
    End Sub

    Private Sub InvalidateScheduleSettings()
        Dim scheduleSettings As QuanoVex.ScheduleTaskSettings = New QuanoVex.ScheduleTaskSettings

        ' The EnableSchedule flag of the source's loaded settings alone decides whether the four
        ' credential controls are usable.
        Dim scheduleTaskEnabled As Boolean = scheduleSettings.LoadScheduleSettings(Me.SourceName).EnableSchedule

        Me.lblRunAs.Enabled = scheduleTaskEnabled
        Me.txtRunAs.Enabled = scheduleTaskEnabled
        Me.lblPassword.Enabled = scheduleTaskEnabled
        Me.txtPassword.Enabled = scheduleTaskEnabled

        ' The run-as name is loaded only when scheduling is enabled. Otherwise txtRunAs keeps its
        ' designer text.
        If scheduleTaskEnabled Then Me.LoadScheduleRunAsAccountName()
    End Sub

    Private Sub LoadScheduleRunAsAccountName()
        Dim defaultRunAsUsername As String = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
        Dim scheduleSettings As QuanoVex.ScheduleTaskSettings = New QuanoVex.ScheduleTaskSettings

        Try
            If scheduleSettings.IsTaskExists(Me.SourceName) Then
                scheduleSettings = scheduleSettings.LoadScheduleSettings(Me.SourceName)
                defaultRunAsUsername = scheduleSettings.UserName
            End If

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Labels.TaskDialog, My.Resources.Dialogs.LoadScheduleFailed, Me.SourceName, ex.Message)
        Finally
            ' Because this runs in Finally, the box receives either the saved name or the default
            ' even when loading throws.
            Me.txtRunAs.Text = defaultRunAsUsername
        End Try
    End Sub

End Class
End Namespace
