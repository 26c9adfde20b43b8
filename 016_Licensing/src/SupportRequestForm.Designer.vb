<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SupportRequestForm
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
        Me.ProductBannerLabel = New System.Windows.Forms.Label()
        Me.TopSeparator = New System.Windows.Forms.GroupBox()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.SubmitButton = New System.Windows.Forms.Button()
        Me.ButtonSeparator = New System.Windows.Forms.GroupBox()
        Me.TransactionLabel = New System.Windows.Forms.Label()
        Me.TransactionTextBox = New System.Windows.Forms.TextBox()
        Me.ContactNameLabel = New System.Windows.Forms.Label()
        Me.ContactNameTextBox = New System.Windows.Forms.TextBox()
        Me.EmailLabel = New System.Windows.Forms.Label()
        Me.EmailTextBox = New System.Windows.Forms.TextBox()
        Me.CompanyNameLabel = New System.Windows.Forms.Label()
        Me.CompanyNameTextBox = New System.Windows.Forms.TextBox()
        Me.LicenseTypeLabel = New System.Windows.Forms.Label()
        Me.LicenseTypeTextBox = New System.Windows.Forms.TextBox()
        Me.ExampleLabel = New System.Windows.Forms.Label()
        Me.PhoneLabel = New System.Windows.Forms.Label()
        Me.CountryCodeTextBox = New System.Windows.Forms.TextBox()
        Me.PhoneExampleLabel = New System.Windows.Forms.Label()
        Me.AreaCodeTextBox = New System.Windows.Forms.TextBox()
        Me.PhoneNumberTextBox = New System.Windows.Forms.TextBox()
        Me.HintPopup = New System.Windows.Forms.ToolTip(Me.components)
        Me.OptionalLabel = New System.Windows.Forms.Label()
        Me.ComputerNameLabel = New System.Windows.Forms.Label()
        Me.ComputerNameTextBox = New System.Windows.Forms.TextBox()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProductBannerLabel
        '
        Me.ProductBannerLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductBannerLabel.Location = New System.Drawing.Point(0, 3)
        Me.ProductBannerLabel.Name = "lblProductBanner"
        Me.ProductBannerLabel.Size = New System.Drawing.Size(390, 44)
        Me.ProductBannerLabel.TabIndex = 1
        Me.ProductBannerLabel.Text = "Enter your information below to request a non-revenue (nfr) license request."
        '
        'TopSeparator
        '
        Me.TopSeparator.Location = New System.Drawing.Point(-15, 40)
        Me.TopSeparator.Name = "GroupBox1"
        Me.TopSeparator.Size = New System.Drawing.Size(419, 3)
        Me.TopSeparator.TabIndex = 3
        Me.TopSeparator.TabStop = False
        Me.TopSeparator.Text = "GroupBox1"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Controls.Add(Me.SubmitButton)
        Me.ActionPanel.Controls.Add(Me.ButtonSeparator)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 328)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(395, 36)
        Me.ActionPanel.TabIndex = 4
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(315, 9)
        Me.CloseButton.Name = "btnCancel"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 24
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'SubmitButton
        '
        Me.SubmitButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SubmitButton.Location = New System.Drawing.Point(237, 9)
        Me.SubmitButton.Name = "cmdSubmit"
        Me.SubmitButton.Size = New System.Drawing.Size(75, 23)
        Me.SubmitButton.TabIndex = 23
        Me.SubmitButton.Text = "Submit"
        '
        'ButtonSeparator
        '
        Me.ButtonSeparator.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonSeparator.Location = New System.Drawing.Point(0, 0)
        Me.ButtonSeparator.Name = "Sep2"
        Me.ButtonSeparator.Size = New System.Drawing.Size(395, 3)
        Me.ButtonSeparator.TabIndex = 20
        Me.ButtonSeparator.TabStop = False
        Me.ButtonSeparator.Text = "GroupBox1"
        '
        'TransactionLabel
        '
        Me.TransactionLabel.AutoSize = True
        Me.TransactionLabel.Location = New System.Drawing.Point(7, 220)
        Me.TransactionLabel.Name = "lblOptional"
        Me.TransactionLabel.Size = New System.Drawing.Size(57, 13)
        Me.TransactionLabel.TabIndex = 15
        Me.TransactionLabel.Text = "Optional :"
        '
        'TransactionTextBox
        '
        Me.TransactionTextBox.Location = New System.Drawing.Point(122, 220)
        Me.TransactionTextBox.Name = "txtAreaCode"
        Me.TransactionTextBox.Size = New System.Drawing.Size(196, 20)
        Me.TransactionTextBox.TabIndex = 16
        '
        'ContactNameLabel
        '
        Me.ContactNameLabel.AutoSize = True
        Me.ContactNameLabel.Location = New System.Drawing.Point(7, 56)
        Me.ContactNameLabel.Name = "lblPhone"
        Me.ContactNameLabel.Size = New System.Drawing.Size(88, 13)
        Me.ContactNameLabel.TabIndex = 4
        Me.ContactNameLabel.Text = "Contact Name :"
        '
        'ContactNameTextBox
        '
        Me.ContactNameTextBox.Location = New System.Drawing.Point(122, 53)
        Me.ContactNameTextBox.Name = "txtPhoneNumber"
        Me.ContactNameTextBox.Size = New System.Drawing.Size(196, 20)
        Me.ContactNameTextBox.TabIndex = 5
        '
        'EmailLabel
        '
        Me.EmailLabel.AutoSize = True
        Me.EmailLabel.Location = New System.Drawing.Point(7, 127)
        Me.EmailLabel.Name = "lblTransaction"
        Me.EmailLabel.Size = New System.Drawing.Size(45, 13)
        Me.EmailLabel.TabIndex = 8
        Me.EmailLabel.Text = "e-Mail :"
        '
        'EmailTextBox
        '
        Me.EmailTextBox.Location = New System.Drawing.Point(122, 124)
        Me.EmailTextBox.Name = "txtTransaction"
        Me.EmailTextBox.Size = New System.Drawing.Size(196, 20)
        Me.EmailTextBox.TabIndex = 9
        '
        'CompanyNameLabel
        '
        Me.CompanyNameLabel.AutoSize = True
        Me.CompanyNameLabel.Location = New System.Drawing.Point(7, 89)
        Me.CompanyNameLabel.Name = "lblContactName"
        Me.CompanyNameLabel.Size = New System.Drawing.Size(61, 13)
        Me.CompanyNameLabel.TabIndex = 6
        Me.CompanyNameLabel.Text = "Company :"
        '
        'CompanyNameTextBox
        '
        Me.CompanyNameTextBox.Location = New System.Drawing.Point(122, 86)
        Me.CompanyNameTextBox.Name = "txtContactName"
        Me.CompanyNameTextBox.Size = New System.Drawing.Size(196, 20)
        Me.CompanyNameTextBox.TabIndex = 7
        '
        'LicenseTypeLabel
        '
        Me.LicenseTypeLabel.AutoSize = True
        Me.LicenseTypeLabel.Location = New System.Drawing.Point(7, 279)
        Me.LicenseTypeLabel.Name = "lblEmailID"
        Me.LicenseTypeLabel.Size = New System.Drawing.Size(74, 13)
        Me.LicenseTypeLabel.TabIndex = 19
        Me.LicenseTypeLabel.Text = "CC e-mail ID :"
        '
        'LicenseTypeTextBox
        '
        Me.LicenseTypeTextBox.Location = New System.Drawing.Point(122, 275)
        Me.LicenseTypeTextBox.Name = "txtEmail"
        Me.LicenseTypeTextBox.Size = New System.Drawing.Size(196, 20)
        Me.LicenseTypeTextBox.TabIndex = 20
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(122, 304)
        Me.ExampleLabel.Name = "lblCompanyName"
        Me.ExampleLabel.Size = New System.Drawing.Size(164, 13)
        Me.ExampleLabel.TabIndex = 21
        Me.ExampleLabel.Text = "(person receiving the license)"
        '
        'PhoneLabel
        '
        Me.PhoneLabel.AutoSize = True
        Me.PhoneLabel.Location = New System.Drawing.Point(7, 164)
        Me.PhoneLabel.Name = "lblLicenseType"
        Me.PhoneLabel.Size = New System.Drawing.Size(48, 13)
        Me.PhoneLabel.TabIndex = 10
        Me.PhoneLabel.Text = "Country :"
        '
        'CountryCodeTextBox
        '
        Me.CountryCodeTextBox.Location = New System.Drawing.Point(122, 161)
        Me.CountryCodeTextBox.Name = "txtLicenseType"
        Me.CountryCodeTextBox.Size = New System.Drawing.Size(53, 20)
        Me.CountryCodeTextBox.TabIndex = 11
        '
        'PhoneExampleLabel
        '
        Me.PhoneExampleLabel.AutoSize = True
        Me.PhoneExampleLabel.Location = New System.Drawing.Point(119, 192)
        Me.PhoneExampleLabel.Name = "lblExample"
        Me.PhoneExampleLabel.Size = New System.Drawing.Size(190, 13)
        Me.PhoneExampleLabel.TabIndex = 14
        Me.PhoneExampleLabel.Text = "e.g. Country Code : 91; Area Code : 22"
        '
        'AreaCodeTextBox
        '
        Me.AreaCodeTextBox.Location = New System.Drawing.Point(181, 161)
        Me.AreaCodeTextBox.Name = "txtCountryCode"
        Me.AreaCodeTextBox.Size = New System.Drawing.Size(53, 20)
        Me.AreaCodeTextBox.TabIndex = 12
        '
        'PhoneNumberTextBox
        '
        Me.PhoneNumberTextBox.Location = New System.Drawing.Point(240, 161)
        Me.PhoneNumberTextBox.Name = PayloadStore.awd()
        Me.PhoneNumberTextBox.Size = New System.Drawing.Size(122, 20)
        Me.PhoneNumberTextBox.TabIndex = 13
        '
        'OptionalLabel
        '
        Me.OptionalLabel.AutoSize = True
        Me.OptionalLabel.Location = New System.Drawing.Point(321, 279)
        Me.OptionalLabel.Name = "lblPhoneExample"
        Me.OptionalLabel.Size = New System.Drawing.Size(52, 13)
        Me.OptionalLabel.TabIndex = 22
        Me.OptionalLabel.Text = "; separate"
        '
        'ComputerNameLabel
        '
        Me.ComputerNameLabel.AutoSize = True
        Me.ComputerNameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComputerNameLabel.Location = New System.Drawing.Point(7, 249)
        Me.ComputerNameLabel.Name = "lblFullComputerName"
        Me.ComputerNameLabel.Size = New System.Drawing.Size(112, 13)
        Me.ComputerNameLabel.TabIndex = 17
        Me.ComputerNameLabel.Text = "FullComputer Name : "
        '
        'ComputerNameTextBox
        '
        Me.ComputerNameTextBox.Location = New System.Drawing.Point(122, 246)
        Me.ComputerNameTextBox.Name = "txtFullComputerName"
        Me.ComputerNameTextBox.Size = New System.Drawing.Size(240, 20)
        Me.ComputerNameTextBox.TabIndex = 18
        '
        'SupportRequestForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(395, 364)
        Me.Controls.Add(Me.ComputerNameTextBox)
        Me.Controls.Add(Me.ComputerNameLabel)
        Me.Controls.Add(Me.OptionalLabel)
        Me.Controls.Add(Me.PhoneNumberTextBox)
        Me.Controls.Add(Me.AreaCodeTextBox)
        Me.Controls.Add(Me.PhoneExampleLabel)
        Me.Controls.Add(Me.CountryCodeTextBox)
        Me.Controls.Add(Me.PhoneLabel)
        Me.Controls.Add(Me.ExampleLabel)
        Me.Controls.Add(Me.LicenseTypeTextBox)
        Me.Controls.Add(Me.LicenseTypeLabel)
        Me.Controls.Add(Me.CompanyNameTextBox)
        Me.Controls.Add(Me.CompanyNameLabel)
        Me.Controls.Add(Me.EmailTextBox)
        Me.Controls.Add(Me.EmailLabel)
        Me.Controls.Add(Me.ContactNameTextBox)
        Me.Controls.Add(Me.ContactNameLabel)
        Me.Controls.Add(Me.TransactionTextBox)
        Me.Controls.Add(Me.TransactionLabel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.TopSeparator)
        Me.Controls.Add(Me.ProductBannerLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Help_Contact_Sales_Form"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Request Software License"
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProductBannerLabel As System.Windows.Forms.Label
    Friend WithEvents TopSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents SubmitButton As System.Windows.Forms.Button
    Friend WithEvents ButtonSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents TransactionLabel As System.Windows.Forms.Label
    Friend WithEvents TransactionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContactNameLabel As System.Windows.Forms.Label
    Friend WithEvents ContactNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EmailLabel As System.Windows.Forms.Label
    Friend WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyNameLabel As System.Windows.Forms.Label
    Friend WithEvents CompanyNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents PhoneLabel As System.Windows.Forms.Label
    Friend WithEvents CountryCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PhoneExampleLabel As System.Windows.Forms.Label
    Friend WithEvents AreaCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PhoneNumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HintPopup As System.Windows.Forms.ToolTip
    Friend WithEvents OptionalLabel As System.Windows.Forms.Label
    Friend WithEvents ComputerNameLabel As System.Windows.Forms.Label
    Friend WithEvents ComputerNameTextBox As System.Windows.Forms.TextBox
End Class
