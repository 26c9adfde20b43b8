Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProfileManagerDialog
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
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ProfileList = New System.Windows.Forms.ListBox()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = My.Resources.Localized.ProfileManagerDialog_BannerPanel_Name
        Me.BannerPanel.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.BannerPanel.Size = New System.Drawing.Size(385, 44)
        Me.BannerPanel.TabIndex = 2
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Location = New System.Drawing.Point(10, 0)
        Me.BannerLabel.Name = My.Resources.Localized.ProfileManagerDialog_BannerLabel_Name
        Me.BannerLabel.Size = New System.Drawing.Size(365, 44)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = My.Resources.Localized.ProfileManagerDialog_BannerLabel_Text
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 256)
        Me.ActionPanel.Name = My.Resources.Localized.ProfileManagerDialog_ActionPanel_Name
        Me.ActionPanel.Size = New System.Drawing.Size(385, 36)
        Me.ActionPanel.TabIndex = 3
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(218, 8)
        Me.cmdOK.Name = My.Resources.Localized.cmdOK_Name
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = My.Resources.Localized.cmdOK_Text
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CloseButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CloseButton.Location = New System.Drawing.Point(303, 8)
        Me.CloseButton.Name = My.Resources.Localized.CancelButton_Name
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = My.Resources.Localized.CancelButton_Text
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.HorizontalScrollbar = True
        Me.ProfileList.Location = New System.Drawing.Point(13, 56)
        Me.ProfileList.Name = My.Resources.Localized.ProfileList_Name
        Me.ProfileList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ProfileList.Size = New System.Drawing.Size(280, 186)
        Me.ProfileList.Sorted = True
        Me.ProfileList.TabIndex = 4
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(299, 56)
        Me.AddButton.Name = My.Resources.Localized.AddButton_Name
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 5
        Me.AddButton.Text = My.Resources.Localized.AddButton_Text
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(298, 85)
        Me.RemoveButton.Name = My.Resources.Localized.RemoveButton_Name
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 6
        Me.RemoveButton.Text = My.Resources.Localized.RemoveButton_Text
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'ProfileManagerDialog
        '
        Me.AcceptButton = Me.AddButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(385, 292)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.ProfileList)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font(My.Resources.Localized.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = My.Resources.Localized.ProfileManagerDialog_Name
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = My.Resources.Localized.ProfileManagerDialog_Text
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Private WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ListBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
End Class
End Namespace
