Imports System.Net
Imports System.Net.Sockets
Imports System.ServiceModel
Imports Pelvera.Office.Application.Logging
Imports XPlicaServerAgent

Public Class ServerAgentTests

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ' J009-2: the window started with a port hosts the agent, and a client reaches it at /SPHost
    ' the way the performance tuner pages call it.
    <Fact>
    Public Sub StartedWindowAnswersUpdateUserNameAndPassword()
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ProductName = "DockitServerAgent"
        writer.ErrorLogPath = Path.Combine(Path.GetTempPath(), "agent-test-" & Guid.NewGuid().ToString("N"))
        Dim port As String = FreePort().ToString()

        Using agent As New XPlicaSPServerAgent(port, String.Empty)
            Try
                Assert.Equal(CommunicationState.Opened, agent.ServHost.State)
                Dim factory As New ChannelFactory(Of ISharePointAgent)(New BasicHttpBinding(), New EndpointAddress("http://localhost:" & port & "/SPHost"))
                factory.CreateChannel().UpdateUserNameAndPassword("agentuser", "", "AGENTDOMAIN")
                factory.Close()

                Assert.Equal("agentuser", SharePointAgent.AgentCredential.UserName)
                Assert.Equal("AGENTDOMAIN", SharePointAgent.AgentCredential.Domain)
                Assert.Contains("Service is started.", File.ReadAllText(writer.ErrorLogFile))
            Finally
                agent.ServHost.Close()
            End Try
        End Using
    End Sub

End Class
