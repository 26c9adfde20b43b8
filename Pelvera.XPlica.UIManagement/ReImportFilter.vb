Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

''' <summary>
''' Asks whether a migration job's failed and unprocessed items are run again: it names the job and
''' the activity file the items come from; OK runs the re-import, Cancel leaves the job as it is.
''' </summary>
Public Class ReImportFilter
    Inherits Form

    Public ReadOnly Property Settings As TaskSettings
    Public ReadOnly Property ActivityPath As String

    Public Sub New(settings As TaskSettings, activityPath As String)
        Me.Settings = settings
        Me.ActivityPath = activityPath
        Text = "Re-import"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Drawing.Size(420, 120)
        Dim info As New Label With {.AutoSize = False, .Dock = DockStyle.Top, .Height = 70,
            .Text = "Run the failed and unprocessed items of """ & settings.TaskName & """ again?" & Environment.NewLine & activityPath}
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Left = 240, .Top = 80}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Left = 330, .Top = 80}
        Controls.AddRange(New Control() {info, ok, cancel})
        AcceptButton = ok
        CancelButton = cancel
    End Sub
End Class
