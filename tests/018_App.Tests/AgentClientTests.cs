namespace Pelvera.Dockit.Services15.Tests
{
    using System;
    using System.Text;
    using System.Web.Services.Protocols;
    using Pelvera.DocKIT.Utilities.XPlicaListManagement12;
    using Xunit;

    /// <summary>The web service on the loopback farm host, called through the program's own agent client.</summary>
    public class AgentClientTests
    {
        [Fact]
        public void Verify_IsRefusedWithoutTheLicenceService()
        {
            using (FarmHost host = FarmHost.Start())
            using (var client = new SPMetadataUpdaterService { Url = host.ServiceUrl })
            {
                client.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = "parity", ServiceVersion = "1" };

                Assert.Throws<SoapException>(() => client.Verify());
            }
        }

        [Fact]
        public void UpdateListItemSystemMetadata_IsRefusedWithoutATicket()
        {
            using (FarmHost host = FarmHost.Start())
            using (var client = new SPMetadataUpdaterService { Url = host.ServiceUrl })
            {
                client.SPMetadataUpdaterHeaderValue = new SPMetadataUpdaterHeader { ServiceTicket = Guid.NewGuid().ToString(), RequestToken = "token", RequestParity = "parity" };
                var details = new SPMetadataUpdateDetails
                {
                    UpdateType = SPMetadataUpdateType.UpdateSystemDates,
                    SystemDateUpdateType = SPSystemDateUpdateType.UpdateLastModified,
                    Modified = new DateTime(2001, 2, 3, 4, 5, 6, DateTimeKind.Utc),
                };

                Assert.Throws<SoapException>(() => client.UpdateListItemSystemMetadata("Lists/Tasks/1_.000", details));
            }
        }

        [Fact]
        public void SaveWSPDocument_AddsASolutionThatGetWSPDocumentReturns()
        {
            using (FarmHost host = FarmHost.Start())
            using (var client = new SPMetadataUpdaterService { Url = host.ServiceUrl })
            {
                String name = "tools-" + Guid.NewGuid().ToString("N") + ".wsp";
                Byte[] package = Encoding.UTF8.GetBytes("solution package");

                Assert.True(client.SaveWSPDocument(package, name));
                Assert.Contains(name, client.GetFeaturesList());
                Assert.Equal(package, client.GetWSPDocument(name));
            }
        }
    }
}
