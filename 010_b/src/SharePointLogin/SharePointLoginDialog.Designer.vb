Namespace SharePointLogin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SharePointLoginDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SharePointLoginDialog))
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.Seperator1 = New System.Windows.Forms.GroupBox()
        Me.StoredProfilePanel = New System.Windows.Forms.Panel()
        Me.AuthenticationCombo = New System.Windows.Forms.ComboBox()
        Me.AuthenticationLabel = New System.Windows.Forms.Label()
        Me.ExampleLabel = New System.Windows.Forms.Label()
        Me.ProfileBrowseButton = New System.Windows.Forms.Button()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.UrlPanel = New System.Windows.Forms.Panel
        Me.UrlTextBox = New System.Windows.Forms.TextBox
        Me.UrlLabel = New System.Windows.Forms.Label
        Me.WebSsoPanel = New System.Windows.Forms.Panel
        Me.WebSsoConnectionTextBox = New System.Windows.Forms.TextBox
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.StoredProfilePanel.SuspendLayout()
        Me.UrlPanel.SuspendLayout()
        Me.WebSsoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(416, 47)
        Me.BannerPanel.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(9, 6)
        Me.BannerLabel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(362, 32)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "SharePoint Login"
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 43)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(416, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "GroupBox1"
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CloseButton.Location = New System.Drawing.Point(334, 8)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = "&Close"
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OKButton.Location = New System.Drawing.Point(254, 8)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "&OK"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Controls.Add(Me.OKButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 209)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(416, 39)
        Me.ActionPanel.TabIndex = 4
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(416, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'StoredProfilePanel
        '
        Me.StoredProfilePanel.Controls.Add(Me.AuthenticationCombo)
        Me.StoredProfilePanel.Controls.Add(Me.AuthenticationLabel)
        Me.StoredProfilePanel.Controls.Add(Me.ExampleLabel)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileBrowseButton)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileList)
        Me.StoredProfilePanel.Controls.Add(Me.UsernameLabel)
        Me.StoredProfilePanel.Controls.Add(Me.PasswordLabel)
        Me.StoredProfilePanel.Controls.Add(Me.PasswordTextBox)
        Me.StoredProfilePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StoredProfilePanel.Location = New System.Drawing.Point(0, 81)
        Me.StoredProfilePanel.Name = "StoredProfilePanel"
        Me.StoredProfilePanel.Size = New System.Drawing.Size(416, 118)
        Me.StoredProfilePanel.TabIndex = 2
        '
        'AuthenticationCombo
        '
        Me.AuthenticationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationCombo.FormattingEnabled = True
        Me.AuthenticationCombo.Items.AddRange(New Object() {"NTLM", "Forms", "Web SSO"})
        Me.AuthenticationCombo.Location = New System.Drawing.Point(97, 6)
        Me.AuthenticationCombo.Name = "AuthenticationCombo"
        Me.AuthenticationCombo.Size = New System.Drawing.Size(247, 21)
        Me.AuthenticationCombo.TabIndex = 1
        '
        'AuthenticationLabel
        '
        Me.AuthenticationLabel.Location = New System.Drawing.Point(9, 9)
        Me.AuthenticationLabel.Name = "AuthenticationLabel"
        Me.AuthenticationLabel.Size = New System.Drawing.Size(89, 20)
        Me.AuthenticationLabel.TabIndex = 7
        Me.AuthenticationLabel.Text = "Authentication:"
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(94, 65)
        Me.ExampleLabel.Name = "ExampleLabel"
        Me.ExampleLabel.Size = New System.Drawing.Size(259, 13)
        Me.ExampleLabel.TabIndex = 3
        Me.ExampleLabel.Text = "Example: mydomain\myuser or myuser@mydomain.cc.us"
        '
        'ProfileBrowseButton
        '
        Me.ProfileBrowseButton.ImageKey = "FindInTable.bmp"
        Me.ProfileBrowseButton.Location = New System.Drawing.Point(351, 40)
        Me.ProfileBrowseButton.Name = "ProfileBrowseButton"
        Me.ProfileBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.ProfileBrowseButton.TabIndex = 2
        Me.ProfileBrowseButton.Text = "..."
        Me.ProfileBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ProfileBrowseButton.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(97, 41)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(247, 21)
        Me.ProfileList.TabIndex = 1
        '
        'UsernameLabel
        '
        Me.UsernameLabel.AutoSize = True
        Me.UsernameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UsernameLabel.Location = New System.Drawing.Point(13, 44)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UsernameLabel.TabIndex = 0
        Me.UsernameLabel.Text = "Username:"
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PasswordLabel.Location = New System.Drawing.Point(13, 89)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(57, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password:"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(97, 86)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(247, 21)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'UrlPanel
        '
        Me.UrlPanel.Controls.Add(Me.UrlTextBox)
        Me.UrlPanel.Controls.Add(Me.UrlLabel)
        Me.UrlPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UrlPanel.Location = New System.Drawing.Point(0, 47)
        Me.UrlPanel.Name = "UrlPanel"
        Me.UrlPanel.Size = New System.Drawing.Size(416, 34)
        Me.UrlPanel.TabIndex = 1
        '
        'UrlTextBox
        '
        Me.UrlTextBox.Location = New System.Drawing.Point(97, 7)
        Me.UrlTextBox.Name = "UrlTextBox"
        Me.UrlTextBox.ReadOnly = True
        Me.UrlTextBox.Size = New System.Drawing.Size(247, 21)
        Me.UrlTextBox.TabIndex = 1
        Me.UrlTextBox.TabStop = False
        '
        'UrlLabel
        '
        Me.UrlLabel.AutoSize = True
        Me.UrlLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UrlLabel.Location = New System.Drawing.Point(13, 12)
        Me.UrlLabel.Name = "UrlLabel"
        Me.UrlLabel.Size = New System.Drawing.Size(30, 13)
        Me.UrlLabel.TabIndex = 0
        Me.UrlLabel.Text = "URL:"
        '
        'WebSsoPanel
        '
        Me.WebSsoPanel.Controls.Add(Me.WebSsoConnectionTextBox)
        Me.WebSsoPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WebSsoPanel.Location = New System.Drawing.Point(0, 199)
        Me.WebSsoPanel.Name = "WebSsoPanel"
        Me.WebSsoPanel.Padding = New System.Windows.Forms.Padding(10, 5, 5, 5)
        Me.WebSsoPanel.Size = New System.Drawing.Size(416, 10)
        Me.WebSsoPanel.TabIndex = 3
        '
        'WebSsoConnectionTextBox
        '
        Me.WebSsoConnectionTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.WebSsoConnectionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebSsoConnectionTextBox.Location = New System.Drawing.Point(10, 5)
        Me.WebSsoConnectionTextBox.Multiline = True
        Me.WebSsoConnectionTextBox.Name = "WebSsoConnectionTextBox"
        Me.WebSsoConnectionTextBox.ReadOnly = True
        Me.WebSsoConnectionTextBox.Size = New System.Drawing.Size(401, 0)
        Me.WebSsoConnectionTextBox.TabIndex = 0
        Me.WebSsoConnectionTextBox.TabStop = False
        '
        'SharePointLoginDialog
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(416, 248)
        Me.Controls.Add(Me.StoredProfilePanel)
        Me.Controls.Add(Me.WebSsoPanel)
        Me.Controls.Add(Me.UrlPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SharePointLoginDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SharePoint Login"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.StoredProfilePanel.ResumeLayout(False)
        Me.StoredProfilePanel.PerformLayout()
        Me.UrlPanel.ResumeLayout(False)
        Me.UrlPanel.PerformLayout()
        Me.WebSsoPanel.ResumeLayout(False)
        Me.WebSsoPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents CloseButton As System.Windows.Forms.Button
    Private WithEvents OKButton As System.Windows.Forms.Button
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Friend WithEvents StoredProfilePanel As System.Windows.Forms.Panel
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileBrowseButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UrlLabel As System.Windows.Forms.Label
    Friend WithEvents UrlPanel As System.Windows.Forms.Panel
    Friend WithEvents WebSsoPanel As System.Windows.Forms.Panel
    Friend WithEvents WebSsoConnectionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AuthenticationLabel As System.Windows.Forms.Label
    Friend WithEvents AuthenticationCombo As System.Windows.Forms.ComboBox
End Class
End Namespace
