using System;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using Pelvera.DocKIT.Utilities;
using Pelvera.SharePoint.Core;
using Xunit;

namespace ListMetadataCollator.Tests
{
    /// <summary>
    /// J005-2: a list of three items exported to CSV the way the connect page and the export
    /// button drive ListExport: the context, the list mounted from its page, the button's settings
    /// and field lists, then ExportMetadata and Completion, and the file read back.
    /// </summary>
    [Collection(StandInSiteTest.Context)]
    public class ListExportTests : StandInSiteTest
    {
        private const string Farm = "{\"Sites\":[{\"Users\":[{\"Id\":7,\"LoginName\":\"standin\\\\ann\",\"Title\":\"Ann\"},{\"Id\":8,\"LoginName\":\"standin\\\\bob\",\"Title\":\"Bob\"}],"
            + "\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/team\",\"Lists\":[{\"Title\":\"Tasks\",\"BaseTemplate\":100,\"Fields\":[{\"InternalName\":\"Status\",\"Title\":\"Status\"}],\"Items\":["
            + "{\"Id\":1,\"Values\":{\"Title\":\"Report\",\"Status\":\"Final\"}},{\"Id\":2,\"Values\":{\"Title\":\"Plan\",\"Status\":\"Open\"}},{\"Id\":3,\"Values\":{\"Title\":\"Memo\",\"Status\":\"Draft\"}}]}]}}]}";

        public ListExportTests() : base(Farm) { }

        [Fact]
        public void ExportWritesEachItemOnceAndReadsTheSiteUsers()
        {
            using (var context = SPClaimsContext.CreateContextAsync(_server.BaseUrl + "/sites/team/Lists/Tasks", new NetworkCredential("ann", "secret", "standin")).Result)
            {
                var page = context.GetDocumentAsyncWithRetry(string.Format(Constants.ListViewURL, context.Web.Url, "/sites/team/Lists/Tasks")).Result;
                var id = new Guid(page.CreateNavigator().SelectSingleNode(Constants.PubNodePath, SPClaimsContext.DefaultNamespaces).SelectSingleNode(Constants.ListPath, SPClaimsContext.DefaultNamespaces).Value);
                var list = new SPListCache(context, context.Web, id);
                list.MountAsync().Wait();
                var lists = new ConcurrentDictionary<Guid, SPListCache>();
                lists.TryAdd(id, list);

                var settings = new ListMetadataCollatorSettings();
                settings.ExportFile.MetadatafilePath = _folder;
                settings.MetadataFile.FileName = "Tasks";
                settings.MetadataFile.FileType = FileTypeOption.CSV;
                settings.FolderOptions.TraversalOption = FolderTraversalOption.AllFilesAndFolders;
                var info = new EnumerateFileInfo
                {
                    URL = context.Web.Url + string.Format(Constants.ListURLText, id),
                    SiteURL = context.Web.Url,
                    ListName = "Tasks",
                    Splititemid = "",
                    ListID = id.ToString(),
                    WebId = context.Web.ID.ToString(),
                    path = Path.Combine(_folder, "work"),
                    originalMetadataPath = Path.Combine(_folder, "work"),
                    ListServerRelativeUrl = list.ServerRelativeUrl,
                    fields = new[] { "_Level", "Title", "Status" }.ToList(),
                    DisplayFields = new[] { "_Level", "Title", "Status" }.ToList(),
                };

                using (var export = new ListExport(settings, new CancellationTokenSource(), lists, new XlsxMetadataExtractor(), list))
                {
                    export.ExportMetadata(info).Wait();
                    export.Completion().Wait();
                    Assert.Equal(7, export.userinfo["Ann"]);
                    Assert.Equal(8, export.userinfo["Bob"]);
                }

                var rows = File.ReadAllLines(Path.Combine(_folder, "Tasks.CSV"));
                Assert.Equal(new[] { "Draft", "Final", "Open" }, rows.Skip(1).Select(r => r.Split(',')[2].Trim('"')).OrderBy(s => s));
            }
        }
    }
}
