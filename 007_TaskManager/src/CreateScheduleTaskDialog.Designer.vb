<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CreateScheduleTaskDialog
    Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.Seperator1 = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.TaskNameTextBox = New System.Windows.Forms.TextBox()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ScheduleSettingsPanel = New System.Windows.Forms.Panel()
        Me.grpScheduleMonthly = New System.Windows.Forms.GroupBox()
        Me.cmdSelectMonths = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbDayOfWeek = New System.Windows.Forms.ComboBox()
        Me.cmbWeekPart = New System.Windows.Forms.ComboBox()
        Me.optWeekPart = New System.Windows.Forms.RadioButton()
        Me.lblOfTheMonths = New System.Windows.Forms.Label()
        Me.nudMonthDay = New System.Windows.Forms.NumericUpDown()
        Me.optDay = New System.Windows.Forms.RadioButton()
        Me.grpScheduleOnce = New System.Windows.Forms.GroupBox()
        Me.dtpOnce = New System.Windows.Forms.DateTimePicker()
        Me.lblRunOn = New System.Windows.Forms.Label()
        Me.cmdAdvanced = New System.Windows.Forms.Button()
        Me.dtpStartTime = New System.Windows.Forms.DateTimePicker()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.lblScheduledTask = New System.Windows.Forms.Label()
        Me.lblScheduleDescription = New System.Windows.Forms.Label()
        Me.cmbScheduledTask = New System.Windows.Forms.ComboBox()
        Me.grpScheduleDaily = New System.Windows.Forms.GroupBox()
        Me.nudDay = New System.Windows.Forms.NumericUpDown()
        Me.lblEveryDay = New System.Windows.Forms.Label()
        Me.lblDays = New System.Windows.Forms.Label()
        Me.cmdPassword = New System.Windows.Forms.Button()
        Me.grpScheduleIdle = New System.Windows.Forms.GroupBox()
        Me.lblMinutes = New System.Windows.Forms.Label()
        Me.nudIdle = New System.Windows.Forms.NumericUpDown()
        Me.lblIdleFor = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpScheduleWeekly = New System.Windows.Forms.GroupBox()
        Me.chkSun = New System.Windows.Forms.CheckBox()
        Me.chkSat = New System.Windows.Forms.CheckBox()
        Me.chkFri = New System.Windows.Forms.CheckBox()
        Me.chkThu = New System.Windows.Forms.CheckBox()
        Me.chkWed = New System.Windows.Forms.CheckBox()
        Me.chkTue = New System.Windows.Forms.CheckBox()
        Me.chkMon = New System.Windows.Forms.CheckBox()
        Me.lblWeeksOn = New System.Windows.Forms.Label()
        Me.nudWeek = New System.Windows.Forms.NumericUpDown()
        Me.lblEvery = New System.Windows.Forms.Label()
        Me.txtRunAs = New System.Windows.Forms.TextBox()
        Me.taskPanel = New System.Windows.Forms.Panel()
        Dim TaskNameLabel As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ScheduleSettingsPanel.SuspendLayout()
        Me.grpScheduleMonthly.SuspendLayout()
        CType(Me.nudMonthDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleOnce.SuspendLayout()
        Me.grpScheduleDaily.SuspendLayout()
        CType(Me.nudDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleIdle.SuspendLayout()
        CType(Me.nudIdle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleWeekly.SuspendLayout()
        CType(Me.nudWeek, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.taskPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TaskNameLabel
        '
        TaskNameLabel.AutoSize = True
        TaskNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        TaskNameLabel.Font = New System.Drawing.Font(DialogResources.FontName, 8.25!)
        TaskNameLabel.Location = New System.Drawing.Point(7, 7)
        TaskNameLabel.Name = DialogResources.TaskNameLabelName
        TaskNameLabel.Size = New System.Drawing.Size(63, 13)
        TaskNameLabel.TabIndex = 1
        TaskNameLabel.Text = DialogResources.TaskNameLabelText
        TaskNameLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 40)
        Me.Sep1.Name = DialogResources.Sep1Name
        Me.Sep1.Size = New System.Drawing.Size(513, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = DialogResources.Sep1Text
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = DialogResources.Seperator1Name
        Me.Seperator1.Size = New System.Drawing.Size(513, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(431, 8)
        Me.cmdCancel.Name = DialogResources.CancelButtonName
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = DialogResources.CancelButtonText
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(351, 8)
        Me.cmdOK.Name = DialogResources.OKButtonName
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = DialogResources.OKButtonText
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font(DialogResources.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = DialogResources.BannerLabelName
        Me.BannerLabel.Size = New System.Drawing.Size(482, 30)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = DialogResources.BannerLabelText
        '
        'TaskNameTextBox
        '
        Me.TaskNameTextBox.Location = New System.Drawing.Point(69, 4)
        Me.TaskNameTextBox.Name = DialogResources.TaskNameTextBoxName
        Me.TaskNameTextBox.ReadOnly = True
        Me.TaskNameTextBox.Size = New System.Drawing.Size(306, 21)
        Me.TaskNameTextBox.TabIndex = 2
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = DialogResources.BannerPanelName
        Me.BannerPanel.Size = New System.Drawing.Size(513, 44)
        Me.BannerPanel.TabIndex = 0
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 281)
        Me.ActionPanel.Name = DialogResources.ActionPanelName
        Me.ActionPanel.Size = New System.Drawing.Size(513, 36)
        Me.ActionPanel.TabIndex = 7
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 44)
        Me.Panel2.Name = DialogResources.Panel2Name
        Me.Panel2.Size = New System.Drawing.Size(513, 237)
        Me.Panel2.TabIndex = 8
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ScheduleSettingsPanel)
        Me.Panel3.Controls.Add(Me.taskPanel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = DialogResources.Panel3Name
        Me.Panel3.Size = New System.Drawing.Size(513, 237)
        Me.Panel3.TabIndex = 62
        '
        'ScheduleSettingsPanel
        '
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleMonthly)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleOnce)
        Me.ScheduleSettingsPanel.Controls.Add(Me.cmdAdvanced)
        Me.ScheduleSettingsPanel.Controls.Add(Me.dtpStartTime)
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblStartTime)
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblScheduledTask)
        Me.ScheduleSettingsPanel.Controls.Add(Me.lblScheduleDescription)
        Me.ScheduleSettingsPanel.Controls.Add(Me.cmbScheduledTask)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleDaily)
        Me.ScheduleSettingsPanel.Controls.Add(Me.cmdPassword)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleIdle)
        Me.ScheduleSettingsPanel.Controls.Add(Me.Label1)
        Me.ScheduleSettingsPanel.Controls.Add(Me.grpScheduleWeekly)
        Me.ScheduleSettingsPanel.Controls.Add(Me.txtRunAs)
        Me.ScheduleSettingsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScheduleSettingsPanel.Font = New System.Drawing.Font(DialogResources.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScheduleSettingsPanel.Location = New System.Drawing.Point(0, 31)
        Me.ScheduleSettingsPanel.Name = DialogResources.ScheduleSettingsPanelName
        Me.ScheduleSettingsPanel.Size = New System.Drawing.Size(513, 206)
        Me.ScheduleSettingsPanel.TabIndex = 61
        '
        'grpScheduleMonthly
        '
        Me.grpScheduleMonthly.Controls.Add(Me.cmdSelectMonths)
        Me.grpScheduleMonthly.Controls.Add(Me.Label3)
        Me.grpScheduleMonthly.Controls.Add(Me.cmbDayOfWeek)
        Me.grpScheduleMonthly.Controls.Add(Me.cmbWeekPart)
        Me.grpScheduleMonthly.Controls.Add(Me.optWeekPart)
        Me.grpScheduleMonthly.Controls.Add(Me.lblOfTheMonths)
        Me.grpScheduleMonthly.Controls.Add(Me.nudMonthDay)
        Me.grpScheduleMonthly.Controls.Add(Me.optDay)
        Me.grpScheduleMonthly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleMonthly.Location = New System.Drawing.Point(5, 57)
        Me.grpScheduleMonthly.Name = DialogResources.MonthlyGroupName
        Me.grpScheduleMonthly.Size = New System.Drawing.Size(492, 72)
        Me.grpScheduleMonthly.TabIndex = 58
        Me.grpScheduleMonthly.TabStop = False
        Me.grpScheduleMonthly.Text = DialogResources.MonthlyGroupText
        Me.grpScheduleMonthly.Visible = False
        '
        'cmdSelectMonths
        '
        Me.cmdSelectMonths.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSelectMonths.Location = New System.Drawing.Point(380, 44)
        Me.cmdSelectMonths.Name = DialogResources.SelectMonthsButtonName
        Me.cmdSelectMonths.Size = New System.Drawing.Size(100, 23)
        Me.cmdSelectMonths.TabIndex = 7
        Me.cmdSelectMonths.Text = DialogResources.SelectMonthsButtonText
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(292, 48)
        Me.Label3.Name = DialogResources.Label3Name
        Me.Label3.Size = New System.Drawing.Size(82, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = DialogResources.OfTheMonthsText
        '
        'cmbDayOfWeek
        '
        Me.cmbDayOfWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDayOfWeek.Items.AddRange(New Object() {DialogResources.MonStr, DialogResources.TueStr, DialogResources.WedStr, DialogResources.ThuStr, DialogResources.FriStr, DialogResources.SatStr, DialogResources.SunStr})
        Me.cmbDayOfWeek.Location = New System.Drawing.Point(172, 44)
        Me.cmbDayOfWeek.Name = DialogResources.DayOfWeekComboName
        Me.cmbDayOfWeek.Size = New System.Drawing.Size(116, 21)
        Me.cmbDayOfWeek.TabIndex = 5
        '
        'cmbWeekPart
        '
        Me.cmbWeekPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeekPart.Items.AddRange(New Object() {DialogResources.WeekPartFirstStr, DialogResources.WeekPartSecondStr, DialogResources.WeekPartThirdStr, DialogResources.WeekPartFourthStr, DialogResources.WeekPartLastStr})
        Me.cmbWeekPart.Location = New System.Drawing.Point(64, 44)
        Me.cmbWeekPart.Name = DialogResources.WeekPartComboName
        Me.cmbWeekPart.Size = New System.Drawing.Size(104, 21)
        Me.cmbWeekPart.TabIndex = 4
        '
        'optWeekPart
        '
        Me.optWeekPart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optWeekPart.Location = New System.Drawing.Point(20, 44)
        Me.optWeekPart.Name = DialogResources.WeekPartOptionName
        Me.optWeekPart.Size = New System.Drawing.Size(48, 24)
        Me.optWeekPart.TabIndex = 3
        Me.optWeekPart.Text = DialogResources.WeekPartOptionText
        '
        'lblOfTheMonths
        '
        Me.lblOfTheMonths.AutoSize = True
        Me.lblOfTheMonths.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOfTheMonths.Location = New System.Drawing.Point(128, 20)
        Me.lblOfTheMonths.Name = DialogResources.OfTheMonthsLabelName
        Me.lblOfTheMonths.Size = New System.Drawing.Size(82, 13)
        Me.lblOfTheMonths.TabIndex = 2
        Me.lblOfTheMonths.Text = DialogResources.OfTheMonthsText
        '
        'nudMonthDay
        '
        Me.nudMonthDay.Location = New System.Drawing.Point(64, 20)
        Me.nudMonthDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudMonthDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMonthDay.Name = DialogResources.MonthDayName
        Me.nudMonthDay.Size = New System.Drawing.Size(56, 21)
        Me.nudMonthDay.TabIndex = 1
        Me.nudMonthDay.Tag = DialogResources.MonthDayTag
        Me.nudMonthDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'optDay
        '
        Me.optDay.Checked = True
        Me.optDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDay.Location = New System.Drawing.Point(20, 20)
        Me.optDay.Name = DialogResources.DayOptionName
        Me.optDay.Size = New System.Drawing.Size(48, 15)
        Me.optDay.TabIndex = 0
        Me.optDay.TabStop = True
        Me.optDay.Text = DialogResources.DayOptionText
        '
        'grpScheduleOnce
        '
        Me.grpScheduleOnce.Controls.Add(Me.dtpOnce)
        Me.grpScheduleOnce.Controls.Add(Me.lblRunOn)
        Me.grpScheduleOnce.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleOnce.Location = New System.Drawing.Point(5, 57)
        Me.grpScheduleOnce.Name = DialogResources.OnceGroupName
        Me.grpScheduleOnce.Size = New System.Drawing.Size(316, 72)
        Me.grpScheduleOnce.TabIndex = 59
        Me.grpScheduleOnce.TabStop = False
        Me.grpScheduleOnce.Text = DialogResources.OnceGroupText
        Me.grpScheduleOnce.Visible = False
        '
        'dtpOnce
        '
        Me.dtpOnce.Location = New System.Drawing.Point(64, 24)
        Me.dtpOnce.Name = DialogResources.OnceDateName
        Me.dtpOnce.Size = New System.Drawing.Size(192, 21)
        Me.dtpOnce.TabIndex = 1
        '
        'lblRunOn
        '
        Me.lblRunOn.AutoSize = True
        Me.lblRunOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRunOn.Location = New System.Drawing.Point(20, 24)
        Me.lblRunOn.Name = DialogResources.RunOnLabelName
        Me.lblRunOn.Size = New System.Drawing.Size(45, 13)
        Me.lblRunOn.TabIndex = 0
        Me.lblRunOn.Text = DialogResources.RunOnLabelText
        '
        'cmdAdvanced
        '
        Me.cmdAdvanced.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdvanced.Location = New System.Drawing.Point(386, 30)
        Me.cmdAdvanced.Name = DialogResources.AdvancedButtonName
        Me.cmdAdvanced.Size = New System.Drawing.Size(96, 23)
        Me.cmdAdvanced.TabIndex = 54
        Me.cmdAdvanced.Text = DialogResources.AdvancedButtonText
        Me.cmdAdvanced.Visible = False
        '
        'dtpStartTime
        '
        Me.dtpStartTime.CustomFormat = DialogResources.StartTimeFormat
        Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartTime.Location = New System.Drawing.Point(275, 30)
        Me.dtpStartTime.Name = DialogResources.StartTimePickerName
        Me.dtpStartTime.ShowUpDown = True
        Me.dtpStartTime.Size = New System.Drawing.Size(100, 21)
        Me.dtpStartTime.TabIndex = 53
        Me.dtpStartTime.Value = New Date(2006, 8, 8, 11, 32, 0, 0)
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStartTime.Location = New System.Drawing.Point(214, 34)
        Me.lblStartTime.Name = DialogResources.StartTimeLabelName
        Me.lblStartTime.Size = New System.Drawing.Size(58, 13)
        Me.lblStartTime.TabIndex = 52
        Me.lblStartTime.Text = DialogResources.StartTimeLabelText
        Me.lblStartTime.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblScheduledTask
        '
        Me.lblScheduledTask.AutoSize = True
        Me.lblScheduledTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduledTask.Location = New System.Drawing.Point(7, 34)
        Me.lblScheduledTask.Name = DialogResources.ScheduledTaskLabelName
        Me.lblScheduledTask.Size = New System.Drawing.Size(54, 13)
        Me.lblScheduledTask.TabIndex = 50
        Me.lblScheduledTask.Text = DialogResources.ScheduledTaskLabelText
        Me.lblScheduledTask.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblScheduleDescription
        '
        Me.lblScheduleDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduleDescription.Location = New System.Drawing.Point(5, 133)
        Me.lblScheduleDescription.Name = DialogResources.ScheduleDescriptionLabelName
        Me.lblScheduleDescription.Size = New System.Drawing.Size(488, 33)
        Me.lblScheduleDescription.TabIndex = 55
        Me.lblScheduleDescription.Text = DialogResources.ScheduleDescriptionLabelText
        '
        'cmbScheduledTask
        '
        Me.cmbScheduledTask.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScheduledTask.Items.AddRange(New Object() {DialogResources.ScheduleTaskRunTypeDaily, DialogResources.ScheduleTaskRunTypeWeekly, DialogResources.ScheduleTaskRunTypeMonthly, DialogResources.ScheduleTaskRunTypeOnce, DialogResources.ScheduleTaskRunTypeIdle, DialogResources.ScheduleTaskRunTypeLogon, DialogResources.ScheduleTaskRunTypeIdleTime})
        Me.cmbScheduledTask.Location = New System.Drawing.Point(68, 30)
        Me.cmbScheduledTask.Name = DialogResources.ScheduledTaskComboName
        Me.cmbScheduledTask.Size = New System.Drawing.Size(140, 21)
        Me.cmbScheduledTask.TabIndex = 51
        '
        'grpScheduleDaily
        '
        Me.grpScheduleDaily.Controls.Add(Me.nudDay)
        Me.grpScheduleDaily.Controls.Add(Me.lblEveryDay)
        Me.grpScheduleDaily.Controls.Add(Me.lblDays)
        Me.grpScheduleDaily.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleDaily.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpScheduleDaily.Location = New System.Drawing.Point(5, 57)
        Me.grpScheduleDaily.Name = DialogResources.DailyGroupName
        Me.grpScheduleDaily.Size = New System.Drawing.Size(292, 72)
        Me.grpScheduleDaily.TabIndex = 56
        Me.grpScheduleDaily.TabStop = False
        Me.grpScheduleDaily.Text = DialogResources.DailyGroupText
        Me.grpScheduleDaily.Visible = False
        '
        'nudDay
        '
        Me.nudDay.Location = New System.Drawing.Point(65, 24)
        Me.nudDay.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDay.Name = DialogResources.DayIntervalName
        Me.nudDay.Size = New System.Drawing.Size(64, 21)
        Me.nudDay.TabIndex = 1
        Me.nudDay.Tag = DialogResources.IntervalTag
        Me.nudDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblEveryDay
        '
        Me.lblEveryDay.AutoSize = True
        Me.lblEveryDay.BackColor = System.Drawing.SystemColors.Control
        Me.lblEveryDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEveryDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEveryDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEveryDay.Location = New System.Drawing.Point(20, 24)
        Me.lblEveryDay.Name = DialogResources.EveryDayLabelName
        Me.lblEveryDay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEveryDay.Size = New System.Drawing.Size(35, 13)
        Me.lblEveryDay.TabIndex = 0
        Me.lblEveryDay.Text = DialogResources.EveryLabelText
        '
        'lblDays
        '
        Me.lblDays.AutoSize = True
        Me.lblDays.BackColor = System.Drawing.SystemColors.Control
        Me.lblDays.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDays.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDays.Location = New System.Drawing.Point(137, 24)
        Me.lblDays.Name = DialogResources.DaysLabelName
        Me.lblDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDays.Size = New System.Drawing.Size(38, 13)
        Me.lblDays.TabIndex = 2
        Me.lblDays.Text = DialogResources.DaysLabelText
        '
        'cmdPassword
        '
        Me.cmdPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPassword.Location = New System.Drawing.Point(386, 3)
        Me.cmdPassword.Name = DialogResources.PasswordButtonName
        Me.cmdPassword.Size = New System.Drawing.Size(96, 23)
        Me.cmdPassword.TabIndex = 49
        Me.cmdPassword.Text = DialogResources.PasswordButtonText
        '
        'grpScheduleIdle
        '
        Me.grpScheduleIdle.Controls.Add(Me.lblMinutes)
        Me.grpScheduleIdle.Controls.Add(Me.nudIdle)
        Me.grpScheduleIdle.Controls.Add(Me.lblIdleFor)
        Me.grpScheduleIdle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleIdle.Location = New System.Drawing.Point(5, 57)
        Me.grpScheduleIdle.Name = DialogResources.IdleGroupName
        Me.grpScheduleIdle.Size = New System.Drawing.Size(352, 72)
        Me.grpScheduleIdle.TabIndex = 60
        Me.grpScheduleIdle.TabStop = False
        Me.grpScheduleIdle.Text = DialogResources.IdleGroupText
        Me.grpScheduleIdle.Visible = False
        '
        'lblMinutes
        '
        Me.lblMinutes.AutoSize = True
        Me.lblMinutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMinutes.Location = New System.Drawing.Point(276, 24)
        Me.lblMinutes.Name = DialogResources.MinutesLabelName
        Me.lblMinutes.Size = New System.Drawing.Size(52, 13)
        Me.lblMinutes.TabIndex = 2
        Me.lblMinutes.Text = DialogResources.MinutesLabelText
        '
        'nudIdle
        '
        Me.nudIdle.Location = New System.Drawing.Point(212, 24)
        Me.nudIdle.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudIdle.Name = DialogResources.IdleIntervalName
        Me.nudIdle.Size = New System.Drawing.Size(56, 21)
        Me.nudIdle.TabIndex = 1
        Me.nudIdle.Tag = DialogResources.IdleIntervalTag
        '
        'lblIdleFor
        '
        Me.lblIdleFor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblIdleFor.Location = New System.Drawing.Point(20, 24)
        Me.lblIdleFor.Name = DialogResources.IdleForLabelName
        Me.lblIdleFor.Size = New System.Drawing.Size(208, 23)
        Me.lblIdleFor.TabIndex = 0
        Me.lblIdleFor.Text = DialogResources.IdleForLabelText
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(7, 7)
        Me.Label1.Name = DialogResources.Label1Name
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = DialogResources.RunAsLabelText
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'grpScheduleWeekly
        '
        Me.grpScheduleWeekly.Controls.Add(Me.chkSun)
        Me.grpScheduleWeekly.Controls.Add(Me.chkSat)
        Me.grpScheduleWeekly.Controls.Add(Me.chkFri)
        Me.grpScheduleWeekly.Controls.Add(Me.chkThu)
        Me.grpScheduleWeekly.Controls.Add(Me.chkWed)
        Me.grpScheduleWeekly.Controls.Add(Me.chkTue)
        Me.grpScheduleWeekly.Controls.Add(Me.chkMon)
        Me.grpScheduleWeekly.Controls.Add(Me.lblWeeksOn)
        Me.grpScheduleWeekly.Controls.Add(Me.nudWeek)
        Me.grpScheduleWeekly.Controls.Add(Me.lblEvery)
        Me.grpScheduleWeekly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleWeekly.Location = New System.Drawing.Point(5, 57)
        Me.grpScheduleWeekly.Name = DialogResources.WeeklyGroupName
        Me.grpScheduleWeekly.Size = New System.Drawing.Size(492, 72)
        Me.grpScheduleWeekly.TabIndex = 57
        Me.grpScheduleWeekly.TabStop = False
        Me.grpScheduleWeekly.Text = DialogResources.WeeklyGroupText
        Me.grpScheduleWeekly.Visible = False
        '
        'chkSun
        '
        Me.chkSun.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSun.Location = New System.Drawing.Point(328, 44)
        Me.chkSun.Name = DialogResources.SunCheckName
        Me.chkSun.Size = New System.Drawing.Size(44, 16)
        Me.chkSun.TabIndex = 9
        Me.chkSun.Text = DialogResources.SunCheckText
        '
        'chkSat
        '
        Me.chkSat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSat.Location = New System.Drawing.Point(276, 44)
        Me.chkSat.Name = DialogResources.SatCheckName
        Me.chkSat.Size = New System.Drawing.Size(44, 16)
        Me.chkSat.TabIndex = 8
        Me.chkSat.Text = DialogResources.SatCheckText
        '
        'chkFri
        '
        Me.chkFri.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFri.Location = New System.Drawing.Point(220, 44)
        Me.chkFri.Name = DialogResources.FriCheckName
        Me.chkFri.Size = New System.Drawing.Size(44, 16)
        Me.chkFri.TabIndex = 7
        Me.chkFri.Text = DialogResources.FriCheckText
        '
        'chkThu
        '
        Me.chkThu.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkThu.Location = New System.Drawing.Point(376, 24)
        Me.chkThu.Name = DialogResources.ThuCheckName
        Me.chkThu.Size = New System.Drawing.Size(44, 16)
        Me.chkThu.TabIndex = 6
        Me.chkThu.Text = DialogResources.ThuCheckText
        '
        'chkWed
        '
        Me.chkWed.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkWed.Location = New System.Drawing.Point(328, 24)
        Me.chkWed.Name = DialogResources.WedCheckName
        Me.chkWed.Size = New System.Drawing.Size(48, 16)
        Me.chkWed.TabIndex = 5
        Me.chkWed.Text = DialogResources.WedCheckText
        '
        'chkTue
        '
        Me.chkTue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTue.Location = New System.Drawing.Point(276, 24)
        Me.chkTue.Name = DialogResources.TueCheckName
        Me.chkTue.Size = New System.Drawing.Size(44, 16)
        Me.chkTue.TabIndex = 4
        Me.chkTue.Text = DialogResources.TueCheckText
        '
        'chkMon
        '
        Me.chkMon.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMon.Location = New System.Drawing.Point(220, 24)
        Me.chkMon.Name = DialogResources.MonCheckName
        Me.chkMon.Size = New System.Drawing.Size(44, 16)
        Me.chkMon.TabIndex = 3
        Me.chkMon.Text = DialogResources.MonCheckText
        '
        'lblWeeksOn
        '
        Me.lblWeeksOn.AutoSize = True
        Me.lblWeeksOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWeeksOn.Location = New System.Drawing.Point(145, 24)
        Me.lblWeeksOn.Name = DialogResources.WeeksOnLabelName
        Me.lblWeeksOn.Size = New System.Drawing.Size(60, 13)
        Me.lblWeeksOn.TabIndex = 2
        Me.lblWeeksOn.Text = DialogResources.WeeksOnLabelText
        '
        'nudWeek
        '
        Me.nudWeek.Location = New System.Drawing.Point(65, 24)
        Me.nudWeek.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudWeek.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWeek.Name = DialogResources.WeekIntervalName
        Me.nudWeek.Size = New System.Drawing.Size(76, 21)
        Me.nudWeek.TabIndex = 1
        Me.nudWeek.Tag = DialogResources.IntervalTag
        Me.nudWeek.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblEvery
        '
        Me.lblEvery.AutoSize = True
        Me.lblEvery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEvery.Location = New System.Drawing.Point(20, 24)
        Me.lblEvery.Name = DialogResources.EveryLabelName
        Me.lblEvery.Size = New System.Drawing.Size(35, 13)
        Me.lblEvery.TabIndex = 0
        Me.lblEvery.Text = DialogResources.EveryLabelText
        '
        'txtRunAs
        '
        Me.txtRunAs.Location = New System.Drawing.Point(68, 3)
        Me.txtRunAs.Name = DialogResources.RunAsTextBoxName
        Me.txtRunAs.Size = New System.Drawing.Size(307, 21)
        Me.txtRunAs.TabIndex = 48
        '
        'taskPanel
        '
        Me.taskPanel.Controls.Add(Me.TaskNameTextBox)
        Me.taskPanel.Controls.Add(TaskNameLabel)
        Me.taskPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.taskPanel.Location = New System.Drawing.Point(0, 0)
        Me.taskPanel.Name = DialogResources.TaskPanelName
        Me.taskPanel.Size = New System.Drawing.Size(513, 31)
        Me.taskPanel.TabIndex = 62
        '
        'CreateScheduleTaskDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(513, 317)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font(DialogResources.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = DialogResources.ModuleName
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = DialogResources.DialogTitle
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ScheduleSettingsPanel.ResumeLayout(False)
        Me.ScheduleSettingsPanel.PerformLayout()
        Me.grpScheduleMonthly.ResumeLayout(False)
        Me.grpScheduleMonthly.PerformLayout()
        CType(Me.nudMonthDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleOnce.ResumeLayout(False)
        Me.grpScheduleOnce.PerformLayout()
        Me.grpScheduleDaily.ResumeLayout(False)
        Me.grpScheduleDaily.PerformLayout()
        CType(Me.nudDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleIdle.ResumeLayout(False)
        Me.grpScheduleIdle.PerformLayout()
        CType(Me.nudIdle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleWeekly.ResumeLayout(False)
        Me.grpScheduleWeekly.PerformLayout()
        CType(Me.nudWeek, System.ComponentModel.ISupportInitialize).EndInit()
        Me.taskPanel.ResumeLayout(False)
        Me.taskPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents TaskNameTextBox As System.Windows.Forms.TextBox
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ScheduleSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents grpScheduleMonthly As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSelectMonths As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbDayOfWeek As System.Windows.Forms.ComboBox
    Friend WithEvents cmbWeekPart As System.Windows.Forms.ComboBox
    Friend WithEvents optWeekPart As System.Windows.Forms.RadioButton
    Friend WithEvents lblOfTheMonths As System.Windows.Forms.Label
    Friend WithEvents nudMonthDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents optDay As System.Windows.Forms.RadioButton
    Friend WithEvents grpScheduleOnce As System.Windows.Forms.GroupBox
    Friend WithEvents dtpOnce As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblRunOn As System.Windows.Forms.Label
    Friend WithEvents cmdAdvanced As System.Windows.Forms.Button
    Friend WithEvents dtpStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents lblScheduledTask As System.Windows.Forms.Label
    Friend WithEvents lblScheduleDescription As System.Windows.Forms.Label
    Friend WithEvents cmbScheduledTask As System.Windows.Forms.ComboBox
    Friend WithEvents grpScheduleDaily As System.Windows.Forms.GroupBox
    Friend WithEvents nudDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEveryDay As System.Windows.Forms.Label
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents cmdPassword As System.Windows.Forms.Button
    Friend WithEvents grpScheduleIdle As System.Windows.Forms.GroupBox
    Friend WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents nudIdle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblIdleFor As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpScheduleWeekly As System.Windows.Forms.GroupBox
    Friend WithEvents chkSun As System.Windows.Forms.CheckBox
    Friend WithEvents chkSat As System.Windows.Forms.CheckBox
    Friend WithEvents chkFri As System.Windows.Forms.CheckBox
    Friend WithEvents chkThu As System.Windows.Forms.CheckBox
    Friend WithEvents chkWed As System.Windows.Forms.CheckBox
    Friend WithEvents chkTue As System.Windows.Forms.CheckBox
    Friend WithEvents chkMon As System.Windows.Forms.CheckBox
    Friend WithEvents lblWeeksOn As System.Windows.Forms.Label
    Friend WithEvents nudWeek As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEvery As System.Windows.Forms.Label
    Friend WithEvents txtRunAs As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents taskPanel As System.Windows.Forms.Panel

End Class
