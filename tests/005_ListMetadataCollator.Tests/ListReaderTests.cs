using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities;
using Pelvera.SharePoint.Core;
using SharePointStandIn;
using Xunit;

namespace ListMetadataCollator.Tests
{
    /// <summary>
    /// The connect step against the SharePoint stand-in server: the context signs in and the
    /// library typed in the URL is mounted with the columns the export page offers.
    /// </summary>
    [Collection(StandInSiteTest.Context)]
    public class ListReaderTests : StandInSiteTest
    {
        private const string Farm = "{\"Sites\":[{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/team\",\"Lists\":[{\"Title\":\"Docs\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/team/Docs\","
            + "\"Fields\":[{\"InternalName\":\"Due\",\"Title\":\"Due Date\",\"TypeAsString\":\"DateTime\"},{\"InternalName\":\"Secret\",\"Title\":\"Secret\",\"Hidden\":true}],"
            + "\"Items\":[{\"Id\":1,\"Values\":{\"Title\":\"Report\",\"FileLeafRef\":\"report.docx\",\"FileRef\":\"/sites/team/Docs/report.docx\"}},{\"Id\":2,\"Values\":{\"Title\":\"Plan\",\"FileLeafRef\":\"plan.docx\",\"FileRef\":\"/sites/team/Docs/plan.docx\"}}]}]}}]}";

        public ListReaderTests() : base(Farm) { }

        [Fact]
        public void ConnectMountsTheLibraryWithItsColumns()
        {
            using (var context = SPClaimsContext.CreateContextAsync(_server.BaseUrl + "/sites/team", new NetworkCredential("admin", "secret", "standin")).Result)
            {
                var entry = context.GetDocumentAsyncWithRetry(_server.BaseUrl + "/sites/team/_api/web/GetList('/sites/team/Docs')").Result;
                var id = Guid.Parse(entry.CreateNavigator().SelectSingleNode("//m:properties/d:Id", SPClaimsContext.DefaultNamespaces).Value);
                var list = new SPListCache(context, context.Web, id);
                list.MountAsync().Wait();

                Assert.Equal("Docs", list.Title);
                Assert.Equal(SPBaseType.DocumentLibrary, list.BaseType);
                Assert.Equal("/sites/team/Docs", list.ServerRelativeUrl);
                Assert.Equal(2, list.ItemCount);
                SPFieldCache due = list.CachedFields.Single(f => f.InternalName == "Due");
                Assert.Equal("Due Date", due.DisplayName);
                Assert.Equal("DateTime", due.FieldType);
                Assert.True(list.CachedFields.Single(f => f.InternalName == "Secret").Hidden);
                Assert.Equal("(UTC) Coordinated Universal Time", list.ParentWeb.WebTimeZoneDescription.Result);
            }
        }
    }
}
