using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Stats;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    /// <summary>The rules the settings, the data allowance and the metadata sheet rest on.</summary>
    [Collection("Core")]
    public class CoreRuleTests
    {
        private readonly CoreFolders folders;

        public CoreRuleTests(CoreFolders folders)
        {
            this.folders = folders;
        }

        // A project that is not there, or whose file does not read, loads as no project
        // instead of failing the caller.
        [Theory]
        [InlineData("Nowhere", null)]
        [InlineData("Broken", "<ProjectSettings><Name>Bro")]
        public async Task AMissingOrUnreadableProjectLoadsAsNone(string name, string content)
        {
            if (content != null)
            {
                Directory.CreateDirectory(Path.Combine(Product.ProjectsFolderPath, name));
                File.WriteAllText(Path.Combine(Product.ProjectsFolderPath, name, ProjectSettings.PROJECT_FILE_NAME), content);
            }

            Assert.Null(await ProjectSettings.LoadProjectAsync(name));
        }

        // The lock probe clears a lock file that nobody holds, and a Release by another
        // instance than the holder leaves the holder's lock in place.
        [Fact]
        public async Task ALeftLockIsClearedAndOnlyItsHolderReleasesALock()
        {
            await new ProjectSettings { Name = "Probe" }.SaveAsync();
            var holder = await ProjectSettings.LoadProjectAsync("Probe");
            var other = await ProjectSettings.LoadProjectAsync("Probe");

            File.WriteAllText(holder.ProjectLockFile, "left by an ended run");
            Assert.False(other.IsLocked);
            Assert.False(File.Exists(holder.ProjectLockFile));

            Assert.True(holder.Lock());
            other.Release();
            Assert.True(File.Exists(holder.ProjectLockFile));
            Assert.False(other.Lock());
            holder.Release();
            Assert.False(File.Exists(holder.ProjectLockFile));
        }

        // A verification whose migration log is not there does not mount and lists
        // nothing.
        [Fact]
        public async Task AVerificationWithoutItsMigrationLogDoesNotMount()
        {
            string folder = Path.Combine(folders.Root, "unverified");
            Directory.CreateDirectory(folder);
            using (var verifier = new FileSystemSourcePostMigrationVerifier(null, new ProjectSettings { Name = "Unverified" }, Path.Combine(folder, "Migration.log")))
            {
                Assert.False(await verifier.MountAsync());
            }
            Assert.Empty(Directory.GetFiles(folder));
        }

        // Data units last while the allowance is above the bytes consumed; an unlimited
        // licence always proceeds; an allowance that no longer matches the licence is found.
        [Theory]
        [InlineData(false, 1.0, 1073741823L, true)]
        [InlineData(false, 1.0, 1073741824L, false)]
        [InlineData(true, -1.0, 5368709120L, true)]
        public void DataUnitsLastWhileTheAllowanceExceedsTheBytesConsumed(bool unlimited, double licensedGB, long consumed, bool canProceed)
        {
            bool savedUnlimited = Product.UnlimitedUnitsPurchased;
            double savedUnits = Product.LicensedUnitsInGB;
            try
            {
                Product.UnlimitedUnitsPurchased = unlimited;
                Product.LicensedUnitsInGB = licensedGB;
                using (var statistics = new ProductStatisticsManager())
                {
                    Assert.Equal(unlimited ? -1L : (long)(licensedGB * 1024 * 1024 * 1024), statistics.UpdateBytesAllowed());
                    statistics.UpdateBytesConsumed(consumed);
                    Assert.Equal(canProceed, statistics.CanProceed);

                    if (!unlimited)
                    {
                        Assert.False(statistics.IsAllowedBytesDifferentFromLicensedUnits());
                        Product.LicensedUnitsInGB = licensedGB + 2;
                        Assert.True(statistics.IsAllowedBytesDifferentFromLicensedUnits());
                    }
                }
            }
            finally
            {
                Product.UnlimitedUnitsPurchased = savedUnlimited;
                Product.LicensedUnitsInGB = savedUnits;
            }
        }

        private static Cell Text(string reference, int sharedIndex)
        {
            return new Cell { CellReference = reference, DataType = CellValues.SharedString, CellValue = new CellValue(sharedIndex.ToString()) };
        }

        /// <summary>A sheet whose row 1 holds the given headers by cell reference, and one data row below.</summary>
        private string WriteSheet(string name, string[] headerCells, string[] dataCells)
        {
            string path = Path.Combine(folders.Root, name + ".xlsx");
            Directory.CreateDirectory(folders.Root);
            var texts = headerCells.Concat(dataCells).Select(c => c.Split('=')[1]).ToArray();
            int index = 0;
            using (var document = SpreadsheetDocument.Create(path, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook))
            {
                var workbook = document.AddWorkbookPart();
                workbook.Workbook = new Workbook();
                workbook.AddNewPart<SharedStringTablePart>().SharedStringTable = new SharedStringTable(texts.Select(s => new SharedStringItem(new Text(s))));
                var sheetPart = workbook.AddNewPart<WorksheetPart>();
                sheetPart.Worksheet = new Worksheet(new SheetData(
                    new Row(headerCells.Select(c => Text(c.Split('=')[0], index++))) { RowIndex = 1 },
                    new Row(dataCells.Select(c => Text(c.Split('=')[0], index++))) { RowIndex = 2 }));
                workbook.Workbook.AppendChild(new Sheets(new Sheet { Id = workbook.GetIdOfPart(sheetPart), SheetId = 1, Name = "Metadata" }));
            }
            return path;
        }

        // A gap in the header row still takes a column and a repeated header gets a
        // suffix, so each value stays under its own header.
        [Fact]
        public async Task SheetValuesStayUnderTheirHeadersAcrossGapsAndRepeats()
        {
            string path = WriteSheet("Gaps", new[] { "A1=File Path", "C1=Title", "D1=Title" }, new[] { @"A2=C:\Share\a.docx", "C2=Report", "D2=Second" });
            var file = new MetadataFile(path);

            Assert.True(await file.MountAsync("Metadata"));
            Assert.Equal(4, file.Columns.Count);
            var row = file.GetMetadataRow(@"C:\Share\a.docx");
            Assert.Equal("Report", row["Title"]);
            Assert.Equal("Second", row["Title_EXTR_1"]);
        }

        // A sheet without the "File Path" column is refused; a window of one row reads the
        // headers alone, as batch mode reads them.
        [Fact]
        public async Task ASheetWithoutFilePathIsRefusedAndAOneRowWindowReadsOnlyHeaders()
        {
            string noPath = WriteSheet("NoPath", new[] { "A1=Path", "B1=Title" }, new[] { @"A2=C:\Share\a.docx", "B2=Report" });
            Assert.False(await new MetadataFile(noPath).MountAsync("Metadata"));

            string path = WriteSheet("Window", new[] { "A1=File Path", "B1=Title" }, new[] { @"A2=C:\Share\a.docx", "B2=Report" });
            var window = new MetadataFile(path) { IsPagination = true, RowIndex = 1, NoOfRowsCount = 1 };
            Assert.True(await window.MountAsync("Metadata"));
            Assert.Equal(new[] { "File Path", "Title" }, window.Columns.Cast<System.Data.DataColumn>().Select(c => c.ColumnName));
            Assert.Empty(window.Content.Rows.Cast<System.Data.DataRow>());
        }

        // The validation report's sheets (as the validation screen exports them) make a
        // valid workbook whose filter spans the header row's columns.
        [Fact]
        public void AnExportedReportSheetIsValidAndFiltersItsColumns()
        {
            string file = Path.Combine(folders.Root, "Validation.xlsx");
            Directory.CreateDirectory(folders.Root);
            var items = new[] { new { Source = @"C:\Share\a#.docx", Destination = "Shared Documents/a#.docx", Remarks = "Invalid name" } };
            var exporter = new Utilities.XlsxExporter { excelFileName = file };
            exporter.CreateExcelDocument("Names", items, "Names SharePoint refuses", null, null, null, default(System.Threading.CancellationToken), null);
            // A second failing check adds its own sheet, as the screen's export does.
            Assert.True(exporter.UpdateExcelDifferentSheet("Folders", items, 2, "Folders that are missing", default(System.Threading.CancellationToken), null));

            using (var document = SpreadsheetDocument.Open(file, false))
            {
                // A font's children may stand in any order, as spreadsheet readers take them; the
                // validator's fixed order is left aside.
                var errors = new DocumentFormat.OpenXml.Validation.OpenXmlValidator().Validate(document).Where(e => !(e.Node is Font)).Select(e => e.Path?.XPath + " " + e.Description).ToList();
                Assert.True(errors.Count == 0, string.Join("\n", errors));
                var range = System.Text.RegularExpressions.Regex.Match(document.WorkbookPart.WorksheetParts.First().Worksheet.Elements<AutoFilter>().Single().Reference.Value, @"^A4:C(\d+)$");
                Assert.True(range.Success && int.Parse(range.Groups[1].Value) >= 5);
            }
        }

        // Under a culture with a decimal comma, a fractional value is still written as a number
        // that spreadsheet readers take, on the first sheet and on an added one.
        [Fact]
        public void AFractionalValueIsExportedAsANumberUnderADecimalCommaCulture()
        {
            string file = Path.Combine(folders.Root, "Sizes.xlsx");
            Directory.CreateDirectory(folders.Root);
            var items = new[] { new { Source = @"C:\Share\a.docx", Destination = "Shared Documents/a.docx", Remarks = "2,5" } };
            var exporter = new Utilities.XlsxExporter { excelFileName = file };
            var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
            try
            {
                exporter.CreateExcelDocument("Names", items, "Names SharePoint refuses", null, null, null, default(System.Threading.CancellationToken), null);
                Assert.True(exporter.UpdateExcelDifferentSheet("Folders", items, 2, "Folders that are missing", default(System.Threading.CancellationToken), null));
            }
            finally
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = culture;
            }

            using (var document = SpreadsheetDocument.Open(file, false))
            {
                foreach (var sheet in document.WorkbookPart.WorksheetParts)
                    Assert.Equal("2.5", sheet.Worksheet.Descendants<Cell>().Single(c => c.CellReference.Value == "C5").CellValue.Text);
            }
        }
    }
}
