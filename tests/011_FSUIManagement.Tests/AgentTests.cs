using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using Pelvera.XPlica.Client;
using Xunit;

namespace FSUIManagement.Tests
{
    public class AgentTests
    {
        // The performance tuner's test call reaches the server agent at the address the
        // agent listens on (http://server:port/SPHost) and hands it the account.
        [Fact]
        public void TunerCallReachesTheServerAgent()
        {
            var writer = Pelvera.Office.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Office.Application.Logging.LogFileType.Text);
            writer.ProductName = "DockitServerAgent";
            writer.ErrorLogPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "agent-" + System.Guid.NewGuid().ToString("N"));
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            var host = new ServiceHost(typeof(XPlicaServerAgent.SharePointAgent), new System.Uri("http://localhost:" + port));
            host.AddServiceEndpoint(typeof(XPlicaServerAgent.ISharePointAgent), new BasicHttpBinding(), "SPHost");
            host.Open();
            try
            {
                var factory = new ChannelFactory<ISharePointAgent>(new BasicHttpBinding(), new EndpointAddress("http://localhost:" + port + "/" + "SPHost"));
                factory.CreateChannel().UpdateUserNameAndPassword("tuner", "", "DOMAIN");
                factory.Close();

                Assert.Equal("tuner", XPlicaServerAgent.SharePointAgent.AgentCredential.UserName);
                Assert.Equal("DOMAIN", XPlicaServerAgent.SharePointAgent.AgentCredential.Domain);
            }
            finally
            {
                host.Close();
                if (System.IO.Directory.Exists(writer.ErrorLogPath)) { System.IO.Directory.Delete(writer.ErrorLogPath, true); }
            }
        }
    }
}
