Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewCategoryDialog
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
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblColor = New System.Windows.Forms.Label()
        Me.txtbxNewName = New System.Windows.Forms.TextBox()
        Me.cbNewColor = New System.Windows.Forms.ComboBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 9)
        Me.lblName.Name = My.Resources.Language.NewCategoryDialog_InitializeComponent_lblName_________
        Me.lblName.Size = New System.Drawing.Size(38, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = My.Resources.Language.NewCategoryDialog_InitializeComponent_lblName_Text
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Location = New System.Drawing.Point(12, 38)
        Me.lblColor.Name = My.Resources.Language.NewCategoryDialog_InitializeComponent_lblColor_________
        Me.lblColor.Size = New System.Drawing.Size(34, 13)
        Me.lblColor.TabIndex = 1
        Me.lblColor.Text = My.Resources.Language.NewCategoryDialog_InitializeComponent_lblColor_Text
        '
        'txtbxNewName
        '
        Me.txtbxNewName.Location = New System.Drawing.Point(57, 6)
        Me.txtbxNewName.Name = My.Resources.Language.NewCategoryDialog_InitializeComponent_txtbxNewName_________
        Me.txtbxNewName.Size = New System.Drawing.Size(165, 20)
        Me.txtbxNewName.TabIndex = 2
        '
        'cbNewColor
        '
        Me.cbNewColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbNewColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNewColor.FormattingEnabled = True
        Me.cbNewColor.Location = New System.Drawing.Point(57, 35)
        Me.cbNewColor.Name = My.Resources.Language.NewCategoryDialog_InitializeComponent_cbNewColor_________
        Me.cbNewColor.Size = New System.Drawing.Size(165, 21)
        Me.cbNewColor.TabIndex = 3
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(228, 4)
        Me.cmdOK.Name = My.Resources.Language.Modals_Export_cmdOK_________
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = My.Resources.Language.OKStr
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(228, 33)
        Me.cmdCancel.Name = My.Resources.Language.Modals_Export_cmdCancel_________
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = My.Resources.Language.CancelStr
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'NewCategoryDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(309, 66)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cbNewColor)
        Me.Controls.Add(Me.txtbxNewName)
        Me.Controls.Add(Me.lblColor)
        Me.Controls.Add(Me.lblName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = My.Resources.Language.NewCategoryDialog___________________
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = My.Resources.Language.NewCategoryDialog_InitializeComponent_______
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents txtbxNewName As System.Windows.Forms.TextBox
    Friend WithEvents cbNewColor As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
