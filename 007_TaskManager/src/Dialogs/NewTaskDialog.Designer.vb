Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewTaskDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewTaskDialog))
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.TaskOptionPanel = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Advanced = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblBulkDescription = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SiteOption = New System.Windows.Forms.RadioButton()
        Me.listOption = New System.Windows.Forms.RadioButton()
        Me.siteCollOption = New System.Windows.Forms.RadioButton()
        Me.FolderOption = New System.Windows.Forms.RadioButton()
        Me.TaskTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.TaskOptionPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Font = New System.Drawing.Font(My.Resources.Tahoma, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType((0), Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(459, 31)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = My.Resources.NewScheduleDialog
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(384, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = My.Resources.Cancel
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(5, 5)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(459, 31)
        Me.BannerPanel.TabIndex = 45
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(304, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = My.Resources.OK
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(5, 241)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(459, 32)
        Me.ActionPanel.TabIndex = 43
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.TaskOptionPanel)
        Me.ContainerPanel.Controls.Add(Me.BannerPanel)
        Me.ContainerPanel.Controls.Add(Me.ActionPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(469, 278)
        Me.ContainerPanel.TabIndex = 1
        '
        'TaskOptionPanel
        '
        Me.TaskOptionPanel.Controls.Add(Me.GroupBox2)
        Me.TaskOptionPanel.Controls.Add(Me.Advanced)
        Me.TaskOptionPanel.Controls.Add(Me.GroupBox1)
        Me.TaskOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskOptionPanel.Location = New System.Drawing.Point(5, 36)
        Me.TaskOptionPanel.Name = "TaskOptionPanel"
        Me.TaskOptionPanel.Size = New System.Drawing.Size(459, 205)
        Me.TaskOptionPanel.TabIndex = 46
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(5, 341)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(449, 10)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        '
        'Advanced
        '
        Me.Advanced.AutoSize = True
        Me.Advanced.Font = New System.Drawing.Font(My.Resources.Tahoma, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType((0), Byte))
        Me.Advanced.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Advanced.Location = New System.Drawing.Point(496, 132)
        Me.Advanced.Name = "Advanced"
        Me.Advanced.Size = New System.Drawing.Size(63, 13)
        Me.Advanced.TabIndex = 12
        Me.Advanced.Text = "Advanced"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Panel3)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(449, 198)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(350, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Please select the type of tasks that will be performed as part of this job"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblBulkDescription)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.SiteOption)
        Me.Panel3.Controls.Add(Me.listOption)
        Me.Panel3.Controls.Add(Me.siteCollOption)
        Me.Panel3.Controls.Add(Me.FolderOption)
        Me.Panel3.Location = New System.Drawing.Point(5, 37)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(435, 159)
        Me.Panel3.TabIndex = 11
        '
        'lblBulkDescription
        '
        Me.lblBulkDescription.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBulkDescription.Location = New System.Drawing.Point(22, 25)
        Me.lblBulkDescription.Name = "lblBulkDescription"
        Me.lblBulkDescription.Size = New System.Drawing.Size(413, 132)
        Me.lblBulkDescription.TabIndex = 2
        Me.lblBulkDescription.Text = resources.GetString("lblBulkDescription.Text")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(My.Resources.Tahoma, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType((0), Byte))
        Me.Label1.Location = New System.Drawing.Point(19, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Task types"
        '
        'SiteOption
        '
        Me.SiteOption.AutoSize = True
        Me.SiteOption.Font = New System.Drawing.Font(My.Resources.Tahoma, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType((0), Byte))
        Me.SiteOption.Location = New System.Drawing.Point(176, 3)
        Me.SiteOption.Name = "SiteOption"
        Me.SiteOption.Size = New System.Drawing.Size(53, 17)
        Me.SiteOption.TabIndex = 12
        Me.SiteOption.Tag = "Site"
        Me.SiteOption.Text = "Site(s)"
        Me.SiteOption.UseVisualStyleBackColor = True
        '
        'listOption
        '
        Me.listOption.AutoSize = True
        Me.listOption.Font = New System.Drawing.Font(My.Resources.Tahoma, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType((0), Byte))
        Me.listOption.Location = New System.Drawing.Point(235, 3)
        Me.listOption.Name = "listOption"
        Me.listOption.Size = New System.Drawing.Size(90, 17)
        Me.listOption.TabIndex = 10
        Me.listOption.Tag = "List"
        Me.listOption.Text = "List/Library(s)"
        Me.listOption.UseVisualStyleBackColor = True
        '
        'siteCollOption
        '
        Me.siteCollOption.AutoSize = True
        Me.siteCollOption.Checked = True
        Me.siteCollOption.Font = New System.Drawing.Font(My.Resources.Tahoma, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType((0), Byte))
        Me.siteCollOption.Location = New System.Drawing.Point(73, 3)
        Me.siteCollOption.Name = "siteCollOption"
        Me.siteCollOption.Size = New System.Drawing.Size(97, 17)
        Me.siteCollOption.TabIndex = 11
        Me.siteCollOption.TabStop = True
        Me.siteCollOption.Tag = "Site Collection"
        Me.siteCollOption.Text = "Site Collection(s)"
        Me.siteCollOption.UseVisualStyleBackColor = True
        '
        'FolderOption
        '
        Me.FolderOption.AutoSize = True
        Me.FolderOption.Font = New System.Drawing.Font(My.Resources.Tahoma, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType((0), Byte))
        Me.FolderOption.Location = New System.Drawing.Point(331, 3)
        Me.FolderOption.Name = "FolderOption"
        Me.FolderOption.Size = New System.Drawing.Size(59, 17)
        Me.FolderOption.TabIndex = 5
        Me.FolderOption.Tag = "Folder"
        Me.FolderOption.Text = "Folder(s)"
        Me.FolderOption.UseVisualStyleBackColor = True
        '
        'TaskTypeImageList
        '
        Me.TaskTypeImageList.ImageStream = CType(resources.GetObject("TaskTypeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TaskTypeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TaskTypeImageList.Images.SetKeyName(0, "")
        Me.TaskTypeImageList.Images.SetKeyName(1, "")
        '
        'NewTaskDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(469, 278)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Font = New System.Drawing.Font(My.Resources.Tahoma, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType((0), Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewTaskDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create New Task"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.TaskOptionPanel.ResumeLayout(False)
        Me.TaskOptionPanel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskTypeImageList As System.Windows.Forms.ImageList
    Friend WithEvents TaskOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents SiteOption As System.Windows.Forms.RadioButton
    Friend WithEvents listOption As System.Windows.Forms.RadioButton
    Friend WithEvents siteCollOption As System.Windows.Forms.RadioButton
    Friend WithEvents FolderOption As System.Windows.Forms.RadioButton
    Friend WithEvents Advanced As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblBulkDescription As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
