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
    /// A list of three items, and a library with a file of three versions, exported to CSV
    /// the way the connect page and the export button drive ListExport: the context, the list
    /// mounted from its page, the button's settings and field lists, then ExportMetadata and
    /// Completion, and the file read back.
    /// </summary>
    [Collection(StandInSiteTest.Context)]
    public class ListExportTests : StandInSiteTest
    {
        private const string Farm = "{\"Sites\":[{\"Users\":[{\"Id\":7,\"LoginName\":\"standin\\\\ann\",\"Title\":\"Ann\"},{\"Id\":8,\"LoginName\":\"standin\\\\bob\",\"Title\":\"Bob\"}],"
            + "\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/team\",\"Lists\":[{\"Title\":\"Tasks\",\"BaseTemplate\":100,\"Fields\":[{\"InternalName\":\"Status\",\"Title\":\"Status\"}],\"Items\":["
            + "{\"Id\":1,\"Values\":{\"Title\":\"Report\",\"Status\":\"Final\"}},{\"Id\":2,\"Values\":{\"Title\":\"Plan\",\"Status\":\"Open\"}},{\"Id\":3,\"Values\":{\"Title\":\"Memo\",\"Status\":\"Draft\"}}]},"
            + "{\"Title\":\"Manuals\",\"BaseTemplate\":101,\"EnableVersioning\":true,\"Fields\":[{\"InternalName\":\"_UIVersionString\",\"Title\":\"Version\"},{\"InternalName\":\"Modified\",\"Title\":\"Modified\",\"TypeAsString\":\"DateTime\"},"
            + "{\"InternalName\":\"Editor\",\"Title\":\"Modified By\",\"TypeAsString\":\"User\"},{\"InternalName\":\"Status\",\"Title\":\"Status\"}],\"Items\":[{\"Id\":1,\"Values\":{\"FileLeafRef\":\"guide.docx\",\"Status\":\"Final\",\"Editor\":8},\"Versions\":["
            + "{\"VersionId\":512,\"Label\":\"1.0\",\"CreatedBy\":7,\"Created\":\"2024-01-01T12:00:00Z\",\"Values\":{\"Status\":\"Draft\",\"Editor\":7}},{\"VersionId\":1024,\"Label\":\"2.0\",\"CreatedBy\":7,\"Created\":\"2024-02-01T12:00:00Z\",\"Values\":{\"Status\":\"Review\",\"Editor\":7}},"
            + "{\"VersionId\":1536,\"Label\":\"3.0\",\"CreatedBy\":8,\"Created\":\"2024-03-01T12:00:00Z\",\"Values\":{\"Status\":\"Final\",\"Editor\":8}}]},"
            + "{\"Id\":2,\"Values\":{\"FileLeafRef\":\"a.docx\",\"Status\":\"Open\"}},{\"Id\":3,\"Values\":{\"FileLeafRef\":\"b.docx\",\"Status\":\"Open\"}}]}]}}]}";

        public ListExportTests() : base(Farm) { }

        private ListExport _export;

        private string[][] Export(string listPath, VersionType versions, params string[] fields)
        {
            using (var context = SPClaimsContext.CreateContextAsync(_server.BaseUrl + listPath, new NetworkCredential("ann", "secret", "standin")).Result)
            {
                var page = context.GetDocumentAsyncWithRetry(string.Format(Constants.ListViewURL, context.Web.Url, listPath)).Result;
                var id = new Guid(page.CreateNavigator().SelectSingleNode(Constants.PubNodePath, SPClaimsContext.DefaultNamespaces).SelectSingleNode(Constants.ListPath, SPClaimsContext.DefaultNamespaces).Value);
                var list = new SPListCache(context, context.Web, id);
                list.MountAsync().Wait();
                var lists = new ConcurrentDictionary<Guid, SPListCache>();
                lists.TryAdd(id, list);

                var settings = new ListMetadataCollatorSettings();
                settings.ExportFile.MetadatafilePath = _folder;
                settings.MetadataFile.FileName = "Export";
                settings.MetadataFile.FileType = FileTypeOption.CSV;
                settings.FolderOptions.TraversalOption = FolderTraversalOption.AllFilesAndFolders;
                settings.VersionOption.VersionOption = versions;
                var info = new EnumerateFileInfo
                {
                    URL = context.Web.Url + string.Format(Constants.ListURLText, id),
                    SiteURL = context.Web.Url,
                    ListName = list.Title,
                    Splititemid = "",
                    ListID = id.ToString(),
                    WebId = context.Web.ID.ToString(),
                    path = Path.Combine(_folder, "work"),
                    originalMetadataPath = Path.Combine(_folder, "work"),
                    ListServerRelativeUrl = list.ServerRelativeUrl,
                    fields = new[] { "_Level" }.Concat(fields).ToList(),
                    DisplayFields = new[] { "_Level" }.Concat(fields).ToList(),
                };

                using (_export = new ListExport(settings, new CancellationTokenSource(), lists, new XlsxMetadataExtractor(), list))
                {
                    _export.ExportMetadata(info).Wait();
                    _export.Completion().Wait();
                }
                return File.ReadAllLines(Path.Combine(_folder, "Export.CSV")).Skip(1).Select(r => r.Substring(1, r.Length - 3).Split(new[] { "\",\"" }, StringSplitOptions.None)).ToArray();
            }
        }

        [Fact]
        public void ExportWritesEachItemOnceAndReadsTheSiteUsers()
        {
            var rows = Export("/sites/team/Lists/Tasks", VersionType.LatestVersion, "Title", "Status");
            Assert.Equal(7, _export.userinfo["Ann"]);
            Assert.Equal(8, _export.userinfo["Bob"]);
            Assert.Equal(new[] { "Draft", "Final", "Open" }, rows.Select(r => r[2]).OrderBy(s => s));
        }

        [Fact]
        public void AllVersionsWritesARowForEachVersionOfAFile()
        {
            var rows = Export("/sites/team/Manuals", VersionType.Allversions, "_UIVersionString", "Modified", "Editor", "Status");
            // A file's latest-version row has no label; each version's row follows with its own.
            Assert.Equal(3, rows.Count(r => r[1] == ""));
            var versions = rows.Where(r => r[1] != "").Select(r => r[1] + " " + DateTime.Parse(r[2]).ToString("MM-dd") + " " + r[3].Split(',')[0] + " " + r[4]).ToList();
            Assert.Contains("1 01-01 7;#Ann Draft", versions);
            Assert.Contains("2 02-01 7;#Ann Review", versions);
            Assert.Contains("3 03-01 8;#Bob Final", versions);
        }
    }
}
