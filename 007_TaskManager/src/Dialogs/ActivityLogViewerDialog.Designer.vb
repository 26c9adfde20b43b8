Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivityLogViewerDialog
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ActivityLogViewerDialog))
        Me.txtElapsedTime = New System.Windows.Forms.Label
        Me.lblElapsedTime = New System.Windows.Forms.Label
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.cmdPrevious = New System.Windows.Forms.Button
        Me.ActivityLogImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.txtStartTime = New System.Windows.Forms.Label
        Me.lblStartTime = New System.Windows.Forms.Label
        Me.txtTaskName = New System.Windows.Forms.Label
        Me.lblTaskName = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.TaskActivityPageContainer = New System.Windows.Forms.TabControl
        Me.txtEndTime = New System.Windows.Forms.Label
        Me.lblEndTime = New System.Windows.Forms.Label
        Me.MasterPanel = New System.Windows.Forms.Panel
        Me.txtRemarks = New System.Windows.Forms.Label
        Me.lblRemarks = New System.Windows.Forms.Label
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.StandardToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveButton = New System.Windows.Forms.Button
        Me.ActivitySaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenLogFolderButton = New System.Windows.Forms.Button
        Me.BannerPanel.SuspendLayout()
        Me.MasterPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtElapsedTime
        '
        Me.txtElapsedTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtElapsedTime.Location = New System.Drawing.Point(610, 33)
        Me.txtElapsedTime.Name = My.q.blc()
        Me.txtElapsedTime.Size = New System.Drawing.Size(94, 19)
        Me.txtElapsedTime.TabIndex = 23
        '
        'lblElapsedTime
        '
        Me.lblElapsedTime.AutoSize = True
        Me.lblElapsedTime.Location = New System.Drawing.Point(518, 33)
        Me.lblElapsedTime.Name = My.q.bld()
        Me.lblElapsedTime.Size = New System.Drawing.Size(80, 15)
        Me.lblElapsedTime.TabIndex = 22
        Me.lblElapsedTime.Text = My.q.ble()
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Sep1.Location = New System.Drawing.Point(0, 0)
        Me.Sep1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Sep1.Name = My.q.xp()
        Me.Sep1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Sep1.Size = New System.Drawing.Size(920, 4)
        Me.Sep1.TabIndex = 21
        Me.Sep1.TabStop = False
        '
        'cmdPrevious
        '
        Me.cmdPrevious.ImageIndex = 3
        Me.cmdPrevious.ImageList = Me.ActivityLogImageList
        Me.cmdPrevious.Location = New System.Drawing.Point(714, 46)
        Me.cmdPrevious.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdPrevious.Name = My.q.blf()
        Me.cmdPrevious.Size = New System.Drawing.Size(28, 27)
        Me.cmdPrevious.TabIndex = 20
        Me.StandardToolTip.SetToolTip(Me.cmdPrevious, My.q.blg())
        '
        'ActivityLogImageList
        '
        Me.ActivityLogImageList.ImageStream = CType(resources.GetObject(My.q.blh()), System.Windows.Forms.ImageListStreamer)
        Me.ActivityLogImageList.TransparentColor = System.Drawing.Color.White
        Me.ActivityLogImageList.Images.SetKeyName(0, "")
        Me.ActivityLogImageList.Images.SetKeyName(1, "")
        Me.ActivityLogImageList.Images.SetKeyName(2, My.q.ays())
        Me.ActivityLogImageList.Images.SetKeyName(3, My.q.ayr())
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(827, 612)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdClose.Name = My.q.avs()
        Me.cmdClose.Size = New System.Drawing.Size(87, 26)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = My.q.ani()
        '
        'cmdNext
        '
        Me.cmdNext.ImageIndex = 2
        Me.cmdNext.ImageList = Me.ActivityLogImageList
        Me.cmdNext.Location = New System.Drawing.Point(714, 9)
        Me.cmdNext.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdNext.Name = My.q.bli()
        Me.cmdNext.Size = New System.Drawing.Size(28, 27)
        Me.cmdNext.TabIndex = 19
        Me.StandardToolTip.SetToolTip(Me.cmdNext, My.q.blj())
        '
        'txtStartTime
        '
        Me.txtStartTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtStartTime.Location = New System.Drawing.Point(92, 33)
        Me.txtStartTime.Name = My.q.blk()
        Me.txtStartTime.Size = New System.Drawing.Size(168, 19)
        Me.txtStartTime.TabIndex = 14
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.Location = New System.Drawing.Point(5, 33)
        Me.lblStartTime.Name = My.q.zh()
        Me.lblStartTime.Size = New System.Drawing.Size(64, 15)
        Me.lblStartTime.TabIndex = 13
        Me.lblStartTime.Text = My.q.bll()
        '
        'txtTaskName
        '
        Me.txtTaskName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtTaskName.Location = New System.Drawing.Point(92, 9)
        Me.txtTaskName.Name = My.q.blm()
        Me.txtTaskName.Size = New System.Drawing.Size(612, 19)
        Me.txtTaskName.TabIndex = 12
        '
        'lblTaskName
        '
        Me.lblTaskName.AutoSize = True
        Me.lblTaskName.Location = New System.Drawing.Point(5, 9)
        Me.lblTaskName.Name = My.q.awm()
        Me.lblTaskName.Size = New System.Drawing.Size(68, 15)
        Me.lblTaskName.TabIndex = 11
        Me.lblTaskName.Text = My.q.bln()
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BannerPanel.Name = My.q.xz()
        Me.BannerPanel.Padding = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.BannerPanel.Size = New System.Drawing.Size(924, 41)
        Me.BannerPanel.TabIndex = 4
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = My.q.xw()
        Me.BannerLabel.Size = New System.Drawing.Size(912, 29)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = My.q.blo()
        '
        'TaskActivityPageContainer
        '
        Me.TaskActivityPageContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskActivityPageContainer.Location = New System.Drawing.Point(5, 0)
        Me.TaskActivityPageContainer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TaskActivityPageContainer.Name = My.q.blp()
        Me.TaskActivityPageContainer.SelectedIndex = 0
        Me.TaskActivityPageContainer.ShowToolTips = True
        Me.TaskActivityPageContainer.Size = New System.Drawing.Size(910, 484)
        Me.TaskActivityPageContainer.TabIndex = 0
        '
        'txtEndTime
        '
        Me.txtEndTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtEndTime.Location = New System.Drawing.Point(341, 33)
        Me.txtEndTime.Name = My.q.blq()
        Me.txtEndTime.Size = New System.Drawing.Size(168, 19)
        Me.txtEndTime.TabIndex = 18
        '
        'lblEndTime
        '
        Me.lblEndTime.AutoSize = True
        Me.lblEndTime.Location = New System.Drawing.Point(271, 33)
        Me.lblEndTime.Name = My.q.blr()
        Me.lblEndTime.Size = New System.Drawing.Size(60, 15)
        Me.lblEndTime.TabIndex = 17
        Me.lblEndTime.Text = My.q.bls()
        '
        'MasterPanel
        '
        Me.MasterPanel.Controls.Add(Me.txtElapsedTime)
        Me.MasterPanel.Controls.Add(Me.lblElapsedTime)
        Me.MasterPanel.Controls.Add(Me.Sep1)
        Me.MasterPanel.Controls.Add(Me.cmdPrevious)
        Me.MasterPanel.Controls.Add(Me.cmdNext)
        Me.MasterPanel.Controls.Add(Me.txtEndTime)
        Me.MasterPanel.Controls.Add(Me.lblEndTime)
        Me.MasterPanel.Controls.Add(Me.txtRemarks)
        Me.MasterPanel.Controls.Add(Me.lblRemarks)
        Me.MasterPanel.Controls.Add(Me.txtStartTime)
        Me.MasterPanel.Controls.Add(Me.lblStartTime)
        Me.MasterPanel.Controls.Add(Me.txtTaskName)
        Me.MasterPanel.Controls.Add(Me.lblTaskName)
        Me.MasterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MasterPanel.Location = New System.Drawing.Point(2, 0)
        Me.MasterPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MasterPanel.Name = My.q.blt()
        Me.MasterPanel.Size = New System.Drawing.Size(920, 83)
        Me.MasterPanel.TabIndex = 1
        '
        'txtRemarks
        '
        Me.txtRemarks.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtRemarks.Location = New System.Drawing.Point(92, 56)
        Me.txtRemarks.Name = My.q.blu()
        Me.txtRemarks.Size = New System.Drawing.Size(612, 18)
        Me.txtRemarks.TabIndex = 16
        '
        'lblRemarks
        '
        Me.lblRemarks.AutoSize = True
        Me.lblRemarks.Location = New System.Drawing.Point(5, 56)
        Me.lblRemarks.Name = My.q.blv()
        Me.lblRemarks.Size = New System.Drawing.Size(55, 15)
        Me.lblRemarks.TabIndex = 15
        Me.lblRemarks.Text = My.q.blw()
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.DetailPanel)
        Me.ContainerPanel.Controls.Add(Me.MasterPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 41)
        Me.ContainerPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ContainerPanel.Name = My.q.bap()
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ContainerPanel.Size = New System.Drawing.Size(924, 571)
        Me.ContainerPanel.TabIndex = 5
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.TaskActivityPageContainer)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(2, 83)
        Me.DetailPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DetailPanel.Name = My.q.bfc()
        Me.DetailPanel.Padding = New System.Windows.Forms.Padding(5, 0, 5, 4)
        Me.DetailPanel.Size = New System.Drawing.Size(920, 488)
        Me.DetailPanel.TabIndex = 2
        '
        'SaveButton
        '
        Me.SaveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveButton.Location = New System.Drawing.Point(9, 612)
        Me.SaveButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SaveButton.Name = My.q.aur()
        Me.SaveButton.Size = New System.Drawing.Size(111, 26)
        Me.SaveButton.TabIndex = 8
        Me.SaveButton.Text = My.q.blx()
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'ActivitySaveFileDialog
        '
        Me.ActivitySaveFileDialog.Filter = My.q.aut()
        Me.ActivitySaveFileDialog.Title = My.q.auu()
        '
        'OpenLogFolderButton
        '
        Me.OpenLogFolderButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OpenLogFolderButton.Location = New System.Drawing.Point(127, 612)
        Me.OpenLogFolderButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OpenLogFolderButton.Name = My.q.bly()
        Me.OpenLogFolderButton.Size = New System.Drawing.Size(135, 26)
        Me.OpenLogFolderButton.TabIndex = 9
        Me.OpenLogFolderButton.Text = My.q.blz()
        Me.OpenLogFolderButton.UseVisualStyleBackColor = True
        '
        'ActivityLogViewerDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(924, 653)
        Me.Controls.Add(Me.OpenLogFolderButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font(My.q.bma(), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject(My.q.aln()), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(760, 505)
        Me.Name = My.q.bmb()
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 41)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = My.q.qc()
        Me.BannerPanel.ResumeLayout(False)
        Me.MasterPanel.ResumeLayout(False)
        Me.MasterPanel.PerformLayout()
        Me.ContainerPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtElapsedTime As System.Windows.Forms.Label
    Friend WithEvents lblElapsedTime As System.Windows.Forms.Label
    Friend WithEvents Sep1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPrevious As System.Windows.Forms.Button
    Friend WithEvents ActivityLogImageList As System.Windows.Forms.ImageList
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents txtStartTime As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents txtTaskName As System.Windows.Forms.Label
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents TaskActivityPageContainer As System.Windows.Forms.TabControl
    Friend WithEvents txtEndTime As System.Windows.Forms.Label
    Friend WithEvents lblEndTime As System.Windows.Forms.Label
    Friend WithEvents MasterPanel As System.Windows.Forms.Panel
    Friend WithEvents txtRemarks As System.Windows.Forms.Label
    Friend WithEvents lblRemarks As System.Windows.Forms.Label
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents StandardToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents ActivitySaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenLogFolderButton As System.Windows.Forms.Button
End Class
End Namespace
