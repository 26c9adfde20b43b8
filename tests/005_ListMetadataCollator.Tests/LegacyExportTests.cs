using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Remoting.RequestManagement;
using SharePointStandIn;
using Xunit;

namespace ListMetadataCollator.Tests
{
    /// <summary>
    /// The legacy export of a SharePoint 2010 library against the stand-in server, driven the
    /// way the connect page and the export page drive it: the sign-in, which finds a site without
    /// the REST API, then the organizer connect, the chosen fields, the workbook writer, then
    /// ExportMetadata, and the workbook read back.
    /// </summary>
    [Collection(StandInSiteTest.Context)]
    public class LegacyExportTests : StandInSiteTest
    {
        private const string Farm = "{\"Version\":\"14.0.0.7015\",\"Sites\":[{\"Users\":[{\"Id\":7,\"LoginName\":\"standin\\\\ann\",\"Title\":\"Ann\"},{\"Id\":8,\"LoginName\":\"standin\\\\bob\",\"Title\":\"Bob\"}],"
            + "\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/team\",\"Lists\":[{\"Title\":\"Docs\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/team/Docs\",\"EnableVersioning\":true,"
            + "\"Fields\":[{\"InternalName\":\"ID\",\"Title\":\"ID\",\"TypeAsString\":\"Counter\"},{\"InternalName\":\"Title\",\"Title\":\"Title\"},{\"InternalName\":\"Status\",\"Title\":\"Status\"},"
            + "{\"InternalName\":\"Editor\",\"Title\":\"Modified By\",\"TypeAsString\":\"User\"},{\"InternalName\":\"FileRef\",\"Title\":\"URL Path\",\"TypeAsString\":\"Lookup\",\"Hidden\":true}],"
            + "\"Items\":[{\"Id\":1,\"Values\":{\"Title\":\"Report\",\"Status\":\"Final\",\"FileLeafRef\":\"report.docx\",\"Editor\":8},"
            + "\"Versions\":[{\"VersionId\":512,\"Label\":\"1.0\",\"CreatedBy\":7,\"Values\":{\"Title\":\"Report\",\"Status\":\"Draft\",\"Editor\":7}},"
            + "{\"VersionId\":1024,\"Label\":\"2.0\",\"CreatedBy\":8,\"Values\":{\"Title\":\"Report\",\"Status\":\"Final\",\"Editor\":8}}]},"
            + "{\"Id\":2,\"Values\":{\"Title\":\"Plan\",\"Status\":\"Open\",\"FileLeafRef\":\"plan.docx\",\"Editor\":7}}]}]}}]}";

        public LegacyExportTests() : base(Farm) { }

        private string[][] Export(bool allVersions)
        {
            string url = _server.BaseUrl + "/sites/team/Docs/Forms/AllItems.aspx";
            var credential = new NetworkCredential("ann", "secret", "standin");
            using (var context = Pelvera.DocKIT.Utilities.SPClaimsContext.CreateContextAsync(url, credential).Result)
            {
                Assert.False(Pelvera.DocKIT.Utilities.SPClaimsContext.IsRestApiAvailable(context.Web));
                Assert.Equal(Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2010, context.VersionFamily);
            }

            var organizer = new SPOrganizer();
            organizer.Connect(new SPOrganizerSettings { ConnectionSettings = new Dictionary<string, string>(), Credentials = credential });
            Assert.True(organizer.ConnectSourceSharePoint(url, StsProvider.Sts2007, SPAuthenticationMode.Windows, _folder));
            ListCache list = organizer.GetList();
            Assert.Equal("Docs", list.Title());

            Data data = organizer.Data();
            data.filepath = Path.Combine(_folder, "Docs.XLSX");
            data.sheetname = "Metadata";
            data.alldetails = allVersions;
            foreach (var column in new[] { new[] { "Title", "Text" }, new[] { "Status", "Text" }, new[] { "Editor", "User" }, new[] { "FileRef", "Special" } })
            {
                data.dictfieldtypes.Add(column[0], column[1]);
                data.fields.Add(list.Field(column[0]));
            }
            data.OutputCultureInfo = CultureInfo.InvariantCulture;
            data.writer = new XlsxFileWriter(data.filepath);
            data.overwrite();
            list.ExportMetadata(@"\", _server.BaseUrl + "/sites/team", ListCache.Version.current, _folder);
            data.close();

            using (var document = SpreadsheetDocument.Open(data.filepath, false))
            {
                var workbook = document.WorkbookPart;
                Assert.Equal("Metadata", workbook.Workbook.Descendants<Sheet>().Single().Name.Value);
                var strings = workbook.SharedStringTablePart?.SharedStringTable.Elements<SharedStringItem>().Select(s => s.InnerText).ToList();
                return workbook.WorksheetParts.Single().Worksheet.Descendants<Row>()
                    .Select(r => r.Elements<Cell>().Select(c => c.DataType != null && c.DataType.Value == CellValues.SharedString ? strings[int.Parse(c.InnerText)] : c.InnerText).ToArray()).ToArray();
            }
        }

        [Fact]
        public void LegacyListExportsItemsAndEveryVersion()
        {
            string[][] current = Export(false);
            Assert.Equal(3, current.Length);
            Assert.Equal(new[] { "Title", "Status", "Modified By", "URL Path" }, current[0]);
            Assert.Equal(new[] { "Report", "Final", "Bob", @"Docs\report.docx" }, current[1]);
            Assert.Equal(new[] { "Plan", "Open", "Ann", @"Docs\plan.docx" }, current[2]);

            string[][] versions = Export(true);
            Assert.Equal(4, versions.Length);
            Assert.Equal(new[] { "Report", "Final", "Bob", @"Docs\report.docx" }, versions[1]);
            Assert.Equal(new[] { "Report", "Draft", "Ann", @"Docs\report.docx" }, versions[2]);
            Assert.Equal("Plan", versions[3][0]);
        }
    }
}
