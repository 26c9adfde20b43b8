namespace Pelvera.Dockit.Services15.Tests
{
    using System;
    using System.Text;
    using System.Web.Services.Protocols;
    using Pelvera.DocKIT.Utilities.ListManagement;
    using Pelvera.DocKIT.Utilities.XPlicaListManagement12;
    using Xunit;

    /// <summary>The web service on the loopback farm host, called through the program's own agent client, over a SharePoint stand-in site.</summary>
    public class AgentClientTests
    {
        [Fact]
        public void Verify_IsRefusedWithoutTheLicenceService()
        {
            using (var standIn = new StandIn())
            using (FarmHost host = FarmHost.Start(standIn))
            using (var client = new SPMetadataUpdaterService { Url = host.Url + "/sites/team/_vti_bin/XPlicaListManagement.asmx" })
            {
                client.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = "parity", ServiceVersion = "1" };

                Assert.Throws<SoapException>(() => client.Verify());
            }
        }

        [Fact]
        public void SaveWSPDocument_AddsASolutionThatGetWSPDocumentReturns()
        {
            using (var standIn = new StandIn())
            using (FarmHost host = FarmHost.Start(standIn))
            using (var client = new SPMetadataUpdaterService { Url = host.Url + "/sites/team/_vti_bin/XPlicaListManagement.asmx" })
            {
                String name = "tools-" + Guid.NewGuid().ToString("N") + ".wsp";
                Byte[] package = Encoding.UTF8.GetBytes("solution package");

                Assert.True(client.SaveWSPDocument(package, name));
                Assert.Contains(name, client.GetFeaturesList());
                Assert.Equal(package, client.GetWSPDocument(name));
            }
        }

        [Fact]
        public void AddAttachment_ChangesTheStandInSitesItem()
        {
            using (var standIn = new StandIn())
            using (FarmHost host = FarmHost.Start(standIn))
            using (var client = new SPMetadataUpdaterService { Url = host.Url + "/sites/team/_vti_bin/XPlicaListManagement.asmx" })
            using (var lists = new Lists { Url = standIn.Server.BaseUrl + "/sites/team/_vti_bin/Lists.asmx" })
            {
                client.AddAttachment("/sites/team/Lists/Tasks/1_.000", "minutes.txt", Encoding.UTF8.GetBytes("minutes"));

                var attachments = lists.GetAttachmentCollection("Tasks", "1");
                Assert.Equal(standIn.Server.BaseUrl + "/sites/team/Lists/Tasks/Attachments/1/minutes.txt", attachments.InnerText);
            }
        }
    }
}
