<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MailWindow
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MailWindow))
        Me.OffscreenRichText = New System.Windows.Forms.RichTextBox()
        Me.ServerLabel = New System.Windows.Forms.Label()
        Me.FromLabel = New System.Windows.Forms.Label()
        Me.SubjectLabel = New System.Windows.Forms.Label()
        Me.SubjectTextBox = New System.Windows.Forms.TextBox()
        Me.FromAddressBox = New System.Windows.Forms.TextBox()
        Me.ToAddressBox = New System.Windows.Forms.RichTextBox()
        Me.SmtpServerBox = New System.Windows.Forms.TextBox()
        Me.BodyTextBox = New System.Windows.Forms.RichTextBox()
        Me.ToolImages = New System.Windows.Forms.ImageList(Me.components)
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.IconPictureBox = New System.Windows.Forms.PictureBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.SendButton = New System.Windows.Forms.Button()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.CheckNameButton = New System.Windows.Forms.ToolStripButton()
        Me.Separator = New System.Windows.Forms.GroupBox()
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.ToolsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckNamesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddressBookButton = New System.Windows.Forms.Button()
        Me.HintToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.PicPelveraLogo = New System.Windows.Forms.PictureBox()
        Me.HeaderPanel.SuspendLayout()
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainToolStrip.SuspendLayout()
        Me.MainMenu.SuspendLayout()
        CType(Me.PicPelveraLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OffscreenRichText
        '
        Me.OffscreenRichText.Location = New System.Drawing.Point(779, 610)
        Me.OffscreenRichText.Name = "RichTextBox1"
        Me.OffscreenRichText.Size = New System.Drawing.Size(563, 25)
        Me.OffscreenRichText.TabIndex = 2
        Me.OffscreenRichText.Text = ""
        '
        'ServerLabel
        '
        Me.ServerLabel.AutoSize = True
        Me.ServerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServerLabel.Location = New System.Drawing.Point(52, 66)
        Me.ServerLabel.Name = "ServerLabel"
        Me.ServerLabel.Size = New System.Drawing.Size(72, 13)
        Me.ServerLabel.TabIndex = 2
        Me.ServerLabel.Text = "SMTP Server:"
        '
        'FromLabel
        '
        Me.FromLabel.AutoSize = True
        Me.FromLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FromLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FromLabel.Location = New System.Drawing.Point(77, 93)
        Me.FromLabel.Name = "FromLabel"
        Me.FromLabel.Size = New System.Drawing.Size(47, 13)
        Me.FromLabel.TabIndex = 4
        Me.FromLabel.Text = "From: "
        Me.FromLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SubjectLabel
        '
        Me.SubjectLabel.AutoSize = True
        Me.SubjectLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubjectLabel.Location = New System.Drawing.Point(77, 154)
        Me.SubjectLabel.Name = "SubjectLabel"
        Me.SubjectLabel.Size = New System.Drawing.Size(47, 13)
        Me.SubjectLabel.TabIndex = 8
        Me.SubjectLabel.Text = "Subject:"
        '
        'SubjectTextBox
        '
        Me.SubjectTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubjectTextBox.Location = New System.Drawing.Point(130, 151)
        Me.SubjectTextBox.Name = "txtEmailSubject"
        Me.SubjectTextBox.Size = New System.Drawing.Size(469, 21)
        Me.SubjectTextBox.TabIndex = 9
        '
        'FromAddressBox
        '
        Me.FromAddressBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FromAddressBox.Location = New System.Drawing.Point(130, 90)
        Me.FromAddressBox.Name = "txtFromAddress"
        Me.FromAddressBox.Size = New System.Drawing.Size(469, 21)
        Me.FromAddressBox.TabIndex = 5
        '
        'ToAddressBox
        '
        Me.ToAddressBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToAddressBox.Location = New System.Drawing.Point(130, 119)
        Me.ToAddressBox.Name = "txtToAddress"
        Me.ToAddressBox.Size = New System.Drawing.Size(432, 22)
        Me.ToAddressBox.TabIndex = 7
        Me.ToAddressBox.Text = ""
        '
        'SmtpServerBox
        '
        Me.SmtpServerBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SmtpServerBox.Location = New System.Drawing.Point(130, 63)
        Me.SmtpServerBox.Name = "txtSMTPServerName"
        Me.SmtpServerBox.Size = New System.Drawing.Size(470, 21)
        Me.SmtpServerBox.TabIndex = 3
        '
        'BodyTextBox
        '
        Me.BodyTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BodyTextBox.Location = New System.Drawing.Point(7, 181)
        Me.BodyTextBox.Name = "txtEmailBodyText"
        Me.BodyTextBox.Size = New System.Drawing.Size(599, 216)
        Me.BodyTextBox.TabIndex = 13
        Me.BodyTextBox.Text = ""
        '
        'ToolImages
        '
        Me.ToolImages.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolImages.TransparentColor = System.Drawing.Color.Transparent
        Me.ToolImages.Images.SetKeyName(0, "")
        '
        'HeaderPanel
        '
        Me.HeaderPanel.BackColor = System.Drawing.SystemColors.Window
        Me.HeaderPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.HeaderPanel.Controls.Add(Me.IconPictureBox)
        Me.HeaderPanel.Controls.Add(Me.TitleLabel)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "Panel1"
        Me.HeaderPanel.Size = New System.Drawing.Size(605, 56)
        Me.HeaderPanel.TabIndex = 0
        '
        'IconPictureBox
        '
        Me.IconPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.IconPictureBox.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.IconPictureBox.Location = New System.Drawing.Point(15, 5)
        Me.IconPictureBox.Name = "PictureBox2"
        Me.IconPictureBox.Size = New System.Drawing.Size(48, 48)
        Me.IconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.IconPictureBox.TabIndex = 24
        Me.IconPictureBox.TabStop = False
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.Color.Transparent
        Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(81, 9)
        Me.TitleLabel.Name = "Label1"
        Me.TitleLabel.Size = New System.Drawing.Size(528, 40)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = ""
        '
        'SendButton
        '
        Me.SendButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendButton.Image = CType(resources.GetObject("cmdSend.Image"), System.Drawing.Image)
        Me.SendButton.Location = New System.Drawing.Point(7, 90)
        Me.SendButton.Name = "cmdSend"
        Me.SendButton.Size = New System.Drawing.Size(48, 82)
        Me.SendButton.TabIndex = 14
        Me.SendButton.Text = ""
        Me.SendButton.UseVisualStyleBackColor = True
        '
        'MainToolStrip
        '
        Me.MainToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckNameButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(565, 110)
        Me.MainToolStrip.Name = "ToolStrip1"
        Me.MainToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MainToolStrip.Size = New System.Drawing.Size(78, 38)
        Me.MainToolStrip.TabIndex = 15
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'CheckNameButton
        '
        Me.CheckNameButton.Image = CType(resources.GetObject("CheckNameButton.Image"), System.Drawing.Image)
        Me.CheckNameButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CheckNameButton.Name = "CheckNameButton"
        Me.CheckNameButton.Size = New System.Drawing.Size(44, 35)
        Me.CheckNameButton.Text = "Check"
        Me.CheckNameButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Separator
        '
        Me.Separator.Dock = System.Windows.Forms.DockStyle.Top
        Me.Separator.Location = New System.Drawing.Point(0, 56)
        Me.Separator.Name = "Sep1"
        Me.Separator.Size = New System.Drawing.Size(605, 2)
        Me.Separator.TabIndex = 1
        Me.Separator.TabStop = False
        '
        'MainMenu
        '
        Me.MainMenu.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolsMenuItem})
        Me.MainMenu.Location = New System.Drawing.Point(212, 401)
        Me.MainMenu.Name = "MenuStrip1"
        Me.MainMenu.Size = New System.Drawing.Size(56, 24)
        Me.MainMenu.TabIndex = 23
        Me.MainMenu.Text = "MenuStrip1"
        Me.MainMenu.Visible = False
        '
        'ToolsMenuItem
        '
        Me.ToolsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckNamesMenuItem})
        Me.ToolsMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsMenuItem.Text = "Tools"
        '
        'CheckNamesMenuItem
        '
        Me.CheckNamesMenuItem.Name = "CheckNamesToolStripMenuItem"
        Me.CheckNamesMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.CheckNamesMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.CheckNamesMenuItem.Text = "Check Names"
        '
        'AddressBookButton
        '
        Me.AddressBookButton.Image = CType(resources.GetObject("cmdAddressBook.Image"), System.Drawing.Image)
        Me.AddressBookButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddressBookButton.Location = New System.Drawing.Point(63, 118)
        Me.AddressBookButton.Name = "cmdAddressBook"
        Me.AddressBookButton.Size = New System.Drawing.Size(61, 23)
        Me.AddressBookButton.TabIndex = 6
        Me.AddressBookButton.Text = "To"
        Me.AddressBookButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AddressBookButton.UseVisualStyleBackColor = False
        '
        'PicPelveraLogo
        '
        Me.PicPelveraLogo.Image = CType(resources.GetObject("PicPelveraLogo.Image"), System.Drawing.Image)
        Me.PicPelveraLogo.Location = New System.Drawing.Point(0, 59)
        Me.PicPelveraLogo.Name = "PicPelveraLogo"
        Me.PicPelveraLogo.Size = New System.Drawing.Size(100, 50)
        Me.PicPelveraLogo.TabIndex = 24
        Me.PicPelveraLogo.TabStop = False
        Me.PicPelveraLogo.Visible = False
        '
        'MailWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(605, 399)
        Me.Controls.Add(Me.AddressBookButton)
        Me.Controls.Add(Me.Separator)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Controls.Add(Me.SendButton)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Controls.Add(Me.BodyTextBox)
        Me.Controls.Add(Me.SmtpServerBox)
        Me.Controls.Add(Me.ToAddressBox)
        Me.Controls.Add(Me.FromAddressBox)
        Me.Controls.Add(Me.SubjectTextBox)
        Me.Controls.Add(Me.SubjectLabel)
        Me.Controls.Add(Me.FromLabel)
        Me.Controls.Add(Me.ServerLabel)
        Me.Controls.Add(Me.OffscreenRichText)
        Me.Controls.Add(Me.PicPelveraLogo)
        Me.Controls.Add(Me.MainMenu)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MainMenu
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MailWindow"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "E-mail"
        Me.HeaderPanel.ResumeLayout(False)
        Me.HeaderPanel.PerformLayout()
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        CType(Me.PicPelveraLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OffscreenRichText As System.Windows.Forms.RichTextBox
    Friend WithEvents ServerLabel As System.Windows.Forms.Label
    Friend WithEvents FromLabel As System.Windows.Forms.Label
    Friend WithEvents SubjectLabel As System.Windows.Forms.Label
    Friend WithEvents SubjectTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FromAddressBox As System.Windows.Forms.TextBox
    Friend WithEvents ToAddressBox As System.Windows.Forms.RichTextBox
    Friend WithEvents SmtpServerBox As System.Windows.Forms.TextBox
    Friend WithEvents BodyTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolImages As System.Windows.Forms.ImageList
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents SendButton As System.Windows.Forms.Button
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents CheckNameButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Separator As System.Windows.Forms.GroupBox
    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckNamesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IconPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AddressBookButton As System.Windows.Forms.Button
    Friend WithEvents HintToolTip As System.Windows.Forms.ToolTip
    Public WithEvents PicPelveraLogo As System.Windows.Forms.PictureBox
End Class
