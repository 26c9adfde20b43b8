<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindNamesDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FindNamesDialog))
        Me.AddButton = New System.Windows.Forms.Button()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.FindNamesLabel = New System.Windows.Forms.Label()
        Me.DisplayNameLabel = New System.Windows.Forms.Label()
        Me.LastNameLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.CompanyLabel = New System.Windows.Forms.Label()
        Me.OfficeLabel = New System.Windows.Forms.Label()
        Me.DepartmentLabel = New System.Windows.Forms.Label()
        Me.CityLabel = New System.Windows.Forms.Label()
        Me.StateLabel = New System.Windows.Forms.Label()
        Me.CountryLabel = New System.Windows.Forms.Label()
        Me.DisplayNameBox = New System.Windows.Forms.TextBox()
        Me.LastNameBox = New System.Windows.Forms.TextBox()
        Me.TitleBox = New System.Windows.Forms.TextBox()
        Me.CompanyBox = New System.Windows.Forms.TextBox()
        Me.OfficeBox = New System.Windows.Forms.TextBox()
        Me.FirstNameBox = New System.Windows.Forms.TextBox()
        Me.AliasBox = New System.Windows.Forms.TextBox()
        Me.DepartmentBox = New System.Windows.Forms.TextBox()
        Me.CityBox = New System.Windows.Forms.TextBox()
        Me.FindInCombo = New System.Windows.Forms.ComboBox()
        Me.ResultsList = New System.Windows.Forms.ListView()
        Me.RecipientsLabel = New System.Windows.Forms.Label()
        Me.FindButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.PropertiesButton = New System.Windows.Forms.Button()
        Me.ToButton = New System.Windows.Forms.Button()
        Me.CcButton = New System.Windows.Forms.Button()
        Me.BccButton = New System.Windows.Forms.Button()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.NoEntriesLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'AddButton
        '
        Me.AddButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.AddButton.Location = New System.Drawing.Point(641, 175)
        Me.AddButton.Name = PayloadStore.bbf()
        Me.AddButton.Size = New System.Drawing.Size(147, 29)
        Me.AddButton.TabIndex = 7
        Me.AddButton.Text = PayloadStore.bbf()
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(640, 227)
        Me.RemoveButton.Name = PayloadStore.bbg()
        Me.RemoveButton.Size = New System.Drawing.Size(90, 26)
        Me.RemoveButton.TabIndex = 8
        Me.RemoveButton.Text = PayloadStore.bbg()
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'FindNamesLabel
        '
        Me.FindNamesLabel.AutoSize = True
        Me.FindNamesLabel.Location = New System.Drawing.Point(2, 15)
        Me.FindNamesLabel.Name = PayloadStore.bbh()
        Me.FindNamesLabel.Size = New System.Drawing.Size(77, 13)
        Me.FindNamesLabel.TabIndex = 9
        Me.FindNamesLabel.Text = PayloadStore.bbi()
        Me.FindNamesLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DisplayNameLabel
        '
        Me.DisplayNameLabel.AutoSize = True
        Me.DisplayNameLabel.Location = New System.Drawing.Point(7, 47)
        Me.DisplayNameLabel.Name = PayloadStore.р()
        Me.DisplayNameLabel.Size = New System.Drawing.Size(72, 13)
        Me.DisplayNameLabel.TabIndex = 10
        Me.DisplayNameLabel.Text = PayloadStore.bbj()
        Me.DisplayNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LastNameLabel
        '
        Me.LastNameLabel.AutoSize = True
        Me.LastNameLabel.Location = New System.Drawing.Point(21, 78)
        Me.LastNameLabel.Name = PayloadStore.о()
        Me.LastNameLabel.Size = New System.Drawing.Size(58, 13)
        Me.LastNameLabel.TabIndex = 13
        Me.LastNameLabel.Text = PayloadStore.bbk()
        Me.LastNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Location = New System.Drawing.Point(52, 106)
        Me.TitleLabel.Name = PayloadStore.ж()
        Me.TitleLabel.Size = New System.Drawing.Size(27, 13)
        Me.TitleLabel.TabIndex = 14
        Me.TitleLabel.Text = PayloadStore.bbl()
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CompanyLabel
        '
        Me.CompanyLabel.AutoSize = True
        Me.CompanyLabel.Location = New System.Drawing.Point(28, 131)
        Me.CompanyLabel.Name = PayloadStore.bbm()
        Me.CompanyLabel.Size = New System.Drawing.Size(51, 13)
        Me.CompanyLabel.TabIndex = 15
        Me.CompanyLabel.Text = PayloadStore.bbn()
        Me.CompanyLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OfficeLabel
        '
        Me.OfficeLabel.AutoSize = True
        Me.OfficeLabel.Location = New System.Drawing.Point(44, 161)
        Me.OfficeLabel.Name = PayloadStore.bbo()
        Me.OfficeLabel.Size = New System.Drawing.Size(35, 13)
        Me.OfficeLabel.TabIndex = 16
        Me.OfficeLabel.Text = PayloadStore.bbp()
        Me.OfficeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DepartmentLabel
        '
        Me.DepartmentLabel.AutoSize = True
        Me.DepartmentLabel.Location = New System.Drawing.Point(266, 77)
        Me.DepartmentLabel.Name = PayloadStore.bbq()
        Me.DepartmentLabel.Size = New System.Drawing.Size(55, 13)
        Me.DepartmentLabel.TabIndex = 17
        Me.DepartmentLabel.Text = PayloadStore.bbr()
        Me.DepartmentLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CityLabel
        '
        Me.CityLabel.AutoSize = True
        Me.CityLabel.Location = New System.Drawing.Point(292, 104)
        Me.CityLabel.Name = PayloadStore.bbs()
        Me.CityLabel.Size = New System.Drawing.Size(29, 13)
        Me.CityLabel.TabIndex = 18
        Me.CityLabel.Text = PayloadStore.bbt()
        Me.CityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StateLabel
        '
        Me.StateLabel.AutoSize = True
        Me.StateLabel.Location = New System.Drawing.Point(260, 129)
        Me.StateLabel.Name = PayloadStore.bbu()
        Me.StateLabel.Size = New System.Drawing.Size(62, 13)
        Me.StateLabel.TabIndex = 19
        Me.StateLabel.Text = PayloadStore.bbv()
        Me.StateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CountryLabel
        '
        Me.CountryLabel.AutoSize = True
        Me.CountryLabel.Location = New System.Drawing.Point(297, 155)
        Me.CountryLabel.Name = PayloadStore.bbw()
        Me.CountryLabel.Size = New System.Drawing.Size(24, 13)
        Me.CountryLabel.TabIndex = 20
        Me.CountryLabel.Text = PayloadStore.bbx()
        Me.CountryLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DisplayNameBox
        '
        Me.DisplayNameBox.Location = New System.Drawing.Point(82, 44)
        Me.DisplayNameBox.Name = PayloadStore.Я()
        Me.DisplayNameBox.Size = New System.Drawing.Size(406, 20)
        Me.DisplayNameBox.TabIndex = 21
        '
        'LastNameBox
        '
        Me.LastNameBox.Location = New System.Drawing.Point(82, 75)
        Me.LastNameBox.Name = PayloadStore.bby()
        Me.LastNameBox.Size = New System.Drawing.Size(166, 20)
        Me.LastNameBox.TabIndex = 22
        '
        'TitleBox
        '
        Me.TitleBox.Location = New System.Drawing.Point(82, 102)
        Me.TitleBox.Name = PayloadStore.Ю()
        Me.TitleBox.Size = New System.Drawing.Size(166, 20)
        Me.TitleBox.TabIndex = 23
        '
        'CompanyBox
        '
        Me.CompanyBox.Location = New System.Drawing.Point(82, 128)
        Me.CompanyBox.Name = PayloadStore.У()
        Me.CompanyBox.Size = New System.Drawing.Size(166, 20)
        Me.CompanyBox.TabIndex = 24
        '
        'OfficeBox
        '
        Me.OfficeBox.Location = New System.Drawing.Point(82, 157)
        Me.OfficeBox.Name = PayloadStore.bbz()
        Me.OfficeBox.Size = New System.Drawing.Size(166, 20)
        Me.OfficeBox.TabIndex = 25
        '
        'FirstNameBox
        '
        Me.FirstNameBox.Location = New System.Drawing.Point(324, 74)
        Me.FirstNameBox.Name = PayloadStore.б()
        Me.FirstNameBox.Size = New System.Drawing.Size(164, 20)
        Me.FirstNameBox.TabIndex = 26
        '
        'AliasBox
        '
        Me.AliasBox.Location = New System.Drawing.Point(324, 100)
        Me.AliasBox.Name = PayloadStore.Ъ()
        Me.AliasBox.Size = New System.Drawing.Size(164, 20)
        Me.AliasBox.TabIndex = 27
        '
        'DepartmentBox
        '
        Me.DepartmentBox.Location = New System.Drawing.Point(324, 126)
        Me.DepartmentBox.Name = PayloadStore.Э()
        Me.DepartmentBox.Size = New System.Drawing.Size(164, 20)
        Me.DepartmentBox.TabIndex = 28
        '
        'CityBox
        '
        Me.CityBox.Location = New System.Drawing.Point(324, 152)
        Me.CityBox.Name = PayloadStore.bca()
        Me.CityBox.Size = New System.Drawing.Size(164, 20)
        Me.CityBox.TabIndex = 29
        '
        'FindInCombo
        '
        Me.FindInCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FindInCombo.FormattingEnabled = True
        Me.FindInCombo.Location = New System.Drawing.Point(82, 12)
        Me.FindInCombo.Name = PayloadStore.bcb()
        Me.FindInCombo.Size = New System.Drawing.Size(406, 21)
        Me.FindInCombo.TabIndex = 30
        '
        'ResultsList
        '
        Me.ResultsList.Location = New System.Drawing.Point(15, 207)
        Me.ResultsList.Name = PayloadStore.bcc()
        Me.ResultsList.Size = New System.Drawing.Size(473, 198)
        Me.ResultsList.TabIndex = 31
        Me.ResultsList.UseCompatibleStateImageBehavior = False
        Me.ResultsList.View = System.Windows.Forms.View.Details
        '
        'RecipientsLabel
        '
        Me.RecipientsLabel.AutoSize = True
        Me.RecipientsLabel.Location = New System.Drawing.Point(44, 430)
        Me.RecipientsLabel.Name = PayloadStore.bcd()
        Me.RecipientsLabel.Size = New System.Drawing.Size(90, 13)
        Me.RecipientsLabel.TabIndex = 32
        Me.RecipientsLabel.Text = PayloadStore.bce()
        '
        'FindButton
        '
        Me.FindButton.Location = New System.Drawing.Point(449, 178)
        Me.FindButton.Name = PayloadStore.bcf()
        Me.FindButton.Size = New System.Drawing.Size(39, 23)
        Me.FindButton.TabIndex = 33
        Me.FindButton.Text = PayloadStore.bcg()
        Me.FindButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(440, 424)
        Me.CloseButton.Name = PayloadStore.aqj()
        Me.CloseButton.Size = New System.Drawing.Size(48, 23)
        Me.CloseButton.TabIndex = 34
        Me.CloseButton.Text = PayloadStore.bch()
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'PropertiesButton
        '
        Me.PropertiesButton.Location = New System.Drawing.Point(359, 425)
        Me.PropertiesButton.Name = PayloadStore.bci()
        Me.PropertiesButton.Size = New System.Drawing.Size(75, 23)
        Me.PropertiesButton.TabIndex = 35
        Me.PropertiesButton.Text = PayloadStore.bcj()
        Me.PropertiesButton.UseVisualStyleBackColor = True
        '
        'ToButton
        '
        Me.ToButton.Location = New System.Drawing.Point(144, 424)
        Me.ToButton.Name = PayloadStore.bck()
        Me.ToButton.Size = New System.Drawing.Size(48, 23)
        Me.ToButton.TabIndex = 37
        Me.ToButton.Text = PayloadStore.bcl()
        Me.ToButton.UseVisualStyleBackColor = True
        '
        'CcButton
        '
        Me.CcButton.Location = New System.Drawing.Point(198, 424)
        Me.CcButton.Name = PayloadStore.bcm()
        Me.CcButton.Size = New System.Drawing.Size(48, 23)
        Me.CcButton.TabIndex = 38
        Me.CcButton.Text = PayloadStore.bcn()
        Me.CcButton.UseVisualStyleBackColor = True
        '
        'BccButton
        '
        Me.BccButton.AutoSize = True
        Me.BccButton.Location = New System.Drawing.Point(252, 424)
        Me.BccButton.Name = PayloadStore.bco()
        Me.BccButton.Size = New System.Drawing.Size(48, 23)
        Me.BccButton.TabIndex = 39
        Me.BccButton.Text = PayloadStore.bcp()
        Me.BccButton.UseVisualStyleBackColor = True
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject(PayloadStore.bcq()), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, PayloadStore.bab())
        Me.ImageList.Images.SetKeyName(1, PayloadStore.azz())
        Me.ImageList.Images.SetKeyName(2, PayloadStore.baa())
        '
        'NoEntriesLabel
        '
        Me.NoEntriesLabel.AutoSize = True
        Me.NoEntriesLabel.BackColor = System.Drawing.SystemColors.Window
        Me.NoEntriesLabel.Location = New System.Drawing.Point(195, 280)
        Me.NoEntriesLabel.Name = PayloadStore.bcr()
        Me.NoEntriesLabel.Size = New System.Drawing.Size(114, 13)
        Me.NoEntriesLabel.TabIndex = 41
        Me.NoEntriesLabel.Text = PayloadStore.bcs()
        '
        'FindNamesDialog
        '
        Me.AcceptButton = Me.FindButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(500, 459)
        Me.Controls.Add(Me.NoEntriesLabel)
        Me.Controls.Add(Me.BccButton)
        Me.Controls.Add(Me.CcButton)
        Me.Controls.Add(Me.ToButton)
        Me.Controls.Add(Me.PropertiesButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.FindButton)
        Me.Controls.Add(Me.RecipientsLabel)
        Me.Controls.Add(Me.ResultsList)
        Me.Controls.Add(Me.FindInCombo)
        Me.Controls.Add(Me.CityBox)
        Me.Controls.Add(Me.DepartmentBox)
        Me.Controls.Add(Me.AliasBox)
        Me.Controls.Add(Me.FirstNameBox)
        Me.Controls.Add(Me.OfficeBox)
        Me.Controls.Add(Me.CompanyBox)
        Me.Controls.Add(Me.TitleBox)
        Me.Controls.Add(Me.LastNameBox)
        Me.Controls.Add(Me.DisplayNameBox)
        Me.Controls.Add(Me.CountryLabel)
        Me.Controls.Add(Me.StateLabel)
        Me.Controls.Add(Me.CityLabel)
        Me.Controls.Add(Me.DepartmentLabel)
        Me.Controls.Add(Me.OfficeLabel)
        Me.Controls.Add(Me.CompanyLabel)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.LastNameLabel)
        Me.Controls.Add(Me.DisplayNameLabel)
        Me.Controls.Add(Me.FindNamesLabel)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.AddButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = PayloadStore.azt()
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = PayloadStore.bct()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents FindNamesLabel As System.Windows.Forms.Label
    Friend WithEvents DisplayNameLabel As System.Windows.Forms.Label
    Friend WithEvents LastNameLabel As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents CompanyLabel As System.Windows.Forms.Label
    Friend WithEvents OfficeLabel As System.Windows.Forms.Label
    Friend WithEvents DepartmentLabel As System.Windows.Forms.Label
    Friend WithEvents CityLabel As System.Windows.Forms.Label
    Friend WithEvents StateLabel As System.Windows.Forms.Label
    Friend WithEvents CountryLabel As System.Windows.Forms.Label
    Friend WithEvents DisplayNameBox As System.Windows.Forms.TextBox
    Friend WithEvents LastNameBox As System.Windows.Forms.TextBox
    Friend WithEvents TitleBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyBox As System.Windows.Forms.TextBox
    Friend WithEvents OfficeBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstNameBox As System.Windows.Forms.TextBox
    Friend WithEvents AliasBox As System.Windows.Forms.TextBox
    Friend WithEvents DepartmentBox As System.Windows.Forms.TextBox
    Friend WithEvents CityBox As System.Windows.Forms.TextBox
    Friend WithEvents FindInCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ResultsList As System.Windows.Forms.ListView
    Friend WithEvents RecipientsLabel As System.Windows.Forms.Label
    Friend WithEvents FindButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents PropertiesButton As System.Windows.Forms.Button
    Friend WithEvents ToButton As System.Windows.Forms.Button
    Friend WithEvents CcButton As System.Windows.Forms.Button
    Friend WithEvents BccButton As System.Windows.Forms.Button
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents NoEntriesLabel As System.Windows.Forms.Label
End Class
