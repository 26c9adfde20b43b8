Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OneDriveNewTaskDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OneDriveNewTaskDialog))
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.TaskOptionPanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OneDriveBatchButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OneDriveExplorerButton = New System.Windows.Forms.Button()
        Me.TaskTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BannerPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContainerPanel.SuspendLayout()
        Me.TaskOptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(3, 4)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(535, 32)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "This wizard will help you create a new task to upload files/folders to a OneDrive" &
    " Account."
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerPanel.Controls.Add(Me.PictureBox1)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(5, 5)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(613, 50)
        Me.BannerPanel.TabIndex = 45
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = My.Resources.OneDrive2
        Me.PictureBox1.Location = New System.Drawing.Point(564, 1)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.TaskOptionPanel)
        Me.ContainerPanel.Controls.Add(Me.BannerPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(623, 270)
        Me.ContainerPanel.TabIndex = 0
        '
        'TaskOptionPanel
        '
        Me.TaskOptionPanel.Controls.Add(Me.GroupBox1)
        Me.TaskOptionPanel.Controls.Add(Me.Label3)
        Me.TaskOptionPanel.Controls.Add(Me.Label2)
        Me.TaskOptionPanel.Controls.Add(Me.OneDriveBatchButton)
        Me.TaskOptionPanel.Controls.Add(Me.Label1)
        Me.TaskOptionPanel.Controls.Add(Me.OneDriveExplorerButton)
        Me.TaskOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskOptionPanel.Location = New System.Drawing.Point(5, 55)
        Me.TaskOptionPanel.Name = "TaskOptionPanel"
        Me.TaskOptionPanel.Size = New System.Drawing.Size(613, 210)
        Me.TaskOptionPanel.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(343, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 2)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(342, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Select the category of files that you would like to upload to the OneDrive:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(88, 139)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(514, 34)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'OneDriveBatchButton
        '
        Me.OneDriveBatchButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OneDriveBatchButton.Image = My.Resources.plain
        Me.OneDriveBatchButton.Location = New System.Drawing.Point(7, 120)
        Me.OneDriveBatchButton.Name = "OneDriveBatchButton"
        Me.OneDriveBatchButton.Size = New System.Drawing.Size(75, 82)
        Me.OneDriveBatchButton.TabIndex = 1
        Me.OneDriveBatchButton.Text = "Task Batch"
        Me.OneDriveBatchButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.OneDriveBatchButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(88, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(514, 30)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Files and folders are uploaded directly from or to dedicated paths, specified in " &
    "the Windows Explorer format."
        '
        'OneDriveExplorerButton
        '
        Me.OneDriveExplorerButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OneDriveExplorerButton.Image = My.Resources.Lib2
        Me.OneDriveExplorerButton.Location = New System.Drawing.Point(7, 32)
        Me.OneDriveExplorerButton.Name = "OneDriveExplorerButton"
        Me.OneDriveExplorerButton.Size = New System.Drawing.Size(75, 82)
        Me.OneDriveExplorerButton.TabIndex = 0
        Me.OneDriveExplorerButton.Text = "Explorer Path"
        Me.OneDriveExplorerButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.OneDriveExplorerButton.UseVisualStyleBackColor = True
        '
        'TaskTypeImageList
        '
        Me.TaskTypeImageList.ImageStream = CType(resources.GetObject("TaskTypeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TaskTypeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TaskTypeImageList.Images.SetKeyName(0, "")
        Me.TaskTypeImageList.Images.SetKeyName(1, "")
        '
        'OneDriveNewTaskDialog
        '
        Me.AcceptButton = Me.OneDriveExplorerButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 270)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OneDriveNewTaskDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "OneDrive Task Wizard"
        Me.BannerPanel.ResumeLayout(False)
        Me.BannerPanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContainerPanel.ResumeLayout(False)
        Me.TaskOptionPanel.ResumeLayout(False)
        Me.TaskOptionPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BannerLabel As Label
    Friend WithEvents BannerPanel As Panel
    Friend WithEvents ContainerPanel As Panel
    Friend WithEvents TaskTypeImageList As ImageList
    Friend WithEvents TaskOptionPanel As Panel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents OneDriveBatchButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents OneDriveExplorerButton As Button
    Friend WithEvents PictureBox1 As PictureBox
End Class
End Namespace
