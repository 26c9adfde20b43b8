Imports System.Net.Sockets

Public Class SupportRequestTests

    ''' <summary>
    ''' Starts Debian's aiosmtpd (package python3-aiosmtpd) on the loopback port that App.config
    ''' names; it stores each mail it takes in a maildir under the given folder.
    ''' </summary>
    Private Shared Function StartSmtpServer(ByVal maildir As String) As Process
        Dim server As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:25025 -c aiosmtpd.handlers.Mailbox """ & maildir & """") With {.UseShellExecute = False})
        For attempt As Integer = 1 To 50
            Try
                Using probe As New TcpClient("127.0.0.1", 25025)
                    Return server
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        server.Kill()
        Throw New InvalidOperationException("The loopback SMTP server did not start.")
    End Function

    ' When the shell cannot take the request, the mail window sends it through the SMTP
    ' server the user types.
    <Fact>
    Public Sub MailWindowSendsTheRequestThroughTheTypedServer()
        Dim maildir As String = Path.Combine(Path.GetTempPath(), "support-mail-" & Guid.NewGuid().ToString("N"))
        Dim server As Process = StartSmtpServer(maildir)
        Try
            Using mail As New MailWindow(1033)
                mail.Show()
                mail.Activate()
                Application.DoEvents()
                mail.SmtpServerBox.Text = "localhost"
                mail.FromAddressBox.Text = "jane@example.com"
                mail.ToAddressBox.Text = "support@example.com"
                mail.SendButton.PerformClick()

                Assert.Equal(DialogResult.OK, mail.DialogResult)
            End Using
            Dim received As String() = Directory.GetFiles(Path.Combine(maildir, "new"))
            Assert.Single(received)
            Dim message As String = File.ReadAllText(received(0))
            Assert.Contains("To: support@example.com", message)
            Assert.Contains("<jane@example.com>", message)
        Finally
            server.Kill()
        End Try
    End Sub

End Class
