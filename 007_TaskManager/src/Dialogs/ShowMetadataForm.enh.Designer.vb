Imports System.ComponentModel
Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowMetadataForm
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowMetadataForm))
        Me.BodyPanel = New System.Windows.Forms.Panel()
        Me.MetadataDataGridView = New System.Windows.Forms.DataGridView()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BackButton = New System.Windows.Forms.Button()
        Me.Close_Button = New System.Windows.Forms.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.StandardToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.BatchPage = New System.Windows.Forms.Panel()
        Me.MetadataPanel = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SheetNameLabel = New System.Windows.Forms.Label()
        Me.SheetNameCaptionLabel = New System.Windows.Forms.Label()
        Me.FileNameLabel = New System.Windows.Forms.Label()
        Me.FileNameCaptionLabel = New System.Windows.Forms.Label()
        Me.ButtonRecalculate = New System.Windows.Forms.Button()
        Me.lbTotal = New System.Windows.Forms.Label()
        Me.TotalSizeToMigrateLabel = New System.Windows.Forms.Label()
        Me.BodyPanel.SuspendLayout()
        CType(Me.MetadataDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BatchPage.SuspendLayout()
        Me.MetadataPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BodyPanel
        '
        Me.BodyPanel.Controls.Add(Me.MetadataDataGridView)
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyPanel.Location = New System.Drawing.Point(0, 49)
        Me.BodyPanel.Name = "BodyPanel"
        Me.BodyPanel.Padding = New System.Windows.Forms.Padding(10, 10, 10, 4)
        Me.BodyPanel.Size = New System.Drawing.Size(742, 494)
        Me.BodyPanel.TabIndex = 0
        '
        'MetadataDataGridView
        '
        Me.MetadataDataGridView.AllowUserToAddRows = False
        Me.MetadataDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MetadataDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.MetadataDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MetadataDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.MetadataDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.MetadataDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataDataGridView.DefaultCellStyle = DataGridViewCellStyle3
        Me.MetadataDataGridView.GridColor = System.Drawing.SystemColors.Control
        Me.MetadataDataGridView.Location = New System.Drawing.Point(10, -1)
        Me.MetadataDataGridView.Margin = New System.Windows.Forms.Padding(0)
        Me.MetadataDataGridView.MultiSelect = False
        Me.MetadataDataGridView.Name = "MetadataDataGridView"
        Me.MetadataDataGridView.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.MetadataDataGridView.RowHeadersVisible = False
        Me.MetadataDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.MetadataDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MetadataDataGridView.Size = New System.Drawing.Size(722, 492)
        Me.MetadataDataGridView.StandardTab = True
        Me.MetadataDataGridView.TabIndex = 2
        '
        'NextButton
        '
        Me.NextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NextButton.Enabled = False
        Me.NextButton.ImageIndex = 0
        Me.NextButton.ImageList = Me.ButtonImageList
        Me.NextButton.Location = New System.Drawing.Point(571, 10)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(24, 24)
        Me.NextButton.TabIndex = 3
        Me.StandardToolTip.SetToolTip(Me.NextButton, "Next Page")
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.White
        Me.ButtonImageList.Images.SetKeyName(0, "17-circle-arrow-right-large.png")
        Me.ButtonImageList.Images.SetKeyName(1, "367.png")
        '
        'BackButton
        '
        Me.BackButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BackButton.Enabled = False
        Me.BackButton.ImageIndex = 1
        Me.BackButton.ImageList = Me.ButtonImageList
        Me.BackButton.Location = New System.Drawing.Point(541, 10)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(24, 24)
        Me.BackButton.TabIndex = 2
        Me.StandardToolTip.SetToolTip(Me.BackButton, "Previous Page")
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'Close_Button
        '
        Me.Close_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Close_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close_Button.Location = New System.Drawing.Point(658, 548)
        Me.Close_Button.Name = "Close_Button"
        Me.Close_Button.Size = New System.Drawing.Size(75, 23)
        Me.Close_Button.TabIndex = 0
        Me.Close_Button.Text = "Close"
        Me.Close_Button.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(601, 15)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 4
        '
        'BatchPage
        '
        Me.BatchPage.Controls.Add(Me.MetadataPanel)
        Me.BatchPage.Controls.Add(Me.SheetNameLabel)
        Me.BatchPage.Controls.Add(Me.SheetNameCaptionLabel)
        Me.BatchPage.Controls.Add(Me.FileNameLabel)
        Me.BatchPage.Controls.Add(Me.FileNameCaptionLabel)
        Me.BatchPage.Controls.Add(Me.BackButton)
        Me.BatchPage.Controls.Add(Me.StatusLabel)
        Me.BatchPage.Controls.Add(Me.NextButton)
        Me.BatchPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.BatchPage.Location = New System.Drawing.Point(0, 0)
        Me.BatchPage.Name = "BatchPage"
        Me.BatchPage.Size = New System.Drawing.Size(742, 49)
        Me.BatchPage.TabIndex = 5
        '
        'MetadataPanel
        '
        Me.MetadataPanel.Controls.Add(Me.Label4)
        Me.MetadataPanel.Controls.Add(Me.Label2)
        Me.MetadataPanel.Location = New System.Drawing.Point(8, 1)
        Me.MetadataPanel.Name = "MetadataPanel"
        Me.MetadataPanel.Size = New System.Drawing.Size(118, 42)
        Me.MetadataPanel.TabIndex = 9
        Me.MetadataPanel.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Metadata Sheet :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Metadata Excel file :"
        '
        'SheetNameLabel
        '
        Me.SheetNameLabel.AutoSize = True
        Me.SheetNameLabel.Location = New System.Drawing.Point(130, 29)
        Me.SheetNameLabel.Name = "SheetNameLabel"
        Me.SheetNameLabel.Size = New System.Drawing.Size(32, 13)
        Me.SheetNameLabel.TabIndex = 8
        Me.SheetNameLabel.Text = "None"
        '
        'SheetNameCaptionLabel
        '
        Me.SheetNameCaptionLabel.AutoSize = True
        Me.SheetNameCaptionLabel.Location = New System.Drawing.Point(11, 28)
        Me.SheetNameCaptionLabel.Name = "SheetNameCaptionLabel"
        Me.SheetNameCaptionLabel.Size = New System.Drawing.Size(97, 13)
        Me.SheetNameCaptionLabel.TabIndex = 7
        Me.SheetNameCaptionLabel.Text = "File content sheet:"
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoEllipsis = True
        Me.FileNameLabel.Location = New System.Drawing.Point(128, 8)
        Me.FileNameLabel.Name = "FileNameLabel"
        Me.FileNameLabel.Size = New System.Drawing.Size(410, 13)
        Me.FileNameLabel.TabIndex = 6
        Me.FileNameLabel.Text = "None"
        '
        'FileNameCaptionLabel
        '
        Me.FileNameCaptionLabel.AutoSize = True
        Me.FileNameCaptionLabel.Location = New System.Drawing.Point(12, 7)
        Me.FileNameCaptionLabel.Name = "FileNameCaptionLabel"
        Me.FileNameCaptionLabel.Size = New System.Drawing.Size(84, 13)
        Me.FileNameCaptionLabel.TabIndex = 5
        Me.FileNameCaptionLabel.Text = "File content :"
        '
        'ButtonRecalculate
        '
        Me.ButtonRecalculate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonRecalculate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonRecalculate.Location = New System.Drawing.Point(8, 548)
        Me.ButtonRecalculate.Name = "ButtonRecalculate"
        Me.ButtonRecalculate.Size = New System.Drawing.Size(80, 25)
        Me.ButtonRecalculate.TabIndex = 71
        Me.ButtonRecalculate.Text = "Calculate"
        Me.ButtonRecalculate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonRecalculate.UseVisualStyleBackColor = True
        '
        'lbTotal
        '
        Me.lbTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbTotal.BackColor = System.Drawing.Color.DarkOrange
        Me.lbTotal.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTotal.ForeColor = System.Drawing.Color.White
        Me.lbTotal.Location = New System.Drawing.Point(97, 550)
        Me.lbTotal.Name = "lbTotal"
        Me.lbTotal.Size = New System.Drawing.Size(42, 21)
        Me.lbTotal.TabIndex = 70
        Me.lbTotal.Text = "0"
        Me.lbTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TotalSizeToMigrateLabel
        '
        Me.TotalSizeToMigrateLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TotalSizeToMigrateLabel.AutoEllipsis = True
        Me.TotalSizeToMigrateLabel.BackColor = System.Drawing.Color.DarkOrange
        Me.TotalSizeToMigrateLabel.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotalSizeToMigrateLabel.ForeColor = System.Drawing.Color.White
        Me.TotalSizeToMigrateLabel.Location = New System.Drawing.Point(139, 550)
        Me.TotalSizeToMigrateLabel.Name = "TotalSizeToMigrateLabel"
        Me.TotalSizeToMigrateLabel.Size = New System.Drawing.Size(191, 21)
        Me.TotalSizeToMigrateLabel.TabIndex = 69
        Me.TotalSizeToMigrateLabel.Text = "0"
        Me.TotalSizeToMigrateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ShowMetadataForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(742, 578)
        Me.Controls.Add(Me.ButtonRecalculate)
        Me.Controls.Add(Me.lbTotal)
        Me.Controls.Add(Me.TotalSizeToMigrateLabel)
        Me.Controls.Add(Me.BodyPanel)
        Me.Controls.Add(Me.BatchPage)
        Me.Controls.Add(Me.Close_Button)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(758, 409)
        Me.Name = "ShowMetadataForm"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Metadata View"
        Me.BodyPanel.ResumeLayout(False)
        CType(Me.MetadataDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BatchPage.ResumeLayout(False)
        Me.BatchPage.PerformLayout()
        Me.MetadataPanel.ResumeLayout(False)
        Me.MetadataPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Friend WithEvents Close_Button As System.Windows.Forms.Button
    Friend WithEvents MetadataDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents StandardToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents BatchPage As System.Windows.Forms.Panel
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents SheetNameLabel As System.Windows.Forms.Label
    Friend WithEvents SheetNameCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonRecalculate As System.Windows.Forms.Button
    Friend WithEvents lbTotal As System.Windows.Forms.Label
    Friend WithEvents TotalSizeToMigrateLabel As System.Windows.Forms.Label
    Friend WithEvents MetadataPanel As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
End Namespace
