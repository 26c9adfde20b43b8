Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CleanupHistoryDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTaskName = New System.Windows.Forms.Label
        Me.lblRetainByDays = New System.Windows.Forms.Label
        Me.lblRetainByRuns = New System.Windows.Forms.Label
        Me.Seperator2 = New System.Windows.Forms.GroupBox
        Me.CleanupProgress = New System.Windows.Forms.ProgressBar
        Me.txtRetainByDays = New System.Windows.Forms.TextBox
        Me.cmdCleanup = New System.Windows.Forms.Button
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.txtRetainByRuns = New System.Windows.Forms.TextBox
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.rdbRetainByRuns = New System.Windows.Forms.RadioButton
        Me.rdbRetainByDays = New System.Windows.Forms.RadioButton
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTaskName
        '
        Me.lblTaskName.Location = New System.Drawing.Point(8, 110)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(304, 16)
        Me.lblTaskName.TabIndex = 21
        '
        'lblRetainByDays
        '
        Me.lblRetainByDays.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRetainByDays.Location = New System.Drawing.Point(220, 82)
        Me.lblRetainByDays.Name = "lblRetainByDays"
        Me.lblRetainByDays.Size = New System.Drawing.Size(72, 16)
        Me.lblRetainByDays.TabIndex = 17
        Me.lblRetainByDays.Text = "days"
        '
        'lblRetainByRuns
        '
        Me.lblRetainByRuns.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRetainByRuns.Location = New System.Drawing.Point(220, 54)
        Me.lblRetainByRuns.Name = "lblRetainByRuns"
        Me.lblRetainByRuns.Size = New System.Drawing.Size(72, 16)
        Me.lblRetainByRuns.TabIndex = 14
        Me.lblRetainByRuns.Text = "runs(s)"
        '
        'Seperator2
        '
        Me.Seperator2.Location = New System.Drawing.Point(0, 38)
        Me.Seperator2.Name = "Seperator2"
        Me.Seperator2.Size = New System.Drawing.Size(324, 4)
        Me.Seperator2.TabIndex = 12
        Me.Seperator2.TabStop = False
        '
        'CleanupProgress
        '
        Me.CleanupProgress.Location = New System.Drawing.Point(8, 126)
        Me.CleanupProgress.Name = "CleanupProgress"
        Me.CleanupProgress.Size = New System.Drawing.Size(304, 16)
        Me.CleanupProgress.TabIndex = 19
        Me.CleanupProgress.Visible = False
        '
        'txtRetainByDays
        '
        Me.txtRetainByDays.Enabled = False
        Me.txtRetainByDays.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRetainByDays.Location = New System.Drawing.Point(177, 78)
        Me.txtRetainByDays.Name = "txtRetainByDays"
        Me.txtRetainByDays.Size = New System.Drawing.Size(39, 21)
        Me.txtRetainByDays.TabIndex = 18
        Me.txtRetainByDays.Text = "7"
        '
        'cmdCleanup
        '
        Me.cmdCleanup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCleanup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCleanup.Location = New System.Drawing.Point(156, 8)
        Me.cmdCleanup.Name = "cmdCleanup"
        Me.cmdCleanup.Size = New System.Drawing.Size(75, 23)
        Me.cmdCleanup.TabIndex = 1
        Me.cmdCleanup.Text = "Cleanup"
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(324, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(240, 8)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "Close"
        '
        'txtRetainByRuns
        '
        Me.txtRetainByRuns.Location = New System.Drawing.Point(177, 50)
        Me.txtRetainByRuns.Name = "txtRetainByRuns"
        Me.txtRetainByRuns.Size = New System.Drawing.Size(39, 21)
        Me.txtRetainByRuns.TabIndex = 15
        Me.txtRetainByRuns.Text = "7"
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(4, 4)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(315, 40)
        Me.BannerLabel.TabIndex = 11
        Me.BannerLabel.Text = "Select the cleanup option and retained records count."
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdCleanup)
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdClose)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 152)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(324, 36)
        Me.ActionPanel.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Perform cleanup based on"
        '
        'rdbRetainByRuns
        '
        Me.rdbRetainByRuns.AutoSize = True
        Me.rdbRetainByRuns.Checked = True
        Me.rdbRetainByRuns.Location = New System.Drawing.Point(151, 54)
        Me.rdbRetainByRuns.Name = "rdbRetainByRuns"
        Me.rdbRetainByRuns.Size = New System.Drawing.Size(14, 13)
        Me.rdbRetainByRuns.TabIndex = 23
        Me.rdbRetainByRuns.TabStop = True
        Me.rdbRetainByRuns.UseVisualStyleBackColor = True
        '
        'rdbRetainByDays
        '
        Me.rdbRetainByDays.AutoSize = True
        Me.rdbRetainByDays.Location = New System.Drawing.Point(151, 82)
        Me.rdbRetainByDays.Name = "rdbRetainByDays"
        Me.rdbRetainByDays.Size = New System.Drawing.Size(14, 13)
        Me.rdbRetainByDays.TabIndex = 24
        Me.rdbRetainByDays.TabStop = True
        Me.rdbRetainByDays.UseVisualStyleBackColor = True
        '
        'CleanupHistoryDialog
        '
        Me.AcceptButton = Me.cmdCleanup
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(324, 188)
        Me.Controls.Add(Me.rdbRetainByDays)
        Me.Controls.Add(Me.rdbRetainByRuns)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTaskName)
        Me.Controls.Add(Me.lblRetainByDays)
        Me.Controls.Add(Me.lblRetainByRuns)
        Me.Controls.Add(Me.Seperator2)
        Me.Controls.Add(Me.CleanupProgress)
        Me.Controls.Add(Me.txtRetainByDays)
        Me.Controls.Add(Me.txtRetainByRuns)
        Me.Controls.Add(Me.BannerLabel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TaskHistoryCleaner"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cleanup Task History"
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents lblRetainByDays As System.Windows.Forms.Label
    Friend WithEvents lblRetainByRuns As System.Windows.Forms.Label
    Friend WithEvents Seperator2 As System.Windows.Forms.GroupBox
    Friend WithEvents CleanupProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents txtRetainByDays As System.Windows.Forms.TextBox
    Friend WithEvents cmdCleanup As System.Windows.Forms.Button
    Friend WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents txtRetainByRuns As System.Windows.Forms.TextBox
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rdbRetainByRuns As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRetainByDays As System.Windows.Forms.RadioButton
End Class
End Namespace
