using System.IO;
using System.Net;
using Pelvera.SharePoint.Remoting.RequestManagement;
using SharePointStandIn;
using Xunit;

namespace SPUIManagement.Tests
{
    public class DataFileCountTests : DataFolderTest
    {
        // The data file viewer counts what each address of the batch file holds: a site's
        // address counts the site, its sub-sites, their visible lists and items; a list's address
        // inside a site counts that list's items.
        [Fact]
        public void SiteAndListAddressesAreCounted()
        {
            using (var server = StandInServer.StartOnFreePort(Path.Combine(Folder, "farm")))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/team\","
                    + "\"Lists\":[{\"Title\":\"Docs\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/team/Docs\",\"Items\":[{\"Values\":{\"FileLeafRef\":\"a.docx\"}},{\"Values\":{\"FileLeafRef\":\"b.docx\"}}]}],"
                    + "\"Webs\":[{\"Title\":\"Sub\",\"ServerRelativeUrl\":\"/sites/team/sub\",\"Lists\":[{\"Title\":\"Tasks\",\"BaseTemplate\":100,\"RootFolderUrl\":\"/sites/team/sub/Lists/Tasks\",\"Items\":[{\"Values\":{\"Title\":\"t\"}}]}]}]}}]}");
                var manager = new RemoteContextManager(new NetworkCredential("ann", "pw"), string.Empty, SPAuthenticationMode.Windows, StsProvider.SharePointOnPremises, null);
                string site = server.BaseUrl + "/sites/team";

                ServerObject web = manager.CreateObject(site, out string error, null);
                web.CalculateRecursive(null, "Webs", true, true);

                Assert.Equal(string.Empty, error);
                Assert.Equal(site, web.Url, ignoreCase: true);
                Assert.Equal(2, web.TotalWebs);
                Assert.Equal(3, web.TotalItems);

                ServerObject containing = manager.CreateObject(site + "/Docs", out error, null);
                var list = containing.GetRemoteObjectTypeToProcess(site + "/Docs", out RemoteObjectType type) as ServerRemoteList;

                Assert.NotEqual(site + "/Docs", containing.Url);
                Assert.Equal(RemoteObjectType.List, type);
                Assert.Equal(2, list.TotalItems);
            }
        }
    }
}
