<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContactLookupForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContactLookupForm))
        Me.ButtonPanel = New System.Windows.Forms.TableLayoutPanel
        Me.OkButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.ContactTabs = New System.Windows.Forms.TabControl
        Me.DetailsTab = New System.Windows.Forms.TabPage
        Me.CompanyTextBox = New System.Windows.Forms.TextBox
        Me.CompanyLabel = New System.Windows.Forms.Label
        Me.ContactGroupBox = New System.Windows.Forms.GroupBox
        Me.WebpageTextBox = New System.Windows.Forms.TextBox
        Me.TelephoneTextBox = New System.Windows.Forms.TextBox
        Me.AliasTextBox = New System.Windows.Forms.TextBox
        Me.EmailTextBox = New System.Windows.Forms.TextBox
        Me.InitialsTextBox = New System.Windows.Forms.TextBox
        Me.DepartmentTextBox = New System.Windows.Forms.TextBox
        Me.TitleTextBox = New System.Windows.Forms.TextBox
        Me.DisplayNameTextBox = New System.Windows.Forms.TextBox
        Me.LastNameTextBox = New System.Windows.Forms.TextBox
        Me.FirstNameTextBox = New System.Windows.Forms.TextBox
        Me.WebpageLabel = New System.Windows.Forms.Label
        Me.PersonalGroupBox = New System.Windows.Forms.GroupBox
        Me.TelephoneLabel = New System.Windows.Forms.Label
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.DepartmentLabel = New System.Windows.Forms.Label
        Me.EmailLabel = New System.Windows.Forms.Label
        Me.AliasLabel = New System.Windows.Forms.Label
        Me.LastNameLabel = New System.Windows.Forms.Label
        Me.DisplayNameLabel = New System.Windows.Forms.Label
        Me.InitialsLabel = New System.Windows.Forms.Label
        Me.FirstNameLabel = New System.Windows.Forms.Label
        Me.ButtonPanel.SuspendLayout()
        Me.ContactTabs.SuspendLayout()
        Me.DetailsTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonPanel.ColumnCount = 2
        Me.ButtonPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonPanel.Controls.Add(Me.OkButton, 0, 0)
        Me.ButtonPanel.Controls.Add(Me.CloseButton, 1, 0)
        Me.ButtonPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonPanel.Location = New System.Drawing.Point(350, 306)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.RowCount = 1
        Me.ButtonPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonPanel.Size = New System.Drawing.Size(146, 29)
        Me.ButtonPanel.TabIndex = 0
        '
        'OkButton
        '
        Me.OkButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OkButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.Location = New System.Drawing.Point(3, 3)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(67, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "OK"
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CloseButton.Location = New System.Drawing.Point(76, 3)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(67, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Cancel"
        '
        'ContactTabs
        '
        Me.ContactTabs.Controls.Add(Me.DetailsTab)
        Me.ContactTabs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContactTabs.Location = New System.Drawing.Point(6, 9)
        Me.ContactTabs.Multiline = True
        Me.ContactTabs.Name = "ContactTabs"
        Me.ContactTabs.SelectedIndex = 0
        Me.ContactTabs.Size = New System.Drawing.Size(487, 291)
        Me.ContactTabs.TabIndex = 1
        '
        'DetailsTab
        '
        Me.DetailsTab.BackColor = System.Drawing.SystemColors.Window
        Me.DetailsTab.Controls.Add(Me.CompanyTextBox)
        Me.DetailsTab.Controls.Add(Me.CompanyLabel)
        Me.DetailsTab.Controls.Add(Me.ContactGroupBox)
        Me.DetailsTab.Controls.Add(Me.WebpageTextBox)
        Me.DetailsTab.Controls.Add(Me.TelephoneTextBox)
        Me.DetailsTab.Controls.Add(Me.AliasTextBox)
        Me.DetailsTab.Controls.Add(Me.EmailTextBox)
        Me.DetailsTab.Controls.Add(Me.InitialsTextBox)
        Me.DetailsTab.Controls.Add(Me.DepartmentTextBox)
        Me.DetailsTab.Controls.Add(Me.TitleTextBox)
        Me.DetailsTab.Controls.Add(Me.DisplayNameTextBox)
        Me.DetailsTab.Controls.Add(Me.LastNameTextBox)
        Me.DetailsTab.Controls.Add(Me.FirstNameTextBox)
        Me.DetailsTab.Controls.Add(Me.WebpageLabel)
        Me.DetailsTab.Controls.Add(Me.PersonalGroupBox)
        Me.DetailsTab.Controls.Add(Me.TelephoneLabel)
        Me.DetailsTab.Controls.Add(Me.TitleLabel)
        Me.DetailsTab.Controls.Add(Me.DepartmentLabel)
        Me.DetailsTab.Controls.Add(Me.EmailLabel)
        Me.DetailsTab.Controls.Add(Me.AliasLabel)
        Me.DetailsTab.Controls.Add(Me.LastNameLabel)
        Me.DetailsTab.Controls.Add(Me.DisplayNameLabel)
        Me.DetailsTab.Controls.Add(Me.InitialsLabel)
        Me.DetailsTab.Controls.Add(Me.FirstNameLabel)
        Me.DetailsTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DetailsTab.Location = New System.Drawing.Point(4, 22)
        Me.DetailsTab.Name = "DetailsTab"
        Me.DetailsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.DetailsTab.Size = New System.Drawing.Size(479, 265)
        Me.DetailsTab.TabIndex = 0
        Me.DetailsTab.Text = "General"
        '
        'CompanyTextBox
        '
        Me.CompanyTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.CompanyTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CompanyTextBox.Location = New System.Drawing.Point(108, 127)
        Me.CompanyTextBox.Name = "CompanyTextBox"
        Me.CompanyTextBox.ReadOnly = True
        Me.CompanyTextBox.Size = New System.Drawing.Size(161, 14)
        Me.CompanyTextBox.TabIndex = 31
        Me.CompanyTextBox.Text = "?????????? ??????????"
        '
        'CompanyLabel
        '
        Me.CompanyLabel.AutoSize = True
        Me.CompanyLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompanyLabel.Location = New System.Drawing.Point(17, 127)
        Me.CompanyLabel.Name = "CompanyLabel"
        Me.CompanyLabel.Size = New System.Drawing.Size(63, 13)
        Me.CompanyLabel.TabIndex = 30
        Me.CompanyLabel.Text = "Company:"
        '
        'ContactGroupBox
        '
        Me.ContactGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContactGroupBox.Location = New System.Drawing.Point(20, 84)
        Me.ContactGroupBox.Name = "ContactGroupBox"
        Me.ContactGroupBox.Size = New System.Drawing.Size(433, 2)
        Me.ContactGroupBox.TabIndex = 10
        Me.ContactGroupBox.TabStop = False
        '
        'WebpageTextBox
        '
        Me.WebpageTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.WebpageTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.WebpageTextBox.Location = New System.Drawing.Point(110, 237)
        Me.WebpageTextBox.Name = "WebpageTextBox"
        Me.WebpageTextBox.ReadOnly = True
        Me.WebpageTextBox.Size = New System.Drawing.Size(115, 14)
        Me.WebpageTextBox.TabIndex = 29
        Me.WebpageTextBox.Text = "?????????? ??????????"
        '
        'TelephoneTextBox
        '
        Me.TelephoneTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.TelephoneTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TelephoneTextBox.Location = New System.Drawing.Point(353, 176)
        Me.TelephoneTextBox.Name = "TelephoneTextBox"
        Me.TelephoneTextBox.ReadOnly = True
        Me.TelephoneTextBox.Size = New System.Drawing.Size(120, 14)
        Me.TelephoneTextBox.TabIndex = 28
        Me.TelephoneTextBox.Text = "?????????? ??????????"
        '
        'AliasTextBox
        '
        Me.AliasTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.AliasTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.AliasTextBox.Location = New System.Drawing.Point(108, 175)
        Me.AliasTextBox.Name = "AliasTextBox"
        Me.AliasTextBox.ReadOnly = True
        Me.AliasTextBox.Size = New System.Drawing.Size(139, 14)
        Me.AliasTextBox.TabIndex = 27
        Me.AliasTextBox.Text = "?????????? ??????????"
        '
        'EmailTextBox
        '
        Me.EmailTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.EmailTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.EmailTextBox.Location = New System.Drawing.Point(108, 205)
        Me.EmailTextBox.Name = "EmailTextBox"
        Me.EmailTextBox.ReadOnly = True
        Me.EmailTextBox.Size = New System.Drawing.Size(161, 14)
        Me.EmailTextBox.TabIndex = 26
        Me.EmailTextBox.Text = "?????????? ??????????"
        '
        'InitialsTextBox
        '
        Me.InitialsTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.InitialsTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.InitialsTextBox.Location = New System.Drawing.Point(353, 14)
        Me.InitialsTextBox.Name = "InitialsTextBox"
        Me.InitialsTextBox.ReadOnly = True
        Me.InitialsTextBox.Size = New System.Drawing.Size(100, 14)
        Me.InitialsTextBox.TabIndex = 25
        Me.InitialsTextBox.Text = "?????????? ??????????"
        '
        'DepartmentTextBox
        '
        Me.DepartmentTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DepartmentTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DepartmentTextBox.Location = New System.Drawing.Point(353, 98)
        Me.DepartmentTextBox.Name = "DepartmentTextBox"
        Me.DepartmentTextBox.ReadOnly = True
        Me.DepartmentTextBox.Size = New System.Drawing.Size(115, 14)
        Me.DepartmentTextBox.TabIndex = 24
        Me.DepartmentTextBox.Text = "?????????? ??????????"
        '
        'TitleTextBox
        '
        Me.TitleTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.TitleTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TitleTextBox.Location = New System.Drawing.Point(108, 98)
        Me.TitleTextBox.Name = "TitleTextBox"
        Me.TitleTextBox.ReadOnly = True
        Me.TitleTextBox.Size = New System.Drawing.Size(139, 14)
        Me.TitleTextBox.TabIndex = 23
        Me.TitleTextBox.Text = "?????????? ??????????"
        '
        'DisplayNameTextBox
        '
        Me.DisplayNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DisplayNameTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DisplayNameTextBox.Location = New System.Drawing.Point(108, 64)
        Me.DisplayNameTextBox.Name = "DisplayNameTextBox"
        Me.DisplayNameTextBox.ReadOnly = True
        Me.DisplayNameTextBox.Size = New System.Drawing.Size(161, 14)
        Me.DisplayNameTextBox.TabIndex = 22
        Me.DisplayNameTextBox.Text = "?????????? ??????????"
        '
        'LastNameTextBox
        '
        Me.LastNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.LastNameTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LastNameTextBox.Location = New System.Drawing.Point(108, 37)
        Me.LastNameTextBox.Name = "LastNameTextBox"
        Me.LastNameTextBox.ReadOnly = True
        Me.LastNameTextBox.Size = New System.Drawing.Size(161, 14)
        Me.LastNameTextBox.TabIndex = 21
        Me.LastNameTextBox.Text = "?????????? ??????????"
        '
        'FirstNameTextBox
        '
        Me.FirstNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FirstNameTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FirstNameTextBox.Location = New System.Drawing.Point(108, 12)
        Me.FirstNameTextBox.Name = "FirstNameTextBox"
        Me.FirstNameTextBox.ReadOnly = True
        Me.FirstNameTextBox.Size = New System.Drawing.Size(139, 14)
        Me.FirstNameTextBox.TabIndex = 20
        Me.FirstNameTextBox.Text = "?????????? ??????????"
        '
        'WebpageLabel
        '
        Me.WebpageLabel.AutoSize = True
        Me.WebpageLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WebpageLabel.Location = New System.Drawing.Point(16, 237)
        Me.WebpageLabel.Name = "WebpageLabel"
        Me.WebpageLabel.Size = New System.Drawing.Size(63, 13)
        Me.WebpageLabel.TabIndex = 18
        Me.WebpageLabel.Text = "Webpage:"
        '
        'PersonalGroupBox
        '
        Me.PersonalGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PersonalGroupBox.Location = New System.Drawing.Point(20, 161)
        Me.PersonalGroupBox.Name = "PersonalGroupBox"
        Me.PersonalGroupBox.Size = New System.Drawing.Size(433, 2)
        Me.PersonalGroupBox.TabIndex = 9
        Me.PersonalGroupBox.TabStop = False
        '
        'TelephoneLabel
        '
        Me.TelephoneLabel.AutoSize = True
        Me.TelephoneLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TelephoneLabel.Location = New System.Drawing.Point(253, 176)
        Me.TelephoneLabel.Name = "TelephoneLabel"
        Me.TelephoneLabel.Size = New System.Drawing.Size(94, 13)
        Me.TelephoneLabel.TabIndex = 8
        Me.TelephoneLabel.Text = "Business Phone:"
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(17, 97)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(35, 13)
        Me.TitleLabel.TabIndex = 7
        Me.TitleLabel.Text = "Title:"
        '
        'DepartmentLabel
        '
        Me.DepartmentLabel.AutoSize = True
        Me.DepartmentLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DepartmentLabel.Location = New System.Drawing.Point(253, 97)
        Me.DepartmentLabel.Name = "DepartmentLabel"
        Me.DepartmentLabel.Size = New System.Drawing.Size(79, 13)
        Me.DepartmentLabel.TabIndex = 6
        Me.DepartmentLabel.Text = "Department :"
        '
        'EmailLabel
        '
        Me.EmailLabel.AutoSize = True
        Me.EmailLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailLabel.Location = New System.Drawing.Point(16, 206)
        Me.EmailLabel.Name = "EmailLabel"
        Me.EmailLabel.Size = New System.Drawing.Size(45, 13)
        Me.EmailLabel.TabIndex = 5
        Me.EmailLabel.Text = "E-Mail :"
        '
        'AliasLabel
        '
        Me.AliasLabel.AutoSize = True
        Me.AliasLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AliasLabel.Location = New System.Drawing.Point(16, 175)
        Me.AliasLabel.Name = "AliasLabel"
        Me.AliasLabel.Size = New System.Drawing.Size(37, 13)
        Me.AliasLabel.TabIndex = 4
        Me.AliasLabel.Text = "Alias : "
        '
        'LastNameLabel
        '
        Me.LastNameLabel.AutoSize = True
        Me.LastNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastNameLabel.Location = New System.Drawing.Point(17, 38)
        Me.LastNameLabel.Name = "LastNameLabel"
        Me.LastNameLabel.Size = New System.Drawing.Size(69, 13)
        Me.LastNameLabel.TabIndex = 3
        Me.LastNameLabel.Text = "Display Name:"
        '
        'DisplayNameLabel
        '
        Me.DisplayNameLabel.AutoSize = True
        Me.DisplayNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayNameLabel.Location = New System.Drawing.Point(16, 64)
        Me.DisplayNameLabel.Name = "DisplayNameLabel"
        Me.DisplayNameLabel.Size = New System.Drawing.Size(86, 13)
        Me.DisplayNameLabel.TabIndex = 2
        Me.DisplayNameLabel.Text = "First Name                  :"
        '
        'InitialsLabel
        '
        Me.InitialsLabel.AutoSize = True
        Me.InitialsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InitialsLabel.Location = New System.Drawing.Point(253, 13)
        Me.InitialsLabel.Name = "InitialsLabel"
        Me.InitialsLabel.Size = New System.Drawing.Size(49, 13)
        Me.InitialsLabel.TabIndex = 1
        Me.InitialsLabel.Text = "Company:"
        '
        'FirstNameLabel
        '
        Me.FirstNameLabel.AutoSize = True
        Me.FirstNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstNameLabel.Location = New System.Drawing.Point(16, 13)
        Me.FirstNameLabel.Name = "FirstNameLabel"
        Me.FirstNameLabel.Size = New System.Drawing.Size(70, 13)
        Me.FirstNameLabel.TabIndex = 0
        Me.FirstNameLabel.Text = "Last Name   :"
        '
        'ContactLookupForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(499, 334)
        Me.Controls.Add(Me.ContactTabs)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ContactLookupForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "User's details"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ContactTabs.ResumeLayout(False)
        Me.DetailsTab.ResumeLayout(False)
        Me.DetailsTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ContactTabs As System.Windows.Forms.TabControl
    Friend WithEvents DetailsTab As System.Windows.Forms.TabPage
    Friend WithEvents TelephoneLabel As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents DepartmentLabel As System.Windows.Forms.Label
    Friend WithEvents EmailLabel As System.Windows.Forms.Label
    Friend WithEvents AliasLabel As System.Windows.Forms.Label
    Friend WithEvents LastNameLabel As System.Windows.Forms.Label
    Friend WithEvents DisplayNameLabel As System.Windows.Forms.Label
    Friend WithEvents InitialsLabel As System.Windows.Forms.Label
    Friend WithEvents FirstNameLabel As System.Windows.Forms.Label
    Friend WithEvents PersonalGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents WebpageLabel As System.Windows.Forms.Label
    Friend WithEvents InitialsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DepartmentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TitleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DisplayNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LastNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WebpageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TelephoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AliasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyLabel As System.Windows.Forms.Label
    Friend WithEvents ContactGroupBox As System.Windows.Forms.GroupBox

End Class
