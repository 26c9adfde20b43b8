using System.IO;
using System.Linq;
using System.Threading.Tasks;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Pelvera.DocKIT.Core.SharePoint;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class MetadataTests
    {
        private readonly CoreFolders folders;

        public MetadataTests(CoreFolders folders)
        {
            this.folders = folders;
        }

        private static Cell Text(string reference, int sharedIndex)
        {
            return new Cell { CellReference = reference, DataType = CellValues.SharedString, CellValue = new CellValue(sharedIndex.ToString()) };
        }

        private string WriteWorkbook()
        {
            string path = Path.Combine(folders.Root, "Metadata.xlsx");
            Directory.CreateDirectory(folders.Root);
            using (var document = SpreadsheetDocument.Create(path, SpreadsheetDocumentType.Workbook))
            {
                var workbook = document.AddWorkbookPart();
                workbook.Workbook = new Workbook();
                var strings = workbook.AddNewPart<SharedStringTablePart>();
                strings.SharedStringTable = new SharedStringTable(
                    new[] { "File Path", "File Name", "Title", @"C:\Share\a.docx", "a.docx", "Report A", "Pages" }
                        .Select(s => new SharedStringItem(new Text(s))));
                var sheetPart = workbook.AddNewPart<WorksheetPart>();
                sheetPart.Worksheet = new Worksheet(new SheetData(
                    new Row(Text("A1", 0), Text("B1", 1), Text("C1", 2), Text("D1", 6)) { RowIndex = 1 },
                    new Row(Text("A2", 3), Text("B2", 4), Text("C2", 5), new Cell { CellReference = "D2", CellValue = new CellValue("100") }) { RowIndex = 2 }));
                workbook.Workbook.AppendChild(new Sheets(new Sheet { Id = workbook.GetIdOfPart(sheetPart), SheetId = 1, Name = "Metadata" }));
            }
            return path;
        }

        [Fact]
        public async Task ExcelMetadataIsReadByItsFilePath()
        {
            var file = new MetadataFile(WriteWorkbook(), "Metadata");
            Assert.True(await file.MountAsync());
            var row = file.GetMetadataRow(@"C:\Share\a.docx");
            Assert.NotNull(row);
            Assert.Equal("Report A", row["Title"]);
            // A plain number cell keeps its value.
            Assert.Equal("100", row["Pages"]);
        }

        [Fact]
        public async Task ExcelMetadataWithoutTheNamedSheetIsRefused()
        {
            var file = new MetadataFile(WriteWorkbook(), "Other");
            Assert.False(await file.MountAsync());
        }

        // A CSV file with the File Path and File Name headers mounts; one without File
        // Name is refused.
        [Fact]
        public async Task CsvMetadataMountsWithItsKeyHeadersAndIsRefusedWithoutThem()
        {
            Directory.CreateDirectory(folders.Root);
            string path = Path.Combine(folders.Root, "Keyed.csv");
            File.WriteAllText(path, "File Path,File Name,Title\nC:\\Share\\a.docx,a.docx,Report A\n");
            Assert.True(await new MetadataFile(path).MountAsync());

            string noName = Path.Combine(folders.Root, "NoName.csv");
            File.WriteAllText(noName, "File Path,Title\nC:\\Share\\a.docx,Report A\n");
            Assert.False(await new MetadataFile(noName).MountAsync());
        }

        [Fact]
        public async Task CsvMetadataKeepsQuotedValuesAndSkipsBrokenLines()
        {
            string path = Path.Combine(folders.Root, "Metadata.csv");
            Directory.CreateDirectory(folders.Root);
            File.WriteAllText(path, "File Path,File Name,Title\n\"C:\\Share\\b,c.docx\",\"b,c.docx\",\"Say \"\"hi\"\"\"\nbroken line\n");
            var file = new MetadataFile(path);
            await file.MountAsync();
            Assert.Equal(1, file.RecordCount);
            Assert.Equal("Say \"hi\"", file.GetMetadataRow(@"C:\Share\b,c.docx")["Title"]);
        }
    }
}
