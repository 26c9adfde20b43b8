Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OnPremNewTaskDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OnPremNewTaskDialog))
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.TaskOptionPanel = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.OneDriveBatchButton = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.OneDriveExplorerButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BatchModeButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ExplorerModeButton = New System.Windows.Forms.Button()
        Me.TaskTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BannerPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.TaskOptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(3, 4)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(960, 39)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = resources.GetString("BannerLabel.Text")
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(5, 5)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(1003, 47)
        Me.BannerPanel.TabIndex = 45
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.TaskOptionPanel)
        Me.ContainerPanel.Controls.Add(Me.BannerPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(1013, 282)
        Me.ContainerPanel.TabIndex = 0
        '
        'TaskOptionPanel
        '
        Me.TaskOptionPanel.Controls.Add(Me.Label16)
        Me.TaskOptionPanel.Controls.Add(Me.Label15)
        Me.TaskOptionPanel.Controls.Add(Me.Label14)
        Me.TaskOptionPanel.Controls.Add(Me.Label13)
        Me.TaskOptionPanel.Controls.Add(Me.GroupBox1)
        Me.TaskOptionPanel.Controls.Add(Me.Label10)
        Me.TaskOptionPanel.Controls.Add(Me.Label11)
        Me.TaskOptionPanel.Controls.Add(Me.OneDriveBatchButton)
        Me.TaskOptionPanel.Controls.Add(Me.Label12)
        Me.TaskOptionPanel.Controls.Add(Me.OneDriveExplorerButton)
        Me.TaskOptionPanel.Controls.Add(Me.Label3)
        Me.TaskOptionPanel.Controls.Add(Me.Label2)
        Me.TaskOptionPanel.Controls.Add(Me.BatchModeButton)
        Me.TaskOptionPanel.Controls.Add(Me.Label1)
        Me.TaskOptionPanel.Controls.Add(Me.ExplorerModeButton)
        Me.TaskOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskOptionPanel.Location = New System.Drawing.Point(5, 52)
        Me.TaskOptionPanel.Name = "TaskOptionPanel"
        Me.TaskOptionPanel.Size = New System.Drawing.Size(1003, 225)
        Me.TaskOptionPanel.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(596, 124)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(247, 13)
        Me.Label16.TabIndex = 52
        Me.Label16.Text = "One Drive With Metadata Mode"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(596, 36)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(240, 13)
        Me.Label15.TabIndex = 51
        Me.Label15.Text = "One Drive Explorer Mode"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(88, 124)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(324, 13)
        Me.Label14.TabIndex = 50
        Me.Label14.Text = "Import With Metadata Mode"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(88, 36)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(319, 13)
        Me.Label13.TabIndex = 49
        Me.Label13.Text = "Import Explorer Mode"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(503, -1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(2, 430)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Maroon
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(511, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(359, 16)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "One Drive  Batch Import With Metadata Mode"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(596, 147)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(410, 42)
        Me.Label11.TabIndex = 39
        Me.Label11.Text = "One Drive Batch Mode supports adding of files from multiple folders to a single c" & _
    "ategory"
        '
        'OneDriveBatchButton
        '
        Me.OneDriveBatchButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OneDriveBatchButton.Image = My.Resources.Resources.Image_3Untitled
        Me.OneDriveBatchButton.Location = New System.Drawing.Point(515, 122)
        Me.OneDriveBatchButton.Name = "OneDriveBatchButton"
        Me.OneDriveBatchButton.Size = New System.Drawing.Size(75, 82)
        Me.OneDriveBatchButton.TabIndex = 37
        Me.OneDriveBatchButton.Text = "One Drive Batch Mode"
        Me.OneDriveBatchButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.OneDriveBatchButton.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(596, 57)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(410, 49)
        Me.Label12.TabIndex = 38
        Me.Label12.Text = "One Drive Explorer Mode supports adding one folder to one category.Selected folde" & _
    "r will appear as a category in the mentioned category"
        '
        'OneDriveExplorerButton
        '
        Me.OneDriveExplorerButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OneDriveExplorerButton.Image = My.Resources.Resources.actionscreate
        Me.OneDriveExplorerButton.Location = New System.Drawing.Point(515, 34)
        Me.OneDriveExplorerButton.Name = "OneDriveExplorerButton"
        Me.OneDriveExplorerButton.Size = New System.Drawing.Size(75, 82)
        Me.OneDriveExplorerButton.TabIndex = 36
        Me.OneDriveExplorerButton.Text = "One Drive Explorer Mode"
        Me.OneDriveExplorerButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.OneDriveExplorerButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Maroon
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(3, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(319, 16)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Batch Import With Metadata Mode"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(88, 147)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(410, 44)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'BatchModeButton
        '
        Me.BatchModeButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BatchModeButton.Image = My.Resources.Resources.Image_3Untitled
        Me.BatchModeButton.Location = New System.Drawing.Point(7, 122)
        Me.BatchModeButton.Name = "BatchModeButton"
        Me.BatchModeButton.Size = New System.Drawing.Size(75, 82)
        Me.BatchModeButton.TabIndex = 1
        Me.BatchModeButton.Text = "Batch Mode"
        Me.BatchModeButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BatchModeButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(87, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(390, 47)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Explorer Mode mode supports adding one folder to one category.Selected folder wil" & _
    "l appear as a category in the mentioned category"
        '
        'ExplorerModeButton
        '
        Me.ExplorerModeButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ExplorerModeButton.Image = My.Resources.Resources.Lib1
        Me.ExplorerModeButton.Location = New System.Drawing.Point(7, 34)
        Me.ExplorerModeButton.Name = "ExplorerModeButton"
        Me.ExplorerModeButton.Size = New System.Drawing.Size(75, 82)
        Me.ExplorerModeButton.TabIndex = 0
        Me.ExplorerModeButton.Text = "One Drive Explorer Mode"
        Me.ExplorerModeButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ExplorerModeButton.UseVisualStyleBackColor = True
        '
        'TaskTypeImageList
        '
        Me.TaskTypeImageList.ImageStream = CType(resources.GetObject("TaskTypeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TaskTypeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TaskTypeImageList.Images.SetKeyName(0, "")
        Me.TaskTypeImageList.Images.SetKeyName(1, "")
        '
        'OnPremNewTaskDialog
        '
        Me.AcceptButton = Me.ExplorerModeButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 282)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OnPremNewTaskDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Task"
        Me.BannerPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.TaskOptionPanel.ResumeLayout(False)
        Me.TaskOptionPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskTypeImageList As System.Windows.Forms.ImageList
    Friend WithEvents TaskOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents ExplorerModeButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BatchModeButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents OneDriveBatchButton As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents OneDriveExplorerButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label

End Class
End Namespace
