using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Xunit;

namespace ListMetadataCollator.Tests
{
    /// <summary>
    /// Writes list items and their versions the way ListExport drives the writers: document and
    /// header first, then one row per item version, then the writers closed.
    /// </summary>
    public class WriterTests : IDisposable
    {
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "lmc-" + Guid.NewGuid().ToString("N"));
        private readonly List<string> _fields = new List<string> { "_Level", "Title", "Due_x0020_Date", "FileSize" };
        private readonly List<string> _display = new List<string> { "_Level", "Title", "Due_x0020_Date", "File Size" };

        public WriterTests()
        {
            Directory.CreateDirectory(_folder);
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        private static IEnumerable<Dictionary<string, Dictionary<string, string>>> ItemVersions()
        {
            yield return Row("1.0", "Report", "2024-01-05", "120");
            yield return Row("2.0", "Report \"final\"", "2024-02-05", "130");
            yield return Row("1.0", "Plan", "", "7.5");
        }

        private static Dictionary<string, Dictionary<string, string>> Row(string level, string title, string due, string size)
        {
            var values = new Dictionary<string, string> { { "_Level", level }, { "Title", title }, { "Due_x0020_Date", due }, { "FileSize", size } };
            return new Dictionary<string, Dictionary<string, string>> { { title, values } };
        }

        [Fact]
        public void CsvExportWritesDecodedHeaderAndOneQuotedLinePerVersion()
        {
            string path = Path.Combine(_folder, "Docs.CSV");
            var writer = new CsvFileWriter("Docs", new CsvMetadataExtractor(), _fields, _display, path);
            writer.CreateDocument(path, _fields, _display);
            writer.WriteColumnsInSheet();
            foreach (var row in ItemVersions()) writer.WriteRowsInSheet(row);
            writer.Closewriter();

            string[] lines = File.ReadAllLines(path);
            Assert.Equal(4, lines.Length);
            Assert.Equal("\"_Level\",\"Title\",\"Due Date\",\"File Size\",", lines[0]);
            Assert.Equal("\"2\",\"Report \"\"final\"\"\",\"2024-02-05\",\"130\",", lines[2]);
            Assert.EndsWith("\"\",\"7.5\",", lines[3]);
        }

        [Fact]
        public void XlsxExportWritesHeaderRowThenOneRowPerVersion()
        {
            string path = Path.Combine(_folder, "Docs.XLSX");
            var extractor = new XlsxMetadataExtractor { _fileName = path };
            extractor.CreateDocument();
            var writer = new XlsxFileWriter("Docs", extractor, _fields, _display);
            writer.CreateNewWorkSheetPartForLibrary();
            writer.WriteColumnsInSheet();
            foreach (var row in ItemVersions()) writer.WriteRowsInSheet(row);
            writer.CloseWriter();
            extractor.CloseDocument();

            using (var doc = SpreadsheetDocument.Open(path, false))
            {
                var sheet = doc.WorkbookPart.Workbook.Sheets.Elements<Sheet>().Single();
                Assert.Equal("Docs", sheet.Name.Value);
                var rows = ((WorksheetPart)doc.WorkbookPart.GetPartById(sheet.Id)).Worksheet.Descendants<Row>().ToList();
                Assert.Equal(new uint[] { 1, 2, 3, 4 }, rows.Select(r => r.RowIndex.Value));
                Assert.Equal("Due Date", rows[0].Elements<Cell>().ElementAt(2).CellValue.Text);
                Assert.Equal("Report \"final\"", rows[2].Elements<Cell>().ElementAt(1).CellValue.Text);
                Cell size = rows[3].Elements<Cell>().ElementAt(3);
                Assert.Equal("7.5", size.CellValue.Text);
                Assert.Equal(CellValues.Number, size.DataType.Value);
            }
        }
    }
}
