using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Pelvera.SPArchiver.Core.Export;
using Xunit;

namespace Pelvera.FSMetaX.Tests
{
    /// <summary>
    /// Exports a folder tree made here through the FSMetaX writers, the way the export page drives
    /// them: header from the chosen columns, one row per file, then an append run.
    /// </summary>
    public class ExportTests : IDisposable
    {
        private readonly string _root = Path.Combine(Path.GetTempPath(), "fsmetax-" + Guid.NewGuid().ToString("N"));
        private readonly List<string> _columns = new List<string> { "Path", "Name", "Size" };

        public ExportTests()
        {
            Directory.CreateDirectory(Path.Combine(_root, "src", "sub"));
            File.WriteAllText(Path.Combine(_root, "src", "a.txt"), "alpha");
            File.WriteAllText(Path.Combine(_root, "src", "sub", "b.doc"), "bravo bravo");
        }

        public void Dispose()
        {
            Directory.Delete(_root, true);
        }

        private IEnumerable<Dictionary<string, Dictionary<string, string>>> Rows(string folder)
        {
            foreach (string file in Directory.GetFiles(Path.Combine(_root, folder), "*", SearchOption.AllDirectories).OrderBy(f => f))
            {
                var info = new FileInfo(file);
                var values = new Dictionary<string, string> { { "Path", file }, { "Name", info.Name }, { "Size", info.Length.ToString() } };
                yield return new Dictionary<string, Dictionary<string, string>> { { "row", values } };
            }
        }

        [Fact]
        public void CsvExportWritesHeaderAndOneRowPerFileThenAppends()
        {
            string path = Path.Combine(_root, "report.CSV");
            var writer = new CsvFileWriter(path, new CsvMetadataExtractor(), _columns, path);
            Assert.True(writer.CreateDocument(path, _columns));
            writer.WriteColumnsInSheet();
            foreach (var row in Rows("src")) writer.WriteRowsInSheet(row);
            writer.Closewriter();

            var appender = new CsvFileWriter(path, new CsvMetadataExtractor(), _columns, path);
            appender.AppendWriteColumnsInSheet();
            foreach (var row in Rows("src/sub")) appender.WriteRowsInSheet(row);
            appender.Closewriter();

            string[] lines = File.ReadAllLines(path);
            Assert.Equal(5, lines.Length);
            Assert.Equal("=\"Path\",=\"Name\",=\"Size\",", lines[0]);
            Assert.EndsWith("=\"a.txt\",=\"5\",", lines[1]);
            Assert.EndsWith("=\"b.doc\",=\"11\",", lines[2]);
            Assert.Equal(lines[0], lines[3]);
            Assert.Equal(lines[2], lines[4]);
        }

        [Fact]
        public void TxtExportWritesOneLinePerFileThenAppends()
        {
            string path = Path.Combine(_root, "report.TXT");
            var writer = new TxtFileWriter(path, new CsvMetadataExtractor(), _columns, path);
            Assert.True(writer.CreateDocument(path, _columns));
            writer.WriteColumnsInSheet();
            foreach (var row in Rows("src")) writer.WriteRowsInSheet(row);
            writer.Closewriter();

            var appender = new TxtFileWriter(path, new CsvMetadataExtractor(), _columns, path);
            appender.AppendWriteColumnsInSheet();
            foreach (var row in Rows("src/sub")) appender.WriteRowsInSheet(row);
            appender.Closewriter();

            string text = File.ReadAllText(path);
            Assert.Contains("a.txt", text);
            Assert.Equal(4, text.Split(new[] { "b.doc" }, StringSplitOptions.None).Length - 1);
        }

        [Fact]
        public void XlsxExportWritesSheetThenAppendAddsNumberedSheet()
        {
            string path = Path.Combine(_root, "report.XLSX");
            var extractor = new XlsxMetadataExtractor { _fileName = path };
            Assert.True(extractor.CreateDocument());
            Assert.True(extractor.CreateNewWorkSheetPartForLibrary("Data"));
            extractor.WriteColumnsInSheet(_columns);
            foreach (var row in Rows("src")) extractor.WriteRowsInSheet(_columns, row);
            extractor.CloseWriter();
            extractor.CloseDocument();

            var appender = new XlsxMetadataExtractor { _fileName = path };
            appender.OpenDocument();
            Assert.False(appender.CreateNewWorkSheetPartForLibrary("Data"));
            Assert.True(appender.CreateNewWorkSheetPartForLibrary("Data1"));
            appender.WriteColumnsInSheet(_columns);
            foreach (var row in Rows("src/sub")) appender.WriteRowsInSheet(_columns, row);
            appender.CloseWriter();
            appender.CloseDocument();

            using (var doc = SpreadsheetDocument.Open(path, false))
            {
                var wb = doc.WorkbookPart;
                var sheets = wb.Workbook.Sheets.Elements<Sheet>().ToList();
                Assert.Equal(new[] { "Data", "Data1" }, sheets.Select(s => s.Name.Value));
                var first = ((WorksheetPart)wb.GetPartById(sheets[0].Id)).Worksheet.Descendants<Row>().ToList();
                Assert.Equal(3, first.Count);
                Assert.Equal("Name", first[0].Elements<Cell>().ElementAt(1).CellValue.Text);
                Assert.Equal("a.txt", first[1].Elements<Cell>().ElementAt(1).CellValue.Text);
                Assert.Equal("11", first[2].Elements<Cell>().ElementAt(2).CellValue.Text);
                var second = ((WorksheetPart)wb.GetPartById(sheets[1].Id)).Worksheet.Descendants<Row>().ToList();
                Assert.Equal("b.doc", second[1].Elements<Cell>().ElementAt(1).CellValue.Text);
            }
        }

        // A report that cannot be made (a network share that is not there, a folder that is gone)
        // is reported to the export page as false instead of throwing, in every format.
        [Theory]
        [InlineData("CSV")]
        [InlineData("TXT")]
        [InlineData("XLSX")]
        public void ReportThatCannotBeCreatedIsReportedAsFalse(string format)
        {
            string missing = Path.Combine(_root, "gone", "report." + format);
            switch (format)
            {
                case "CSV":
                    string share = @"\\nohost-" + Guid.NewGuid().ToString("N") + @"\share\report.CSV";
                    Assert.False(new CsvFileWriter(share, new CsvMetadataExtractor(), _columns, share).CreateDocument(share, _columns));
                    break;
                case "TXT":
                    Assert.False(new TxtFileWriter(missing, new CsvMetadataExtractor(), _columns, missing).CreateDocument(missing, _columns));
                    break;
                default:
                    Assert.False(new XlsxMetadataExtractor { _fileName = missing }.CreateDocument());
                    break;
            }
        }

        // A file that lacks one property keeps its later values under their own columns: CSV
        // writes an empty cell, XLSX leaves the cell out but addresses the next by its column.
        [Fact]
        public void MissingPropertyKeepsLaterValuesInTheirColumns()
        {
            var row = new Dictionary<string, Dictionary<string, string>> { { "row", new Dictionary<string, string> { { "Path", "a.txt" }, { "Size", "005" } } } };

            string csv = Path.Combine(_root, "report.CSV");
            var writer = new CsvFileWriter(csv, new CsvMetadataExtractor(), _columns, csv);
            writer.CreateDocument(csv, _columns);
            writer.WriteRowsInSheet(row);
            writer.Closewriter();
            Assert.Equal("=\"a.txt\",=\"\",=\"005\",", File.ReadAllLines(csv).Single());

            string xlsx = Path.Combine(_root, "report.XLSX");
            var extractor = new XlsxMetadataExtractor { _fileName = xlsx };
            extractor.CreateDocument();
            extractor.CreateNewWorkSheetPartForLibrary("Data");
            extractor.WriteColumnsInSheet(_columns);
            extractor.WriteRowsInSheet(_columns, row);
            extractor.CloseWriter();
            extractor.CloseDocument();
            using (var doc = SpreadsheetDocument.Open(xlsx, false))
            {
                var cells = doc.WorkbookPart.WorksheetParts.Single().Worksheet.Descendants<Row>().Last().Elements<Cell>().ToList();
                Assert.Equal(new[] { "A2", "C2" }, cells.Select(c => c.CellReference.Value));
                Assert.Equal("005", cells[1].CellValue.Text);
            }
        }
    }
}
