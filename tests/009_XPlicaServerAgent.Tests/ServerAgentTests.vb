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

    ' The window started with a port hosts the agent, and a client reaches it at /SPHost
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

    Private Shared Function Control(Of T)(agent As XPlicaSPServerAgent, name As String) As T
        Return CType(GetType(XPlicaSPServerAgent).GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(agent), T)
    End Function

    ' Runs an action, answering each message box it shows with the given button.
    Private Shared Sub Answering(answer As String, action As Action)
        Using timer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                           box.Controls.OfType(Of System.Windows.Forms.Button)().First(Function(b) b.Text.Replace("&", "") = answer).PerformClick()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
    End Sub

    ' A port another program holds: the start fails, is logged, and leaves the agent stopped with
    ' Start still offered.
    <Fact>
    Public Sub BusyPortLeavesTheAgentStopped()
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ProductName = "DockitServerAgent"
        writer.ErrorLogPath = Path.Combine(Path.GetTempPath(), "agent-test-" & Guid.NewGuid().ToString("N"))
        ' Main sets the start-up log writer before the window opens.
        GetType(XPlicaSPServerAgent).Assembly.GetType("XPlicaServerAgent.StartUp").GetField("errorLogWriter").SetValue(Nothing, writer)
        Dim holder As New TcpListener(IPAddress.Loopback, 0)
        holder.Start()
        Try
            Using agent As New XPlicaSPServerAgent(CType(holder.LocalEndpoint, IPEndPoint).Port.ToString(), String.Empty)
                Assert.Equal("Service stopped.", Control(Of System.Windows.Forms.Label)(agent, "lblStatus").Text)
                Assert.True(Control(Of System.Windows.Forms.Button)(agent, "btn_start").Enabled)
                Assert.False(Control(Of System.Windows.Forms.Button)(agent, "stopBtn").Enabled)
            End Using
            Assert.True(File.Exists(writer.ErrorLogFile))
        Finally
            holder.Stop()
        End Try
    End Sub

    ' Stop asks first: Yes closes the host and offers Start again, No leaves the agent running.
    <Theory>
    <InlineData("Yes", CommunicationState.Closed, True)>
    <InlineData("No", CommunicationState.Opened, False)>
    Public Sub StopAsksBeforeClosingTheHost(answer As String, state As CommunicationState, startOffered As Boolean)
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ErrorLogPath = Path.Combine(Path.GetTempPath(), "agent-test-" & Guid.NewGuid().ToString("N"))
        Using agent As New XPlicaSPServerAgent(FreePort().ToString(), String.Empty)
            Try
                agent.Show()
                Answering(answer, Sub() Control(Of System.Windows.Forms.Button)(agent, "stopBtn").PerformClick())
                Assert.Equal(state, agent.ServHost.State)
                Assert.Equal(startOffered, Control(Of System.Windows.Forms.Button)(agent, "btn_start").Enabled)
            Finally
                agent.ServHost.Close()
            End Try
        End Using
    End Sub

End Class
