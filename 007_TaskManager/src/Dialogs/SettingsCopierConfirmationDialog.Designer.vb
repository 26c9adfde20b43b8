Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsCopierConfirmationDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsCopierConfirmationDialog))
        Me.CopyButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.QueryLabel = New System.Windows.Forms.Label()
        Me.MoveButton = New System.Windows.Forms.Button()
        Me.QueryTypePictureBox = New System.Windows.Forms.PictureBox()
        CType(Me.QueryTypePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CopyButton
        '
        Me.CopyButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CopyButton.Location = New System.Drawing.Point(172, 55)
        Me.CopyButton.Name = Global.TaskManager.My.Resources.Common.COPYBUTTON
        Me.CopyButton.Size = New System.Drawing.Size(67, 23)
        Me.CopyButton.TabIndex = 0
        Me.CopyButton.Text = Global.TaskManager.My.Resources.Common.COPYCAPTION
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(366, 55)
        Me.CloseButton.Name = Global.TaskManager.My.Resources.Common.CLOSEBUTTON
        Me.CloseButton.Size = New System.Drawing.Size(67, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = Global.TaskManager.My.Resources.Common.CLOSECAPTION
        '
        'QueryLabel
        '
        Me.QueryLabel.Location = New System.Drawing.Point(56, 9)
        Me.QueryLabel.Name = Global.TaskManager.My.Resources.Common.QUERYLABEL
        Me.QueryLabel.Size = New System.Drawing.Size(576, 42)
        Me.QueryLabel.TabIndex = 1
        Me.QueryLabel.Text = resources.GetString("QueryLabel.Text")
        '
        'MoveButton
        '
        Me.MoveButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MoveButton.Location = New System.Drawing.Point(269, 55)
        Me.MoveButton.Name = Global.TaskManager.My.Resources.Common.MOVEBUTTON
        Me.MoveButton.Size = New System.Drawing.Size(67, 23)
        Me.MoveButton.TabIndex = 2
        Me.MoveButton.Text = Global.TaskManager.My.Resources.Common.MOVECONSTANT
        '
        'QueryTypePictureBox
        '
        Me.QueryTypePictureBox.Location = New System.Drawing.Point(12, 9)
        Me.QueryTypePictureBox.Name = Global.TaskManager.My.Resources.Common.QUERYTYPEPICTUREBOX
        Me.QueryTypePictureBox.Size = New System.Drawing.Size(38, 37)
        Me.QueryTypePictureBox.TabIndex = 18
        Me.QueryTypePictureBox.TabStop = False
        '
        'SettingsCopierConfirmationDialog
        '
        Me.AcceptButton = Me.CopyButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(636, 86)
        Me.Controls.Add(Me.MoveButton)
        Me.Controls.Add(Me.QueryTypePictureBox)
        Me.Controls.Add(Me.CopyButton)
        Me.Controls.Add(Me.QueryLabel)
        Me.Controls.Add(Me.CloseButton)
        Me.Font = New System.Drawing.Font(Global.TaskManager.My.Resources.Common.FONTSEGOEUI, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.TaskManager.My.Resources.Common.SETTINGSCOPIERCONFIRMATIONDIALOG
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.TaskManager.My.Resources.Common.CONFIRMATIONTEXT
        CType(Me.QueryTypePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CopyButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents QueryLabel As System.Windows.Forms.Label
    Friend WithEvents MoveButton As System.Windows.Forms.Button
    Friend WithEvents QueryTypePictureBox As System.Windows.Forms.PictureBox
End Class
End Namespace
