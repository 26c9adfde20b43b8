using System;
using System.IO;
using System.Linq;
using System.Net;
using Pelvera.SharePoint.Remoting.RequestManagement;
using SharePointStandIn;
using Xunit;

namespace DockitMigrator.Tests
{
    // The SharePoint inventory opens the source site, walks its lists and sub-sites and
    // counts their items and the users of the site's user list; a list that is not there throws,
    // which the page logs and skips.
    public class PlannerInventoryTests
    {
        [Fact]
        public void SiteListsSubSitesAndItemsAreCounted()
        {
            string folder = Path.Combine(Path.GetTempPath(), "008-planner-" + Guid.NewGuid().ToString("N"));
            using (var server = StandInServer.StartOnFreePort(folder))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/team\","
                    + "\"Lists\":[{\"Title\":\"Docs\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/team/Docs\",\"Items\":[{\"Values\":{\"FileLeafRef\":\"a.docx\"}},{\"Values\":{\"FileLeafRef\":\"b.docx\"}}]}],"
                    + "\"Webs\":[{\"Title\":\"Sub\",\"ServerRelativeUrl\":\"/sites/team/sub\",\"Lists\":[{\"Title\":\"Tasks\",\"BaseTemplate\":100,\"RootFolderUrl\":\"/sites/team/sub/Lists/Tasks\",\"Items\":[{\"Values\":{\"Title\":\"t\"}}]}]}]}}]}");
                var manager = new RequestManagement(new NetworkCredential("ann", "pw"), string.Empty, SPAuthenticationMode.ManageRequest, StsProvider.CustomSTSProvider);
                string provider = string.Empty;

                DMS site = manager.GetDMSInstance(server.BaseUrl + "/sites/team", ref provider);
                DMS sub = site.Webs.Single();

                Assert.Equal("Team", site.GetWebName());
                Assert.Equal(2, site.Lists.Single(l => l.Title == "Docs").GetItemCount());
                Assert.Equal(2, site.GetListByName("Docs").GetItemCount());
                Assert.Equal(server.BaseUrl + "/sites/team/sub", sub.GetWebUrl(), ignoreCase: true);
                Assert.Equal(1, sub.Lists.GetByTitle("Tasks").GetItemCount());
                Assert.Empty(sub.Webs);
                Assert.True(site.Lists.GetByTitle(site.GetListTitle()).GetItemCount() > 0);
                Assert.ThrowsAny<Exception>(() => site.GetListByName("Missing").GetItemCount());
            }
        }
    }
}
