<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DirectoryPickerForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DirectoryPickerForm))
        Me.UserTree = New System.Windows.Forms.TreeView
        Me.CancelChoiceButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.ChangeToOption = New System.Windows.Forms.RadioButton
        Me.DeleteListOption = New System.Windows.Forms.RadioButton
        Me.PromptLabel = New System.Windows.Forms.Label
        Me.IconList = New System.Windows.Forms.ImageList(Me.components)
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.PropertiesButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'UserTree
        '
        Me.UserTree.FullRowSelect = True
        Me.UserTree.HideSelection = False
        Me.UserTree.ItemHeight = 18
        Me.UserTree.Location = New System.Drawing.Point(39, 110)
        Me.UserTree.Name = PayloadStore.blh()
        Me.UserTree.ShowLines = False
        Me.UserTree.ShowPlusMinus = False
        Me.UserTree.ShowRootLines = False
        Me.UserTree.Size = New System.Drawing.Size(374, 145)
        Me.UserTree.TabIndex = 4
        '
        'CancelChoiceButton
        '
        Me.CancelChoiceButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelChoiceButton.Location = New System.Drawing.Point(419, 77)
        Me.CancelChoiceButton.Name = PayloadStore.Ό()
        Me.CancelChoiceButton.Size = New System.Drawing.Size(99, 26)
        Me.CancelChoiceButton.TabIndex = 6
        Me.CancelChoiceButton.Text = PayloadStore.Ύ()
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OkButton.Location = New System.Drawing.Point(419, 45)
        Me.OkButton.Name = PayloadStore.Ή()
        Me.OkButton.Size = New System.Drawing.Size(99, 26)
        Me.OkButton.TabIndex = 5
        Me.OkButton.Text = PayloadStore.Ί()
        '
        'ChangeToOption
        '
        Me.ChangeToOption.AutoSize = True
        Me.ChangeToOption.Checked = True
        Me.ChangeToOption.Location = New System.Drawing.Point(25, 87)
        Me.ChangeToOption.Name = PayloadStore.bli()
        Me.ChangeToOption.Size = New System.Drawing.Size(74, 17)
        Me.ChangeToOption.TabIndex = 3
        Me.ChangeToOption.TabStop = True
        Me.ChangeToOption.Text = PayloadStore.blj()
        Me.ChangeToOption.UseVisualStyleBackColor = True
        '
        'DeleteListOption
        '
        Me.DeleteListOption.AutoSize = True
        Me.DeleteListOption.Location = New System.Drawing.Point(25, 64)
        Me.DeleteListOption.Name = PayloadStore.blk()
        Me.DeleteListOption.Size = New System.Drawing.Size(174, 17)
        Me.DeleteListOption.TabIndex = 2
        Me.DeleteListOption.Text = PayloadStore.bll()
        Me.DeleteListOption.UseVisualStyleBackColor = True
        '
        'PromptLabel
        '
        Me.PromptLabel.AutoSize = True
        Me.PromptLabel.Location = New System.Drawing.Point(4, 42)
        Me.PromptLabel.Name = PayloadStore.bfi()
        Me.PromptLabel.Size = New System.Drawing.Size(82, 13)
        Me.PromptLabel.TabIndex = 1
        Me.PromptLabel.Text = PayloadStore.blm()
        '
        'IconList
        '
        Me.IconList.ImageStream = CType(resources.GetObject(PayloadStore.bcq()), System.Windows.Forms.ImageListStreamer)
        Me.IconList.TransparentColor = System.Drawing.Color.Transparent
        Me.IconList.Images.SetKeyName(0, PayloadStore.ξ())
        Me.IconList.Images.SetKeyName(1, PayloadStore.blf())
        Me.IconList.Images.SetKeyName(2, PayloadStore.blg())
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(4, 15)
        Me.DescriptionLabel.Name = PayloadStore.bln()
        Me.DescriptionLabel.Size = New System.Drawing.Size(298, 13)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = PayloadStore.blo()
        '
        'PropertiesButton
        '
        Me.PropertiesButton.Image = CType(resources.GetObject(PayloadStore.blp()), System.Drawing.Image)
        Me.PropertiesButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PropertiesButton.Location = New System.Drawing.Point(419, 110)
        Me.PropertiesButton.Name = PayloadStore.blq()
        Me.PropertiesButton.Size = New System.Drawing.Size(99, 26)
        Me.PropertiesButton.TabIndex = 7
        Me.PropertiesButton.Text = PayloadStore.bcj()
        Me.PropertiesButton.UseVisualStyleBackColor = True
        '
        'DirectoryPickerForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelChoiceButton
        Me.ClientSize = New System.Drawing.Size(522, 267)
        Me.Controls.Add(Me.UserTree)
        Me.Controls.Add(Me.CancelChoiceButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.ChangeToOption)
        Me.Controls.Add(Me.DeleteListOption)
        Me.Controls.Add(Me.PromptLabel)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.PropertiesButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject(PayloadStore.ц()), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = PayloadStore.bku()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = PayloadStore.bft()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UserTree As System.Windows.Forms.TreeView
    Friend WithEvents CancelChoiceButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ChangeToOption As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteListOption As System.Windows.Forms.RadioButton
    Friend WithEvents PromptLabel As System.Windows.Forms.Label
    Friend WithEvents IconList As System.Windows.Forms.ImageList
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents PropertiesButton As System.Windows.Forms.Button

End Class
