' Asks for a password and its confirmation for a scheduled task, and stores it on the
' ScheduleTaskSettings passed in only when both entries agree and are not both blank. Validation
' lives in ValidatePassword, which sets DialogResult to OK on success or shows a warning
' otherwise. The OK button and Enter in either field call it, then copy the password only if
' DialogResult is OK. Captions are looked up in a resource manager on visibility, text, enabled
' and click events of the form.
Option Explicit On
Imports QuanoVex
Imports System.ComponentModel
Imports System.Resources

Namespace Dialogs
Public Class SchedulePasswordDialogg
    Private _scheduleTaskSettings As ScheduleTaskSettings
    ''' <summary>
    ''' UpdateUIControls changes captions only when this holds a resource manager.
    ''' </summary>
    Private m_resourceManger As System.Resources.ResourceManager = Nothing

    Public Sub New(ByVal settings As ScheduleTaskSettings)
        _scheduleTaskSettings = settings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The password is copied after ValidatePassword only when it has set DialogResult to OK.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ValidatePassword()
        If DialogResult = Windows.Forms.DialogResult.OK Then
            _scheduleTaskSettings.Password = txtPassword.Text
        End If
    End Sub

    Private Sub txtPassword_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            ValidatePassword()
            If DialogResult = Windows.Forms.DialogResult.OK Then
                _scheduleTaskSettings.Password = txtPassword.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter in the confirmation box runs the same check and store as the OK button.
    ''' </summary>
    Private Sub txtConfirmPassword_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtConfirmPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            ValidatePassword()
            If DialogResult = Windows.Forms.DialogResult.OK Then
                _scheduleTaskSettings.Password = txtPassword.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both empty shows one warning; any other difference, including one blank field, shows the
    ''' mismatch warning.
    ''' </summary>
    Private Sub ValidatePassword()
        If txtPassword.Text = "" And txtConfirmPassword.Text = "" Then
            ' The caption is the task description, or the form's caption when the description is
            ' null or empty.
            MessageBox.Show(My.Resources.Dialogs.SchedulePasswordDialog_ValidatePassword_MessageBox_Show1_Text, IIf(String.IsNullOrEmpty(_scheduleTaskSettings.ScheduleTaskDescription), Me.Text, _scheduleTaskSettings.ScheduleTaskDescription), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf txtPassword.Text = txtConfirmPassword.Text Then
            ' Assigning DialogResult closes the modal form with OK for the caller.
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show(My.Resources.Dialogs.SchedulePasswordDialog_ValidatePassword_MessageBox_Show_Text, IIf(String.IsNullOrEmpty(_scheduleTaskSettings.ScheduleTaskDescription), Me.Text, _scheduleTaskSettings.ScheduleTaskDescription), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
    Private Sub UpdateUIControls()
        Try
            If m_resourceManger IsNot Nothing Then
                ' The control keys are built from the form name, a separator resource and the
                ' control name.
                Me.Text = m_resourceManger.GetString(Me.Name & My.Resources.Dialogs.SchedulePasswordDialog_SettingsNameText)
                Me.lblPassword.Text = m_resourceManger.GetString(Me.Name + My.Resources.Dialogs.SchedulePasswordDialog_ListSeparatorText & lblPassword.Name)
                Me.lblConfirmPassword.Text = m_resourceManger.GetString(Me.Name + My.Resources.Dialogs.SchedulePasswordDialog_ListSeparatorText & lblConfirmPassword.Name)
                Me.cmdOk.Text = m_resourceManger.GetString(Me.Name + My.Resources.Dialogs.SchedulePasswordDialog_ListSeparatorText & cmdOk.Name)
                Me.cmdCancel.Text = m_resourceManger.GetString(Me.Name + My.Resources.Dialogs.SchedulePasswordDialog_ListSeparatorText & cmdCancel.Name)
            End If
        Catch ex As Exception
            ' A failed lookup is reported in a message box, and captions set before it keep their
            ' new text.
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub OnLanguageChange(ByVal sender As System.Object, ByVal e As System.EventArgs) _
             Handles MyBase.VisibleChanged, MyBase.TextChanged, _
                     MyBase.EnabledChanged, MyBase.Click
        UpdateUIControls()
    End Sub
    Private Sub SchedulePasswordDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
