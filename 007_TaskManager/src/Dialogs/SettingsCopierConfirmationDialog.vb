' Presents a choice dialog where each button stores a SettingsCopierConfirmationType, sets the
' form's DialogResult and closes; callers then read the choice through the read-only property.
Namespace Dialogs
Public Class SettingsCopierConfirmationDialog

#Region "Privates"
    ''' <summary>
    ''' Defaults to LeaveAsIs, so closing the form without pressing a button reports leaving
    ''' settings unchanged.
    ''' </summary>
    Private _settingsCopierConfirmationDialogResult As SettingsCopierConfirmationType = SettingsCopierConfirmationType.LeaveAsIs
#End Region

#Region "Constructors"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        QueryTypePictureBox.Image = (New Icon(SystemIcons.Question, 16, 16)).ToBitmap()
    End Sub 'New
#End Region

#Region "EventHandlers"
    Private Sub CopyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyButton.Click
        _settingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.CopySettings
        ' Copy and move both return OK, so callers must read
        ' SettingsCopierConfirmationDialogResult to distinguish them.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveButton.Click
        _settingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.MoveSettings
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        _settingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.LeaveAsIs
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property SettingsCopierConfirmationDialogResult() As SettingsCopierConfirmationType
        Get
            Return _settingsCopierConfirmationDialogResult
        End Get
    End Property
#End Region

End Class
End Namespace
