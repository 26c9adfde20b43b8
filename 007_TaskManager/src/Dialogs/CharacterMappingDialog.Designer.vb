Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CharacterMappingDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CharacterMappingDialog))
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.BodyPanel = New System.Windows.Forms.Panel()
        Me.MappingPanel = New System.Windows.Forms.Panel()
        Me.CharacterMappingControl1 = New Pelvera.DMS.Controls.CharacterMappingControl()
        Me.MappingButtonsPanel = New System.Windows.Forms.Panel()
        Me.MappingCancel_Button = New System.Windows.Forms.Button()
        Me.MappingSave_Button = New System.Windows.Forms.Button()
        Me.CharacterMappingDetailsSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.CharacterMappingNameTextBox = New System.Windows.Forms.TextBox()
        Me.CharacterMappingNameLabel = New System.Windows.Forms.Label()
        Me.SeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.ProfilePanel = New System.Windows.Forms.Panel()
        Me.ProfilesListBox = New System.Windows.Forms.ListBox()
        Me.ProfileTitleLabel = New System.Windows.Forms.Label()
        Me.ProfileButtonsPanel = New System.Windows.Forms.Panel()
        Me.EditProfile_Button = New System.Windows.Forms.Button()
        Me.DeleteProfile_Button = New System.Windows.Forms.Button()
        Me.NewProfile_Button = New System.Windows.Forms.Button()
        Me.imgButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.NavigationPanel = New System.Windows.Forms.Panel()
        Me.Close_Button = New System.Windows.Forms.Button()
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.CharacterMappingTitleSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TitlePanel.SuspendLayout()
        Me.BodyPanel.SuspendLayout()
        Me.MappingPanel.SuspendLayout()
        Me.MappingButtonsPanel.SuspendLayout()
        Me.ProfilePanel.SuspendLayout()
        Me.ProfileButtonsPanel.SuspendLayout()
        Me.NavigationPanel.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Padding = New System.Windows.Forms.Padding(2)
        Me.TitlePanel.Size = New System.Drawing.Size(531, 38)
        Me.TitlePanel.TabIndex = 0
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleLabel.Location = New System.Drawing.Point(2, 2)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(527, 34)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "Character Mapping"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BodyPanel
        '
        Me.BodyPanel.Controls.Add(Me.MappingPanel)
        Me.BodyPanel.Controls.Add(Me.SeperatorGroupBox)
        Me.BodyPanel.Controls.Add(Me.ProfilePanel)
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyPanel.Location = New System.Drawing.Point(0, 41)
        Me.BodyPanel.Name = "BodyPanel"
        Me.BodyPanel.Padding = New System.Windows.Forms.Padding(2)
        Me.BodyPanel.Size = New System.Drawing.Size(531, 249)
        Me.BodyPanel.TabIndex = 1
        '
        'MappingPanel
        '
        Me.MappingPanel.Controls.Add(Me.CharacterMappingControl1)
        Me.MappingPanel.Controls.Add(Me.MappingButtonsPanel)
        Me.MappingPanel.Controls.Add(Me.CharacterMappingDetailsSeperatorGroupBox)
        Me.MappingPanel.Controls.Add(Me.CharacterMappingNameTextBox)
        Me.MappingPanel.Controls.Add(Me.CharacterMappingNameLabel)
        Me.MappingPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MappingPanel.Location = New System.Drawing.Point(188, 2)
        Me.MappingPanel.Name = "MappingPanel"
        Me.MappingPanel.Size = New System.Drawing.Size(341, 245)
        Me.MappingPanel.TabIndex = 1
        '
        'CharacterMappingControl1
        '
        Me.CharacterMappingControl1.Editable = True
        Me.CharacterMappingControl1.Enabled = False
        Me.ErrorProvider1.SetIconAlignment(Me.CharacterMappingControl1, System.Windows.Forms.ErrorIconAlignment.TopLeft)
        Me.CharacterMappingControl1.Location = New System.Drawing.Point(6, 41)
        Me.CharacterMappingControl1.Name = "CharacterMappingControl1"
        Me.CharacterMappingControl1.Rows = New System.Data.DataRow(-1) {}
        Me.CharacterMappingControl1.Size = New System.Drawing.Size(333, 171)
        Me.CharacterMappingControl1.TabIndex = 3
        '
        'MappingButtonsPanel
        '
        Me.MappingButtonsPanel.Controls.Add(Me.MappingCancel_Button)
        Me.MappingButtonsPanel.Controls.Add(Me.MappingSave_Button)
        Me.MappingButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MappingButtonsPanel.Enabled = False
        Me.MappingButtonsPanel.Location = New System.Drawing.Point(0, 217)
        Me.MappingButtonsPanel.Name = "MappingButtonsPanel"
        Me.MappingButtonsPanel.Size = New System.Drawing.Size(341, 28)
        Me.MappingButtonsPanel.TabIndex = 4
        '
        'MappingCancel_Button
        '
        Me.MappingCancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MappingCancel_Button.Location = New System.Drawing.Point(256, 3)
        Me.MappingCancel_Button.Name = "MappingCancel_Button"
        Me.MappingCancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.MappingCancel_Button.TabIndex = 1
        Me.MappingCancel_Button.Text = "Cancel"
        Me.MappingCancel_Button.UseVisualStyleBackColor = True
        '
        'MappingSave_Button
        '
        Me.MappingSave_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MappingSave_Button.Location = New System.Drawing.Point(177, 3)
        Me.MappingSave_Button.Name = "MappingSave_Button"
        Me.MappingSave_Button.Size = New System.Drawing.Size(75, 23)
        Me.MappingSave_Button.TabIndex = 0
        Me.MappingSave_Button.Text = "Save"
        Me.MappingSave_Button.UseVisualStyleBackColor = True
        '
        'CharacterMappingDetailsSeperatorGroupBox
        '
        Me.CharacterMappingDetailsSeperatorGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CharacterMappingDetailsSeperatorGroupBox.Location = New System.Drawing.Point(1, 32)
        Me.CharacterMappingDetailsSeperatorGroupBox.Name = "CharacterMappingDetailsSeperatorGroupBox"
        Me.CharacterMappingDetailsSeperatorGroupBox.Size = New System.Drawing.Size(342, 3)
        Me.CharacterMappingDetailsSeperatorGroupBox.TabIndex = 2
        Me.CharacterMappingDetailsSeperatorGroupBox.TabStop = False
        '
        'CharacterMappingNameTextBox
        '
        Me.CharacterMappingNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErrorProvider1.SetIconAlignment(Me.CharacterMappingNameTextBox, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.CharacterMappingNameTextBox.Location = New System.Drawing.Point(50, 8)
        Me.CharacterMappingNameTextBox.Name = "CharacterMappingNameTextBox"
        Me.CharacterMappingNameTextBox.ReadOnly = True
        Me.CharacterMappingNameTextBox.Size = New System.Drawing.Size(281, 21)
        Me.CharacterMappingNameTextBox.TabIndex = 1
        '
        'CharacterMappingNameLabel
        '
        Me.CharacterMappingNameLabel.AutoSize = True
        Me.CharacterMappingNameLabel.Location = New System.Drawing.Point(3, 11)
        Me.CharacterMappingNameLabel.Name = "CharacterMappingNameLabel"
        Me.CharacterMappingNameLabel.Size = New System.Drawing.Size(41, 13)
        Me.CharacterMappingNameLabel.TabIndex = 0
        Me.CharacterMappingNameLabel.Text = "Name:"
        '
        'SeperatorGroupBox
        '
        Me.SeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeperatorGroupBox.Location = New System.Drawing.Point(186, 2)
        Me.SeperatorGroupBox.Name = "SeperatorGroupBox"
        Me.SeperatorGroupBox.Size = New System.Drawing.Size(2, 245)
        Me.SeperatorGroupBox.TabIndex = 2
        Me.SeperatorGroupBox.TabStop = False
        '
        'ProfilePanel
        '
        Me.ProfilePanel.Controls.Add(Me.ProfilesListBox)
        Me.ProfilePanel.Controls.Add(Me.ProfileTitleLabel)
        Me.ProfilePanel.Controls.Add(Me.ProfileButtonsPanel)
        Me.ProfilePanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.ProfilePanel.Location = New System.Drawing.Point(2, 2)
        Me.ProfilePanel.Name = "ProfilePanel"
        Me.ProfilePanel.Padding = New System.Windows.Forms.Padding(2, 3, 3, 2)
        Me.ProfilePanel.Size = New System.Drawing.Size(184, 245)
        Me.ProfilePanel.TabIndex = 0
        '
        'ProfilesListBox
        '
        Me.ProfilesListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProfilesListBox.FormattingEnabled = True
        Me.ProfilesListBox.IntegralHeight = False
        Me.ProfilesListBox.Items.AddRange(New Object() {"(No Mapping Configured)", "XCCSSR"})
        Me.ProfilesListBox.Location = New System.Drawing.Point(2, 19)
        Me.ProfilesListBox.Name = "ProfilesListBox"
        Me.ProfilesListBox.Size = New System.Drawing.Size(179, 196)
        Me.ProfilesListBox.TabIndex = 1
        '
        'ProfileTitleLabel
        '
        Me.ProfileTitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProfileTitleLabel.Location = New System.Drawing.Point(2, 3)
        Me.ProfileTitleLabel.Name = "ProfileTitleLabel"
        Me.ProfileTitleLabel.Size = New System.Drawing.Size(179, 16)
        Me.ProfileTitleLabel.TabIndex = 0
        Me.ProfileTitleLabel.Text = "Mapping Profiles:"
        '
        'ProfileButtonsPanel
        '
        Me.ProfileButtonsPanel.Controls.Add(Me.EditProfile_Button)
        Me.ProfileButtonsPanel.Controls.Add(Me.DeleteProfile_Button)
        Me.ProfileButtonsPanel.Controls.Add(Me.NewProfile_Button)
        Me.ProfileButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProfileButtonsPanel.Location = New System.Drawing.Point(2, 215)
        Me.ProfileButtonsPanel.Name = "ProfileButtonsPanel"
        Me.ProfileButtonsPanel.Size = New System.Drawing.Size(179, 28)
        Me.ProfileButtonsPanel.TabIndex = 2
        '
        'EditProfile_Button
        '
        Me.EditProfile_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditProfile_Button.Enabled = False
        Me.EditProfile_Button.Location = New System.Drawing.Point(70, 4)
        Me.EditProfile_Button.Name = "EditProfile_Button"
        Me.EditProfile_Button.Size = New System.Drawing.Size(50, 23)
        Me.EditProfile_Button.TabIndex = 1
        Me.EditProfile_Button.Text = "&Edit"
        Me.EditProfile_Button.UseVisualStyleBackColor = True
        '
        'DeleteProfile_Button
        '
        Me.DeleteProfile_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteProfile_Button.Enabled = False
        Me.DeleteProfile_Button.Location = New System.Drawing.Point(126, 4)
        Me.DeleteProfile_Button.Name = "DeleteProfile_Button"
        Me.DeleteProfile_Button.Size = New System.Drawing.Size(50, 23)
        Me.DeleteProfile_Button.TabIndex = 2
        Me.DeleteProfile_Button.Text = "De&lete"
        Me.DeleteProfile_Button.UseVisualStyleBackColor = True
        '
        'NewProfile_Button
        '
        Me.NewProfile_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewProfile_Button.Location = New System.Drawing.Point(14, 4)
        Me.NewProfile_Button.Name = "NewProfile_Button"
        Me.NewProfile_Button.Size = New System.Drawing.Size(50, 23)
        Me.NewProfile_Button.TabIndex = 0
        Me.NewProfile_Button.Text = "&New"
        Me.NewProfile_Button.UseVisualStyleBackColor = True
        '
        'imgButtons
        '
        Me.imgButtons.ImageStream = CType(resources.GetObject("imgButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgButtons.TransparentColor = System.Drawing.Color.White
        Me.imgButtons.Images.SetKeyName(0, "new_n.gif")
        Me.imgButtons.Images.SetKeyName(1, "cancel_n.gif")
        Me.imgButtons.Images.SetKeyName(2, "delete_n.gif")
        Me.imgButtons.Images.SetKeyName(3, "save_n.gif")
        Me.imgButtons.Images.SetKeyName(4, "table_relationship_new.png")
        Me.imgButtons.Images.SetKeyName(5, "bullet_black_a.png")
        Me.imgButtons.Images.SetKeyName(6, "arrow_sync.png")
        Me.imgButtons.Images.SetKeyName(7, "toggle_log.png")
        '
        'NavigationPanel
        '
        Me.NavigationPanel.Controls.Add(Me.Close_Button)
        Me.NavigationPanel.Controls.Add(Me.NavigatorSeperatorGroupBox)
        Me.NavigationPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NavigationPanel.Location = New System.Drawing.Point(0, 290)
        Me.NavigationPanel.Name = "NavigationPanel"
        Me.NavigationPanel.Size = New System.Drawing.Size(531, 34)
        Me.NavigationPanel.TabIndex = 3
        '
        'Close_Button
        '
        Me.Close_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Close_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close_Button.Location = New System.Drawing.Point(444, 6)
        Me.Close_Button.Name = "Close_Button"
        Me.Close_Button.Size = New System.Drawing.Size(75, 23)
        Me.Close_Button.TabIndex = 0
        Me.Close_Button.Text = "Close"
        Me.Close_Button.UseVisualStyleBackColor = True
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.NavigatorSeperatorGroupBox.Name = "NavigatorSeperatorGroupBox"
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(531, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 0
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'CharacterMappingTitleSeperatorGroupBox
        '
        Me.CharacterMappingTitleSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.CharacterMappingTitleSeperatorGroupBox.Location = New System.Drawing.Point(0, 38)
        Me.CharacterMappingTitleSeperatorGroupBox.Name = "CharacterMappingTitleSeperatorGroupBox"
        Me.CharacterMappingTitleSeperatorGroupBox.Size = New System.Drawing.Size(531, 3)
        Me.CharacterMappingTitleSeperatorGroupBox.TabIndex = 7
        Me.CharacterMappingTitleSeperatorGroupBox.TabStop = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.ErrorProvider1.ContainerControl = Me
        '
        'CharacterMappingDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New System.Drawing.Size(531, 324)
        Me.Controls.Add(Me.BodyPanel)
        Me.Controls.Add(Me.NavigationPanel)
        Me.Controls.Add(Me.CharacterMappingTitleSeperatorGroupBox)
        Me.Controls.Add(Me.TitlePanel)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CharacterMappingDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Converted Automation Character Mapping"
        Me.TitlePanel.ResumeLayout(False)
        Me.BodyPanel.ResumeLayout(False)
        Me.MappingPanel.ResumeLayout(False)
        Me.MappingPanel.PerformLayout()
        Me.MappingButtonsPanel.ResumeLayout(False)
        Me.ProfilePanel.ResumeLayout(False)
        Me.ProfileButtonsPanel.ResumeLayout(False)
        Me.NavigationPanel.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Private WithEvents NavigationPanel As System.Windows.Forms.Panel
    Private WithEvents Close_Button As System.Windows.Forms.Button
    Private WithEvents NavigatorSeperatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MappingPanel As System.Windows.Forms.Panel
    Friend WithEvents ProfilePanel As System.Windows.Forms.Panel
    Friend WithEvents ProfilesListBox As System.Windows.Forms.ListBox
    Friend WithEvents ProfileButtonsPanel As System.Windows.Forms.Panel
    Private WithEvents DeleteProfile_Button As System.Windows.Forms.Button
    Private WithEvents NewProfile_Button As System.Windows.Forms.Button
    Private WithEvents CharacterMappingTitleSeperatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CharacterMappingNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CharacterMappingNameLabel As System.Windows.Forms.Label
    Private WithEvents CharacterMappingDetailsSeperatorGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents SeperatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MappingButtonsPanel As System.Windows.Forms.Panel
    Private WithEvents MappingCancel_Button As System.Windows.Forms.Button
    Private WithEvents MappingSave_Button As System.Windows.Forms.Button
    Friend WithEvents ProfileTitleLabel As System.Windows.Forms.Label
    Friend WithEvents CharacterMappingControl1 As Pelvera.DMS.Controls.CharacterMappingControl
    Private WithEvents EditProfile_Button As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents imgButtons As System.Windows.Forms.ImageList
End Class
End Namespace
