using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Microsoft.Win32;
using Xunit;

namespace Pelvera.DMS.Tests
{
    public class MetadataFileTests : DataFolderTest
    {
        // A metadata CSV is read a page at a time, its first line naming the columns.
        [Fact]
        public void CsvIsReadPageByPage()
        {
            Directory.CreateDirectory(Folder);
            string file = Path.Combine(Folder, "metadata.csv");
            File.WriteAllLines(file, new[] { "Path,Title,Owner", "a.doc,Alpha,ann", "b.doc,\"Beta, second\",bob", "c.doc,Gamma,cid", "d.doc,Delta,dan" });
            FileInfoFetcher.MetadataFile = file;

            FileInfoFetcher.ReadMetadataFileAsPage(0, 2);
            var page = FileInfoFetcher.ExtractedMetadataTable();
            Assert.Equal(new[] { "Path", "Title", "Owner" }, page.Columns.Cast<System.Data.DataColumn>().Select(c => c.ColumnName));
            Assert.Equal(new[] { "a.doc", "b.doc" }, page.Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Path"]));
            Assert.Equal("Beta, second", page.Rows[1]["Title"]);

            FileInfoFetcher.ReadMetadataFileAsPage(2, 2);
            Assert.Equal(new[] { "c.doc", "d.doc" }, FileInfoFetcher.ExtractedMetadataTable().Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Path"]));
        }

        // An Excel metadata sheet is read a page at a time too, its first row naming the columns.
        [Fact]
        public void XlsxIsReadPageByPage()
        {
            Directory.CreateDirectory(Folder);
            string file = Path.Combine(Folder, "metadata.xlsx");
            var cells = new[] { "Path", "Title", "a.doc", "Alpha", "b.doc", "Beta", "c.doc", "Gamma", "d.doc", "Delta" };
            using (var document = SpreadsheetDocument.Create(file, SpreadsheetDocumentType.Workbook))
            {
                var workbook = document.AddWorkbookPart();
                workbook.Workbook = new Workbook();
                workbook.AddNewPart<SharedStringTablePart>().SharedStringTable = new SharedStringTable(cells.Select(c => new SharedStringItem(new Text(c))));
                var sheet = workbook.AddNewPart<WorksheetPart>();
                sheet.Worksheet = new Worksheet(new SheetData(Enumerable.Range(0, 5).Select(r => new Row(
                    new Cell { CellReference = "A" + (r + 1), DataType = CellValues.SharedString, CellValue = new CellValue((2 * r).ToString()) },
                    new Cell { CellReference = "B" + (r + 1), DataType = CellValues.SharedString, CellValue = new CellValue((2 * r + 1).ToString()) }) { RowIndex = (uint)(r + 1) })));
                workbook.Workbook.AppendChild(new Sheets(new Sheet { Id = workbook.GetIdOfPart(sheet), SheetId = 1, Name = "Metadata" }));
            }
            FileInfoFetcher.MetadataFile = file;
            FileInfoFetcher.MetaddataSheetName = "Metadata";

            FileInfoFetcher.ReadMetadataFileAsPage(0, 2);
            Assert.Equal(new[] { "Path", "Title" }, FileInfoFetcher.ExtractedMetadataTable().Columns.Cast<System.Data.DataColumn>().Select(c => c.ColumnName));
            Assert.Equal(new[] { "a.doc", "b.doc" }, FileInfoFetcher.ExtractedMetadataTable().Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Path"]));

            FileInfoFetcher.ReadMetadataFileAsPage(2, 2);
            Assert.Equal(new[] { "c.doc", "d.doc" }, FileInfoFetcher.ExtractedMetadataTable().Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Path"]));
        }

        // An empty row, which the sheet file leaves out, does not end the page: the rows after it
        // are read too.
        [Fact]
        public void XlsxRowsAfterAnEmptyRowAreRead()
        {
            Directory.CreateDirectory(Folder);
            string file = Path.Combine(Folder, "gap.xlsx");
            var cells = new[] { "Path", "a.doc", "c.doc", "d.doc" };
            using (var document = SpreadsheetDocument.Create(file, SpreadsheetDocumentType.Workbook))
            {
                var workbook = document.AddWorkbookPart();
                workbook.Workbook = new Workbook();
                workbook.AddNewPart<SharedStringTablePart>().SharedStringTable = new SharedStringTable(cells.Select(c => new SharedStringItem(new Text(c))));
                var sheet = workbook.AddNewPart<WorksheetPart>();
                sheet.Worksheet = new Worksheet(new SheetData(new[] { 1, 2, 4, 5 }.Select((r, i) => new Row(
                    new Cell { CellReference = "A" + r, DataType = CellValues.SharedString, CellValue = new CellValue(i.ToString()) }) { RowIndex = (uint)r })));
                workbook.Workbook.AppendChild(new Sheets(new Sheet { Id = workbook.GetIdOfPart(sheet), SheetId = 1, Name = "Metadata" }));
            }
            FileInfoFetcher.MetadataFile = file;
            FileInfoFetcher.MetaddataSheetName = "Metadata";

            FileInfoFetcher.ReadMetadataFileAsPage(0, 1000);
            Assert.Equal(new[] { "a.doc", "c.doc", "d.doc" }, FileInfoFetcher.ExtractedMetadataTable().Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Path"]));
        }

        // A metadata file that is not there is reported.
        [Fact]
        public void MissingFileIsReported()
        {
            FileInfoFetcher.MetadataFile = Path.Combine(Folder, "none.csv");
            Assert.Throws<System.Exception>(() => FileInfoFetcher.ReadMetadataFileAsPage(0, 2));
        }

        // A file whose type opens in a text editor counts as a registered document: the program is
        // read from the type's open command, not from its description.
        [Fact]
        public void FileOpenedByATextEditorIsARegisteredDocument()
        {
            Directory.CreateDirectory(Folder);
            string file = Path.Combine(Folder, "notes.pvnotes");
            File.WriteAllText(file, "notes");
            var log = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter();
            using (var key = Registry.ClassesRoot.CreateSubKey(".pvnotes")) key.SetValue("", "PelveraTests.Notes");
            using (var key = Registry.ClassesRoot.CreateSubKey("PelveraTests.Notes")) key.SetValue("", "Notes document");
            using (var key = Registry.ClassesRoot.CreateSubKey(@"PelveraTests.Notes\shell\open\command")) key.SetValue("", "\"C:\\Windows\\NOTEPAD.EXE\" \"%1\"");
            try
            {
                Assert.True(FileInfoFetcher.EnsureRegisteredOfficeDocument(file));
            }
            finally
            {
                Registry.ClassesRoot.DeleteSubKeyTree(".pvnotes");
                Registry.ClassesRoot.DeleteSubKeyTree("PelveraTests.Notes");
                Pelvera.Windows.Application.Logging.ErrorLog.CloseErrorLogWriter(log);
            }
        }
    }
}
