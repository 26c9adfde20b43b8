Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScheduleMonthOptionsDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkMonthDec As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthNov As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthOct As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthSep As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthAug As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthJul As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthJun As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthMay As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthApr As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthMar As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthFeb As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonthJan As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScheduleMonthOptionsDialog))
        Me.chkMonthDec = New System.Windows.Forms.CheckBox
        Me.chkMonthNov = New System.Windows.Forms.CheckBox
        Me.chkMonthOct = New System.Windows.Forms.CheckBox
        Me.chkMonthSep = New System.Windows.Forms.CheckBox
        Me.chkMonthAug = New System.Windows.Forms.CheckBox
        Me.chkMonthJul = New System.Windows.Forms.CheckBox
        Me.chkMonthJun = New System.Windows.Forms.CheckBox
        Me.chkMonthMay = New System.Windows.Forms.CheckBox
        Me.chkMonthApr = New System.Windows.Forms.CheckBox
        Me.chkMonthMar = New System.Windows.Forms.CheckBox
        Me.chkMonthFeb = New System.Windows.Forms.CheckBox
        Me.chkMonthJan = New System.Windows.Forms.CheckBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkMonthDec
        '
        Me.chkMonthDec.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthDec.Checked = True
        Me.chkMonthDec.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthDec.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthDec, "chkMonthDec")
        Me.chkMonthDec.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthDec.Name = "chkMonthDec"
        Me.chkMonthDec.Tag = "12"
        Me.chkMonthDec.UseVisualStyleBackColor = False
        '
        'chkMonthNov
        '
        Me.chkMonthNov.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthNov.Checked = True
        Me.chkMonthNov.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthNov.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthNov, "chkMonthNov")
        Me.chkMonthNov.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthNov.Name = "chkMonthNov"
        Me.chkMonthNov.Tag = "11"
        Me.chkMonthNov.UseVisualStyleBackColor = False
        '
        'chkMonthOct
        '
        Me.chkMonthOct.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthOct.Checked = True
        Me.chkMonthOct.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthOct.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthOct, "chkMonthOct")
        Me.chkMonthOct.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthOct.Name = "chkMonthOct"
        Me.chkMonthOct.Tag = "10"
        Me.chkMonthOct.UseVisualStyleBackColor = False
        '
        'chkMonthSep
        '
        Me.chkMonthSep.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthSep.Checked = True
        Me.chkMonthSep.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthSep.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthSep, "chkMonthSep")
        Me.chkMonthSep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthSep.Name = "chkMonthSep"
        Me.chkMonthSep.Tag = "9"
        Me.chkMonthSep.UseVisualStyleBackColor = False
        '
        'chkMonthAug
        '
        Me.chkMonthAug.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthAug.Checked = True
        Me.chkMonthAug.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthAug.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthAug, "chkMonthAug")
        Me.chkMonthAug.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthAug.Name = "chkMonthAug"
        Me.chkMonthAug.Tag = "8"
        Me.chkMonthAug.UseVisualStyleBackColor = False
        '
        'chkMonthJul
        '
        Me.chkMonthJul.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthJul.Checked = True
        Me.chkMonthJul.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthJul.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthJul, "chkMonthJul")
        Me.chkMonthJul.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthJul.Name = "chkMonthJul"
        Me.chkMonthJul.Tag = "7"
        Me.chkMonthJul.UseVisualStyleBackColor = False
        '
        'chkMonthJun
        '
        Me.chkMonthJun.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthJun.Checked = True
        Me.chkMonthJun.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthJun.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthJun, "chkMonthJun")
        Me.chkMonthJun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthJun.Name = "chkMonthJun"
        Me.chkMonthJun.Tag = "6"
        Me.chkMonthJun.UseVisualStyleBackColor = False
        '
        'chkMonthMay
        '
        Me.chkMonthMay.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthMay.Checked = True
        Me.chkMonthMay.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthMay.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthMay, "chkMonthMay")
        Me.chkMonthMay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthMay.Name = "chkMonthMay"
        Me.chkMonthMay.Tag = "5"
        Me.chkMonthMay.UseVisualStyleBackColor = False
        '
        'chkMonthApr
        '
        Me.chkMonthApr.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthApr.Checked = True
        Me.chkMonthApr.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthApr.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthApr, "chkMonthApr")
        Me.chkMonthApr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthApr.Name = "chkMonthApr"
        Me.chkMonthApr.Tag = "4"
        Me.chkMonthApr.UseVisualStyleBackColor = False
        '
        'chkMonthMar
        '
        Me.chkMonthMar.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthMar.Checked = True
        Me.chkMonthMar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthMar.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthMar, "chkMonthMar")
        Me.chkMonthMar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthMar.Name = "chkMonthMar"
        Me.chkMonthMar.Tag = "3"
        Me.chkMonthMar.UseVisualStyleBackColor = False
        '
        'chkMonthFeb
        '
        Me.chkMonthFeb.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthFeb.Checked = True
        Me.chkMonthFeb.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthFeb.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthFeb, "chkMonthFeb")
        Me.chkMonthFeb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthFeb.Name = "chkMonthFeb"
        Me.chkMonthFeb.Tag = "2"
        Me.chkMonthFeb.UseVisualStyleBackColor = False
        '
        'chkMonthJan
        '
        Me.chkMonthJan.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonthJan.Checked = True
        Me.chkMonthJan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonthJan.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.chkMonthJan, "chkMonthJan")
        Me.chkMonthJan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonthJan.Name = "chkMonthJan"
        Me.chkMonthJan.Tag = "1"
        Me.chkMonthJan.UseVisualStyleBackColor = False
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        '
        'ScheduleMonthOptionsDialog
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.chkMonthJan)
        Me.Controls.Add(Me.chkMonthFeb)
        Me.Controls.Add(Me.chkMonthMar)
        Me.Controls.Add(Me.chkMonthApr)
        Me.Controls.Add(Me.chkMonthMay)
        Me.Controls.Add(Me.chkMonthJun)
        Me.Controls.Add(Me.chkMonthJul)
        Me.Controls.Add(Me.chkMonthAug)
        Me.Controls.Add(Me.chkMonthSep)
        Me.Controls.Add(Me.chkMonthOct)
        Me.Controls.Add(Me.chkMonthNov)
        Me.Controls.Add(Me.chkMonthDec)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ScheduleMonthOptionsDialog"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
