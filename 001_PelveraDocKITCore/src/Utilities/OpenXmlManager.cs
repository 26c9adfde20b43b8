/*
 * Reads and writes spreadsheet workbooks through the Open XML SDK, turning one worksheet into a
 * DataTable of strings and a DataTable back into a worksheet. The readers open the file read-only
 * with sharing allowed, find the sheet by case-insensitive name and load the shared-string list
 * once. They then stream the worksheet with an OpenXmlReader: row 1 supplies the column names, and
 * later rows are laid into object arrays by the column letters of their cells. GetCellValue turns
 * each cell into text from its data type or, lacking one, from its style's number format, while
 * GetColumnName and GetColumnIndexFromName map a reference such as "C7" to column 3. The table
 * readers and GetRowCount catch exceptions and report them through the errorMessage ref parameter
 * and the log.
 */
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using System.Threading;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.Utilities
{
    /// <summary>
    /// All members are static and the only shared state is the regex, so calls can come in any
    /// order; each public method opens and disposes the file itself.
    /// </summary>
    public class OpenXmlManager
    {
        /// <summary>
        /// Matches the first run of letters in a cell reference, so "AB12" yields "AB"; Regex
        /// matching is thread-safe, so the one shared instance serves concurrent calls.
        /// </summary>
        private static Regex _regex = new Regex(@"[A-Za-z]+");

        /// <summary>
        /// Writes the table as a sheet of that name, its column names in the first row: the
        /// workbook is created when the file does not exist, else the sheet is added to it.
        /// </summary>
        public static void Write(string filePath, string sheetName, DataTable table)
        {
            // An existing file is opened for editing and its workbook kept; otherwise a new
            // package is created and needs its workbook part and workbook made below.
            using (SpreadsheetDocument document = File.Exists(filePath)
                ? SpreadsheetDocument.Open(filePath, true)
                : SpreadsheetDocument.Create(filePath, SpreadsheetDocumentType.Workbook))
            {
                // A newly created package has no workbook part, and a new part has no Workbook, so
                // both are made here before any sheet can be listed.
                WorkbookPart workbookPart = document.WorkbookPart ?? document.AddWorkbookPart();
                if (workbookPart.Workbook == null)
                    workbookPart.Workbook = new Workbook(new Sheets());
                // Each call adds a fresh worksheet part; nothing checks the name against existing
                // sheets, so a repeated sheetName gives a second sheet of the same name.
                WorksheetPart sheetPart = workbookPart.AddNewPart<WorksheetPart>();
                SheetData data = new SheetData();
                // The header row comes first so readers in this class, which take row 1 as column
                // names, see the same layout.
                data.AppendChild(TextRow(table.Columns.Cast<DataColumn>().Select(c => c.ColumnName)));
                foreach (DataRow row in table.Rows)
                    data.AppendChild(TextRow(row.ItemArray.Select(v => Convert.ToString(v, CultureInfo.InvariantCulture))));
                sheetPart.Worksheet = new Worksheet(data);
                // A workbook loaded from a file may lack a Sheets element, so one is appended when
                // missing.
                Sheets sheets = workbookPart.Workbook.Sheets ?? workbookPart.Workbook.AppendChild(new Sheets());
                // The new sheet id is one above the highest present: ids 1 and 3 give 4, and an
                // empty list gives 0 + 1 = 1.
                uint sheetId = sheets.Elements<Sheet>().Select(x => x.SheetId.Value).DefaultIfEmpty(0u).Max() + 1;
                // The relationship id ties the sheet entry to the part made above; without it the
                // sheet would point at no data.
                sheets.AppendChild(new Sheet { Id = workbookPart.GetIdOfPart(sheetPart), SheetId = sheetId, Name = sheetName });
                workbookPart.Workbook.Save();
            }
        }

        /// <summary>
        /// Cells are written as inline strings with no cell reference, so their column is given
        /// only by their order in the row and every value, numbers included, is stored as text.
        /// </summary>
        private static Row TextRow(IEnumerable<string> values)
        {
            return new Row(values.Select(v => new Cell { DataType = CellValues.InlineString, InlineString = new InlineString(new Text(v ?? string.Empty)) }));
        }

        /// <summary>
        /// Returns sheet names in workbook order and skips any sheet entry without a name;
        /// FileShare.ReadWrite lets the file be read while another process has it open for writing.
        /// </summary>
        public static List<string> GetSheets(string filePath)
        {
            using (var memoryStream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                using (var document = SpreadsheetDocument.Open(memoryStream, false))
                {
                    return document.WorkbookPart.Workbook.GetFirstChild<Sheets>().Elements<Sheet>().Where(c => c.Name.HasValue).Select(c => c.Name.Value).ToList();
                }
            }
        }

        /// <summary>
        /// Loads the header from row 1 plus a window of data rows given by sheet row number;
        /// returns null with errorMessage set when the sheet is missing or has no id, and on an
        /// exception returns whatever was loaded before it, with the message set.
        /// </summary>
        public static DataTable GetExtractedMetadataTable(string fileName, string sheetName, int startIndex, int count, ref string errorMessage)
        {
            DataTable tableData = null;
            errorMessage = string.Empty;
            // Worked example: startIndex 5 and count 3 give endIndex 7, so row 1 still sets the
            // columns, rows 2 to 4 are passed over, rows 5, 6 and 7 are loaded, and
            // currentRowIndex then becomes 8, ending the read loop.
            int currentRowIndex = startIndex;
            // This bound is inclusive, so count rows are loaded. Row 1 counts toward the window
            // only when the window starts there.
            int endIndex = currentRowIndex + count - 1;

            try
            {
                using (var memoryStream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    using (var document = SpreadsheetDocument.Open(memoryStream, false))
                    {
                        WorkbookPart workbookPart = document.WorkbookPart;
                        var sheet = document.WorkbookPart.Workbook.GetFirstChild<Sheets>().Elements<Sheet>().FirstOrDefault(c => string.Equals(c.Name, sheetName, StringComparison.InvariantCultureIgnoreCase));

                        // This is a lazy query, so it is walked twice, once to count and once to
                        // fill the list; each item's InnerText joins all its text runs.
                        var sharedStringLiterals = document.WorkbookPart.SharedStringTablePart.SharedStringTable.Elements<DocumentFormat.OpenXml.OpenXmlElement>().Select(c => c.InnerText);
                        var literalCount = sharedStringLiterals.Count();
                        LogService.Trace(() =>
                        {
                            LogService.ActiveLogWriter.WriteLine(System.Guid.Empty, "OpenXmlManager", "GetExtractedMetadataTable", "Retrieved shared string literals.", string.Format("Literalcount: {0}", literalCount));
                        });
                        // GetCellValue indexes this list by the number stored in a shared-string
                        // cell, so its order must match the shared string table.
                        var sharedStrings = new List<string>(literalCount >= 0 ? literalCount : 100);
                        sharedStrings.AddRange(sharedStringLiterals);

                        if (sheet == null)
                        {
                            errorMessage = string.Format(Resources.ResourceManager.SHEET_NOT_AVAILABLE, sheetName);
                            return null;
                        }
                        if (!sheet.Id.HasValue)
                        {
                            errorMessage = string.Format(Resources.ResourceManager.INVALID_SHEET, sheetName);
                            return null;
                        }
                        // The reader streams the worksheet XML forward only, so the whole sheet is
                        // never held in memory as a tree.
                        using (OpenXmlReader reader = OpenXmlReader.Create(workbookPart.GetPartById(sheet.Id) as WorksheetPart))
                        {
                            tableData = new DataTable();
                            int columnsCount = 0;
                            // Reading stops as soon as the window is passed, so later rows are
                            // never read; with count 0, endIndex is below startIndex and the table
                            // comes back with no columns or rows.
                            while (reader.Read() && currentRowIndex <= endIndex)
                            {
                                if (reader.ElementType == typeof(Row))
                                {
                                    var row = (Row)reader.LoadCurrentElement();
                                    // Row 1 supplies the column names whatever startIndex is,
                                    // because it is read before any window row.
                                    if (row.RowIndex.Value == 1)
                                    {
                                        int cellcount = 1;
                                        // Unlike the unpaged overload, no filler columns are made
                                        // for gaps in the header row; columns are added only for
                                        // header cells present in the file.
                                        var cells = row.Descendants<Cell>();

                                        //Add Headers in the same order they appear.
                                        foreach (var cell in cells)
                                        {
                                            string columnName = GetCellValue(document, sharedStrings, cell);

                                            var cellIndex = GetColumnIndexFromName(GetColumnName(cell.CellReference));

                                            // A repeated header gets the first free suffix: a
                                            // second "Name" becomes "Name_EXTR_1", a third tries
                                            // "Name_EXTR_1", finds it taken, resets and becomes
                                            // "Name_EXTR_2". Fewer columns exist than the row has
                                            // cells, so a free suffix turns up before the bound.
                                            if (tableData.Columns.Contains(columnName))
                                            {
                                                int i = 1;
                                                int cellsCount = cells.Count();
                                                var s = columnName;
                                                do
                                                {

                                                    columnName = $"{columnName}_EXTR_{i++}".Trim();
                                                    if (!tableData.Columns.Contains(columnName))
                                                    {
                                                        break;
                                                    }

                                                    columnName = s;
                                                } while (i <= cellsCount);
                                            }
                                            tableData.Columns.Add(columnName.Trim());
                                            // Turns off notifications, index upkeep and
                                            // constraints while rows are loaded; the call in the
                                            // finally block turns them back on.
                                            tableData.BeginLoadData();
                                            cellcount++;
                                            // Data rows size their value arrays from this, so a
                                            // cell whose column lies past it is dropped.
                                            columnsCount = tableData.Columns.Count;
                                        }
                                        if (currentRowIndex == 1)
                                            currentRowIndex++;
                                    }
                                    else
                                    {
                                        int cellIndex = 1;
                                        var cells = row.Descendants<Cell>();
                                        // A data row is loaded only when its sheet row number
                                        // lies between the next expected one and endIndex. Rows
                                        // before startIndex are passed over this way, and an empty
                                        // row, which the file leaves out, is stepped over.
                                        if (row.RowIndex.Value >= currentRowIndex && row.RowIndex.Value <= endIndex)
                                        {
                                            // Slots not filled below stay null, so trailing
                                            // missing cells take the column's default value when
                                            // the row is loaded.
                                            var rowItems = new object[columnsCount];

                                            foreach (var cell in cells)
                                            {
                                                // Example: a cell "D9" gives column name "D" and
                                                // index 4.
                                                var currentCellIndex = GetColumnIndexFromName(GetColumnName(cell.CellReference));

                                                // Cells come in column order, so leaving the loop
                                                // here drops this cell and the rest of the row.
                                                if (currentCellIndex > columnsCount)
                                                {
                                                    break;
                                                }

                                                // A file leaves empty cells out; with cells at A and
                                                // D, D finds cellIndex 2, so slots 1 and 2 get empty
                                                // strings and D's value goes into slot 3.
                                                if (cellIndex < currentCellIndex)
                                                {
                                                    do
                                                    {
                                                        rowItems[cellIndex - 1] = string.Empty;
                                                        cellIndex++;
                                                    }
                                                    while (cellIndex < currentCellIndex);
                                                }

                                                rowItems[cellIndex - 1] = GetCellValue(document, sharedStrings, cell);
                                                cellIndex++;
                                            }

                                            // With no primary key each call adds a new row;
                                            // passing false leaves rows as Added until
                                            // AcceptChanges in the finally block.
                                            tableData.LoadDataRow(rowItems, false);
                                            // Moving the expected row past this one makes the
                                            // range check in the branch above skip any row number
                                            // at or before it.
                                            currentRowIndex = (int)row.RowIndex.Value + 1;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, "OpenXmlManager", "GetExtractedMetadataTable", ex.Message);
            }
            finally
            {
                // On the early null returns tableData is still null, so this runs only once the
                // reader has started; it also runs after a caught exception, so partly loaded rows
                // are accepted too.
                if (tableData != null)
                {
                    tableData.AcceptChanges();
                    tableData.EndLoadData();
                }
            }
            return tableData;
        }
        /// <summary>
        /// Same as the paged overload but loads every data row; also makes filler columns so that
        /// table column positions follow the sheet's column letters.
        /// </summary>
        public static DataTable GetExtractedMetadataTable(string fileName, string sheetName, ref string errorMessage)
        {
            DataTable tableData = null;
            errorMessage = string.Empty;
            try
            {
                using (var memoryStream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    using (var document = SpreadsheetDocument.Open(memoryStream, false))
                    {
                        WorkbookPart workbookPart = document.WorkbookPart;
                        var sheet = document.WorkbookPart.Workbook.GetFirstChild<Sheets>().Elements<Sheet>().FirstOrDefault(c => string.Equals(c.Name, sheetName, StringComparison.InvariantCultureIgnoreCase));

                        var sharedStringLiterals = document.WorkbookPart.SharedStringTablePart.SharedStringTable.Elements<DocumentFormat.OpenXml.OpenXmlElement>().Select(c => c.InnerText);

                        var literalCount = sharedStringLiterals.Count();
                        LogService.Trace(() =>
                        {
                            LogService.ActiveLogWriter.WriteLine(System.Guid.Empty, "OpenXmlManager", "GetExtractedMetadataTable", string.Format("Literalcount: {0}", literalCount));
                        });

                        var sharedStrings = new List<string>(literalCount >= 0 ? literalCount : 100);
                        sharedStrings.AddRange(sharedStringLiterals);

                        if (sheet == null)
                        {
                            errorMessage = string.Format(Resources.ResourceManager.SHEET_NOT_AVAILABLE, sheetName);
                            return null;
                        }
                        if (!sheet.Id.HasValue)
                        {
                            errorMessage = string.Format(Resources.ResourceManager.INVALID_SHEET, sheetName);
                            return null;
                        }
                        using (OpenXmlReader reader = OpenXmlReader.Create(workbookPart.GetPartById(sheet.Id) as WorksheetPart))
                        {
                            tableData = new DataTable();
                            int columnsCount = 0;
                            // No window here, so the whole worksheet is streamed to its end.
                            while (reader.Read())
                            {
                                if (reader.ElementType == typeof(Row))
                                {
                                    var row = (Row)reader.LoadCurrentElement();
                                    if (row.RowIndex.Value == 1)
                                    {
                                        int cellcount = 1;
                                        var cells = row.Descendants<Cell>();

                                        //Add Headers in the same order they appear.
                                        foreach (var cell in cells)
                                        {
                                            string columnName = GetCellValue(document, sharedStrings, cell);

                                            #region Add Headers dynamic columns for empty headers
                                            var cellIndex = GetColumnIndexFromName(GetColumnName(cell.CellReference));
                                            // Fills header gaps so positions line up: headers at A
                                            // ("Id") and C ("Name") add "Id", then one GUID-named
                                            // column for B, then "Name", giving three columns for
                                            // A to C.
                                            for (; cellcount < cellIndex; cellcount++)
                                            {
                                                // A GUID in "N" format has no hyphens and will not
                                                // clash with any real header name or "_EXTR_"
                                                // suffix.
                                                tableData.Columns.Add(new DataColumn(Guid.NewGuid().ToString("N")));
                                            }
                                            #endregion

                                            if (tableData.Columns.Contains(columnName))
                                            {
                                                int i = 1;
                                                int count = cells.Count();
                                                var s = columnName;
                                                do
                                                {

                                                    columnName = $"{columnName}_EXTR_{i++}".Trim();
                                                    if (!tableData.Columns.Contains(columnName))
                                                    {
                                                        break;
                                                    }

                                                    columnName = s;
                                                } while (i <= count);
                                            }
                                            tableData.Columns.Add(columnName.Trim());
                                            tableData.BeginLoadData();
                                            cellcount++;
                                            columnsCount = tableData.Columns.Count;
                                        }
                                    }
                                    else
                                    {
                                        int cellIndex = 1;
                                        var cells = row.Descendants<Cell>();

                                        // Every row after row 1 is loaded, with the same gap
                                        // filling and column limit as in the paged overload.
                                        var rowItems = new object[columnsCount];

                                        foreach (var cell in cells)
                                        {
                                            var currentCellIndex = GetColumnIndexFromName(GetColumnName(cell.CellReference));

                                            if (currentCellIndex > columnsCount)
                                            {
                                                break;
                                            }

                                            if (cellIndex < currentCellIndex)
                                            {
                                                do
                                                {
                                                    rowItems[cellIndex - 1] = string.Empty;
                                                    cellIndex++;
                                                }
                                                while (cellIndex < currentCellIndex);
                                            }

                                            rowItems[cellIndex - 1] = GetCellValue(document, sharedStrings, cell);
                                            cellIndex++;
                                        }

                                        tableData.LoadDataRow(rowItems, false);
                                    }

                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, "OpenXmlManager", "GetExtractedMetadataTable", ex.Message);
            }
            finally
            {
                if (tableData != null)
                {
                    tableData.AcceptChanges();
                    tableData.EndLoadData();
                }
            }
            return tableData;
        }

        /// <summary>
        /// Returns the cell's display text: cells with a data type use that type, cells without one
        /// use their style's number format, and cells with neither are tidied only if numeric.
        /// Empty or missing values come back as an empty string.
        /// </summary>
        public static string GetCellValue(SpreadsheetDocument document, List<string> sharedStringLiterals, Cell cell)
        {
            // CellValue holds XML-escaped text, so HtmlDecode turns an entity such as "&amp;" back
            // into "&".
            var cellValue = cell.CellValue != null ? System.Net.WebUtility.HtmlDecode(cell.CellValue.InnerXml) : string.Empty;
            if (cell.DataType != null)
            {
                switch (cell.DataType.Value)
                {
                    case CellValues.SharedString:
                        // A shared-string cell stores only an index into the shared string list,
                        // so cell value "3" yields the fourth string.
                        cellValue = sharedStringLiterals[Int32.Parse(cellValue)];
                        break;
                    case CellValues.Boolean:
                        // Only "0" reads as FALSE; any other stored value, including "1", gives
                        // TRUE.
                        cellValue = cellValue == "0" ? "FALSE" : "TRUE";
                        break;
                    case CellValues.Date:
                        // The serial number is parsed in the current culture here, while the
                        // Number case below parses invariantly; both print in the current culture.
                        var d = DateTime.FromOADate(Convert.ToDouble(cellValue));
                        cellValue = d.ToString();
                        break;
                    case CellValues.Number:
                        var s = Double.Parse(cellValue, NumberFormatInfo.InvariantInfo);
                        // Parsing invariantly then printing in the current culture turns "1234.5"
                        // into "1234,5" under a culture with a comma decimal separator.
                        cellValue = s.ToString();
                        break;
                }
            }
            else
            {
                double result = 0.0;
                // Without a data type the cell is numeric or empty, and its style index points
                // into CellFormats to say how the number is shown.
                if (cell.StyleIndex != null)
                {
                    bool isDateTime = false;
                    int styleIndex = (int)cell.StyleIndex.Value;
                    // ElementAt counts the child CellFormat elements, so style index 2 picks the
                    // third format.
                    var cellFormat = document.WorkbookPart.WorkbookStylesPart.Stylesheet.CellFormats.ElementAt(styleIndex) as CellFormat;

                    if (cellFormat == null || cellFormat.NumberFormatId == null || cellFormat.NumberFormatId.HasValue== false)
                    {                       
                            LogService.ActiveLogWriter.WriteWarning(System.Guid.Empty, "OpenXmlManager", "GetCellValue", "CellFormat is null");
                       
                        return cellValue;
                    }

                    // Both early returns hand back the raw text unchanged, here an empty string.
                    if (string.IsNullOrEmpty(cellValue))
                    {
                        
                            LogService.ActiveLogWriter.WriteWarning(System.Guid.Empty, "OpenXmlManager", "GetCellValue", "CellValue is null");
                        return cellValue;
                    }

                    var numberFormatId = cellFormat.NumberFormatId.Value;
                    var numberFormats = document.WorkbookPart.WorkbookStylesPart.Stylesheet.NumberingFormats;
                    if (numberFormats != null)
                    {
                        // Custom formats are looked up by id, and a format code containing "yy",
                        // "dd" or "Oo" marks the value as a date, as "dd/mm/yyyy" would.
                        foreach (NumberingFormat format in numberFormats)
                        {
                            if (format.NumberFormatId.Value == numberFormatId)
                            {
                                var formatcode = format.FormatCode.Value;
                                isDateTime = formatcode.Contains("yy") || formatcode.Contains("dd") ||
                                             formatcode.Contains("Oo");
                                break;
                            }
                        }
                    }
                    // These built-in number format id ranges are also taken as date formats,
                    // without any custom format lookup.
                    bool isDateTimeFormat = (numberFormatId >= 14 && numberFormatId <= 22)
                        || (numberFormatId >= 27 && numberFormatId <= 36)
                        || (numberFormatId >= 45 && numberFormatId <= 47)
                        || (numberFormatId >= 50 && numberFormatId <= 58);
                    if (isDateTimeFormat || isDateTime)
                    {
                        try
                        {
                            // The stored number is an OLE Automation date serial; on failure the
                            // raw number is kept and the error logged.
                            var dt = DateTime.FromOADate(Double.Parse(cellValue, NumberFormatInfo.InvariantInfo));
                            cellValue = dt.ToString();
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, "OpenXmlManager", "GetCellValue", "Conversion of Datetime Failed ", ex.Message);
                        }
                    }
                    else
                    {
                        double doubleValue = 0.0;
                        if (Double.TryParse(cellValue, NumberStyles.Any, NumberFormatInfo.InvariantInfo, out doubleValue))
                        {
                            // Only the built-in ids listed in GetNumericFormat have a format
                            // string; any other id leaves the raw number text.
                            String formatString = GetNumericFormat(numberFormatId);

                            // Zero keeps its stored text, so "0" stays "0" rather than, say,
                            // "0.00" under id 2.
                            if (!string.IsNullOrEmpty(formatString) && !doubleValue.Equals(0.0))
                            {
                                try
                                {
                                    // The pattern is applied in the current culture: 1234.5 under
                                    // id 4 gives "1,234.50" where "," groups and "." is the
                                    // decimal separator.
                                    cellValue = doubleValue.ToString(formatString);
                                }
                                catch (Exception ex)
                                {
                                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, "OpenXmlManager", "GetCellValue", "cellValue is a Numeric Data", cellValue, formatString, ex.Message);
                                }
                            }
                        }
                        else
                        {
                            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, "OpenXmlManager", "GetCellValue", "Conversion of Numeric Failed ", cellValue);
                        }
                    }
                }

                else if (Double.TryParse(cellValue, NumberStyles.Any, NumberFormatInfo.InvariantInfo, out result))
                {
                    double val = result;
                    if (!val.Equals(0.0))
                    {
                        try
                        {
                            // The general format drops a fraction's trailing zeros itself; any
                            // trailing decimal separator of the current culture, then any
                            // trailing commas, are removed.
                            cellValue = val.ToString("G29");
                            string dc = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
                            cellValue = cellValue.TrimEnd(dc.ToCharArray());
                            cellValue = cellValue.TrimEnd(",".ToCharArray());
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, "OpenXmlManager", "GetCellValue", "Conversion of Numeric Failed ", cellValue, ex.Message);
                        }

                    }

                }

            }

            return cellValue;
        }

        /// <summary>
        /// Reads the letters as a base-26 number with A = 1: "C" gives 3 and "AB" gives 1 × 26 + 2
        /// = 28. It expects uppercase letters, as in cell references; an empty name gives 0.
        /// </summary>
        public static int GetColumnIndexFromName(string name)
        {
            int number = 0;
            int pow = 1;

            for (int i = name.Length - 1; i >= 0; i--)
            {
                number += (Convert.ToInt32(name[i]) - Convert.ToInt32('A') + 1) * pow;
                pow *= 26;
            }

            return number;
        }

        /// <summary>
        /// Returns the column letters of a reference such as "AB12", or an empty string when there
        /// are none.
        /// </summary>
        private static string GetColumnName(string cellReference)
        {
            try
            {
                var Match = _regex.Match(cellReference);
                return Match.Value;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, "OpenXmlManager", "GetColumnName", cellReference, ex.Message);
            }

            return String.Empty;
        }

        /// <summary>
        /// Maps a built-in number format id to a .NET numeric format string; an empty result tells
        /// GetCellValue to keep the raw number text.
        /// </summary>
        private static string GetNumericFormat(uint numberFormatId)
        {
            switch (numberFormatId)
            {
                case 1: return "0"; ;
                case 2: return "0.00";
                case 3: return "#,##0";
                case 4: return "#,##0.00";
                case 9: return "0%";
                case 10: return "0.00%";
                case 59: return "t0";
                case 60: return "t0.00";
                case 61: return "#,##0 ;(#,##0)";
                case 62: return "#,##0 ;[Red](#,##0)";
                case 67: return "t0%";
                case 68: return "t0.00%";
            }

            return string.Empty;
        }
        /// <summary>
        /// Counts Row elements by loading the whole worksheet tree, unlike the streaming readers;
        /// only rows present in the file are counted, since empty rows are left out.
        /// </summary>
        public static long GetRowCount(string path, string sheetName, ref string errorMessage)
        {
            try
            {
                using (var memoryStream = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    using (var document = SpreadsheetDocument.Open(memoryStream, false))
                    {
                        WorkbookPart workbookPart = document.WorkbookPart;
                        var sheet = document.WorkbookPart.Workbook.GetFirstChild<Sheets>().Elements<Sheet>().FirstOrDefault(c => string.Equals(c.Name, sheetName, StringComparison.InvariantCultureIgnoreCase));
                        if (sheet == null)
                        {
                            errorMessage = string.Format(Resources.ResourceManager.SHEET_NOT_AVAILABLE, sheetName);
                            return 0;
                        }
                        if (!sheet.Id.HasValue)
                        {
                            errorMessage = string.Format(Resources.ResourceManager.INVALID_SHEET, sheetName);
                            return 0;
                        }
                        var totalCount = (((WorksheetPart)workbookPart.GetPartById(sheet.Id)).Worksheet.GetFirstChild<SheetData>()).Descendants<Row>().LongCount();
                        // One row is taken off for the header when there is more than one: 11 rows
                        // give 10, while a single row gives 1 and none gives 0.
                        return totalCount > 1 ? totalCount - 1 : totalCount;
                    }
                }
            }
            catch (Exception e)
            {
                // Any exception gives a return of 0, so a caller must check errorMessage to tell a
                // failure from an empty sheet.
                errorMessage = string.Format(Resources.ResourceManager.FILE_InvalidFormatError, path, e.Message);
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, "OpenXmlManager", "GetRowCount", path, sheetName, e.Message);
            }
            return 0;
        }


    }
}
