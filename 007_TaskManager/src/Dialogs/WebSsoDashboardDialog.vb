' Stand-in for the Web single sign-on dashboard: the federated sign-in service it reports on is
' not rebuilt here, so the dialog only says so.
Namespace Dialogs
    Public Class WebSsoDashboardDialog
        Inherits Form

        Public Shared Sub LaunchAssistant()
        End Sub

        Public Sub New(siteUrl As String)
            Text = "Web SSO"
            Controls.Add(New Label With {.Dock = DockStyle.Fill, .Text = "Web single sign-on is not available."})
            StartPosition = FormStartPosition.CenterParent
        End Sub
    End Class
End Namespace
