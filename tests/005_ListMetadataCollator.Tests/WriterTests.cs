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

        // A field the item lacks gives an empty cell; digits keep their leading zeros; encoded
        // names are decoded; text is trimmed before it is quoted.
        [Theory]
        [InlineData(null, "\"\"")]
        [InlineData("007", "\"007\"")]
        [InlineData("Q1_x0020_Plan", "\"Q1 Plan\"")]
        [InlineData("  Plan  ", "\"Plan\"")]
        public void CsvCellValueIsNormalisedBeforeItIsQuoted(string title, string cell)
        {
            string path = Path.Combine(_folder, "Docs.CSV");
            var fields = new List<string> { "Title" };
            var writer = new CsvFileWriter("Docs", new CsvMetadataExtractor(), fields, fields, path);
            writer.CreateDocument(path, fields, fields);
            var values = new Dictionary<string, string>();
            if (title != null) values.Add("Title", title);
            writer.WriteRowsInSheet(new Dictionary<string, Dictionary<string, string>> { { "1", values } });
            writer.Closewriter();

            Assert.Equal(cell + ",", File.ReadAllLines(path).Single());
        }

        // An item whose values could not be read writes no row, and the next item's row follows on
        // directly, in both formats.
        [Fact]
        public void ItemWithoutValuesWritesNoRowInEitherFormat()
        {
            var rows = new Dictionary<string, Dictionary<string, string>> { { "Report", Row("1.0", "Report", "", "1")["Report"] }, { "Broken", null }, { "Plan", Row("1.0", "Plan", "", "2")["Plan"] } };

            string csv = Path.Combine(_folder, "Docs.CSV");
            var csvWriter = new CsvFileWriter("Docs", new CsvMetadataExtractor(), _fields, _display, csv);
            csvWriter.CreateDocument(csv, _fields, _display);
            csvWriter.WriteRowsInSheet(rows);
            csvWriter.Closewriter();
            Assert.Equal(new[] { "Report", "Plan" }, File.ReadAllLines(csv).Select(l => l.Split(',')[1].Trim('"')));

            string xlsx = Path.Combine(_folder, "Docs.XLSX");
            var extractor = new XlsxMetadataExtractor { _fileName = xlsx };
            extractor.CreateDocument();
            var xlsxWriter = new XlsxFileWriter("Docs", extractor, _fields, _display);
            xlsxWriter.CreateNewWorkSheetPartForLibrary();
            xlsxWriter.WriteColumnsInSheet();
            xlsxWriter.WriteRowsInSheet(rows);
            xlsxWriter.CloseWriter();
            extractor.CloseDocument();
            using (var doc = SpreadsheetDocument.Open(xlsx, false))
            {
                var data = doc.WorkbookPart.WorksheetParts.Single().Worksheet.Descendants<Row>().Skip(1).Select(r => r.Elements<Cell>().ElementAt(1)).ToList();
                Assert.Equal(new[] { "B2", "B3" }, data.Select(c => c.CellReference.Value));
                Assert.Equal(new[] { "Report", "Plan" }, data.Select(c => c.CellValue.Text));
            }
        }

        // A list title longer than Excel's 31 characters gives a sheet name cut to 31, and the
        // header cells are addressed on their own row like the data cells.
        [Fact]
        public void XlsxSheetOfLongListTitleFitsExcelAndHeaderCellsCarryTheirRow()
        {
            string path = Path.Combine(_folder, "Docs.XLSX");
            string title = "Project Documents of the Marketing Department";
            var extractor = new XlsxMetadataExtractor { _fileName = path };
            extractor.CreateDocument();
            var writer = new XlsxFileWriter(title, extractor, _fields, _display);
            writer.CreateNewWorkSheetPartForLibrary();
            writer.WriteColumnsInSheet();
            writer.CloseWriter();
            extractor.CloseDocument();

            using (var doc = SpreadsheetDocument.Open(path, false))
            {
                var sheet = doc.WorkbookPart.Workbook.Sheets.Elements<Sheet>().Single();
                Assert.Equal(title.Substring(0, 31), sheet.Name.Value);
                var header = ((WorksheetPart)doc.WorkbookPart.GetPartById(sheet.Id)).Worksheet.Descendants<Row>().Single();
                Assert.Equal(new[] { "A1", "B1", "C1", "D1" }, header.Elements<Cell>().Select(c => c.CellReference.Value));
            }
        }

        // Column letters: one letter up to Z, then two, the first counting the rounds of 26.
        [Theory]
        [InlineData(25, "Z")]
        [InlineData(26, "AA")]
        [InlineData(52, "BA")]
        public void XlsxColumnIndexGivesItsLetters(int index, string letters)
        {
            Assert.Equal(letters, new XlsxMetadataExtractor().GetExcelColumnName(index));
        }
    }
}
