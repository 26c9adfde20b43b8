/*
 * Exports a sequence of objects to .xlsx workbooks by streaming SpreadsheetML through
 * OpenXmlWriter, with one row per item and one column per property that TypeDescriptor reports for
 * the item type. CreateExcelDocument creates a new package at excelFileName and writes a title
 * row, optional key/value summary rows, a column header row, the data rows with an autofilter, and
 * optional statistics rows. It starts a fresh worksheet whenever the next row index would pass
 * MAX_SIZE. UpdateExcelDifferentSheet reopens the same file and appends one more worksheet. It
 * adds no styles of its own, so its style numbers depend on the stylesheet that CreateStylesheet
 * already placed there, coloured from headerColor and rowColor. GetColumnAddress and the Write*
 * helpers turn column indices and text into cell references and typed cells for both paths.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Xml;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.Utilities
{
    /// <summary>
    /// Export settings are public fields that the caller sets before calling an export method.
    /// excelFileName is needed by both methods. headerColor and rowColor are read when
    /// CreateExcelDocument calls CreateStylesheet, so they must be set before that call, not after
    /// it. The instance holds no open document between calls, because each method opens and
    /// disposes its own SpreadsheetDocument.
    /// </summary>
    public class XlsxExporter : IDisposable
    {
        /// <summary>
        /// SheetId of the first worksheet that CreateExcelDocument adds. Each overflow sheet
        /// increments it and nothing resets it, so a second CreateExcelDocument call on the same
        /// instance continues from the last number used. UpdateExcelDifferentSheet ignores this
        /// field and uses its own sheetId parameter, which has the same name.
        /// </summary>
        public uint sheetId = 1;
        public string connectionString;
        /// <summary>
        /// Path of the workbook. CreateExcelDocument builds a new package here with
        /// SpreadsheetDocument.Create. UpdateExcelDifferentSheet opens it for editing, so that path
        /// needs a file that already exists with a Sheets element.
        /// </summary>
        public string excelFileName;
        public int jobId;
        public ExportType exportType;
        public int? parentUniqueId;
        public int scope;
        public bool IsContainer;
        public bool IsTreeStructure;
        public int? uniqueId;
        /// <summary>
        /// Key that CreateStylesheet compares with the Resources colour constants to pick the solid
        /// fill at fill index 2, which format 1 (the column header and heading cells) uses. Null
        /// selects ResourceManager.NFF1B71; a non-null key with no match selects
        /// ResourceManager.N494949.
        /// </summary>
        public string headerColor;
        /// <summary>
        /// Key for the solid fill at fill index 3, which formats 2, 8 and 11 use: the summary keys
        /// and the left column of the statistics box. The fallbacks for null and unmatched keys are
        /// the same as for headerColor.
        /// </summary>
        public string rowColor;
        /// <summary>
        /// Highest row index allowed on one worksheet, compared with the next row to write in
        /// CreateExcelDocument. It equals 2^20, the per-worksheet row limit of Excel, so a row
        /// index above it makes the export move to a new sheet.
        /// </summary>
        const long MAX_SIZE = 1048576;
        
        /// <summary>
        /// Releases nothing. Every export opens its SpreadsheetDocument in a using block and
        /// disposes it before returning, so the instance holds no package between calls.
        /// </summary>
        public void Dispose()
        {
           
        }      
        /// <summary>
        /// Exports enumerable into a new workbook. Every exception is caught and logged with its
        /// message, so the caller gets no return value or exception to tell a failed or cancelled
        /// export from a finished one. The token is checked once before any parts are created and
        /// once per item. Sheet layout from the top: empty rows 1–2, title in A3, summary rows, one
        /// blank row, the column header row, the data rows, then the statistics rows directly
        /// below.
        /// </summary>
        public void CreateExcelDocument<T>(string worksheetName, IEnumerable<T> enumerable, string header, Dictionary<string, int?> statisticsdictionary = null, Dictionary<string, string> summarydictionary = null, Action<string> progress = null, CancellationToken token = default(CancellationToken), List<string> columnNames = null)
        {
            try
            {
                // The using block disposes the package on every exit: the normal end, the early
                // returns on cancellation, and the path through the inner catch.
                using (SpreadsheetDocument d = SpreadsheetDocument.Create(excelFileName, SpreadsheetDocumentType.Workbook))
                {
                    // Progress is reported once, after the package exists and before any part is
                    // added. A null progress skips the report.
                    if (progress != null) progress(Resources.EXCELEXPORT_INPROGRESS);
                    // This collection fixes the column order. Property i is column i in the header
                    // row and in every data row, and its Count sets how many cells each of those
                    // rows gets.
                    PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(typeof(T));
                    try
                    {
                        if (token.IsCancellationRequested)
                        {
                            return;

                        }
                        // The workbook part and the first worksheet part are created before the
                        // Sheet entry. The entry needs the relationship id that GetIdOfPart
                        // returns for the worksheet part.
                        var workbookpart = d.AddWorkbookPart();
                        workbookpart.Workbook = new Workbook();
                        WorksheetPart worksheetPart = workbookpart.AddNewPart<WorksheetPart>();
                        // The new Workbook is empty, so this Sheets element is its only one. The
                        // overflow branch fetches it again with GetFirstChild to append more Sheet
                        // entries.
                        Sheets sheets = d.WorkbookPart.Workbook.AppendChild<Sheets>(new Sheets());
                        Sheet sheet = new Sheet()
                        {
                            Id = d.WorkbookPart.GetIdOfPart(worksheetPart),
                            SheetId = (uint)sheetId,
                            Name =  worksheetName
                        };
                        sheets.Append(sheet);
                        // The styles part is written only here. Every style number passed to
                        // WriteCell and WriteNumber below is a position in the cell format list
                        // that CreateStylesheet appends. For example, 5 selects the sixth format,
                        // whose font is bold 16 point.
                        WorkbookStylesPart stylesPart = d.WorkbookPart.AddNewPart<WorkbookStylesPart>();
                        stylesPart.Stylesheet = CreateStylesheet();
                        stylesPart.Stylesheet.Save();
                        string text = "";
                        int count = properties.Count;
                        // Column letters are computed once and reused for every row. For example,
                        // three properties give A, B and C, and property 27 gets the two-letter
                        // form from GetColumnAddress.
                        string[] columnLetters = new string[count];
                        for (int i = 0; i < count; i++)
                        {
                            columnLetters[i] = GetColumnAddress(i);
                        }                       
                        // From here on the worksheet XML is streamed instead of built in memory,
                        // so elements must open and close in schema order. Columns comes first,
                        // then SheetData with its rows, and the AutoFilter only after SheetData
                        // has been closed.
                        OpenXmlWriter writer = OpenXmlWriter.Create(worksheetPart);
                        // Stays null until the first data item is read. With a null or empty
                        // enumerable, no autofilter is written to the sheet.
                        AutoFilter autoFilter = null;
                        writer.WriteStartElement(new Worksheet());
                        writer.WriteStartElement(new Columns());
                        List<OpenXmlAttribute> itemAttribute = new List<OpenXmlAttribute>();
                        itemAttribute.Add(new OpenXmlAttribute("min", null, "1"));// Column to which custom width setting to apply
                        itemAttribute.Add(new OpenXmlAttribute("width", null, "20"));// Column width
                        itemAttribute.Add(new OpenXmlAttribute("customWidth", null, "1"));
                        itemAttribute.Add(new OpenXmlAttribute("max", null, "1"));// Column no. to which custom width setting to apply ( multiple column can be constructed to specify width for multiple column).
                        writer.WriteStartElement(new Column(), itemAttribute); // E.g. item1 only specifies column A, so max =1 , if max = 2 specifies Column A and B
                        writer.WriteEndElement();
                        writer.WriteEndElement();
                        // SheetData stays open through the summary, data and statistics sections.
                        // Each Row below is opened and closed inside it before the next one
                        // starts.
                        writer.WriteStartElement(new SheetData());

                        // Rows 1 and 2 stay empty. The title text goes into A3 with format 5,
                        // which uses font index 4 (bold, 16 point).
                        writer.WriteStartElement(new Row { RowIndex = 3 });
                        text = header;
                        WriteCell(GetColumnAddress(0) + 3, text, ref writer, 5);
                        writer.WriteEndElement();
                        // Write the rows of data
                        double num = 0;
                        // num and num2 only receive the out values of TryParse. num holds the
                        // number that numeric cells are written from.
                        long num2 = 0;
                        // True while the current sheet still needs its column header row. The
                        // overflow branch sets it back to true, so each sheet gets its own header
                        // row above its data.
                        bool flag = true;
                        // i2 is the next row index to write. It starts just below the title and
                        // only grows, except when an overflow sheet resets it to 3.
                        int i2 = 4;
                        if(summarydictionary != null)
                        {
                            foreach (KeyValuePair<string, string> keyValuePair in summarydictionary)
                            {
                                // Each summary entry takes one row. The key goes in column A with
                                // format 2 (the rowColor fill) and the value goes in column B with
                                // format 0.
                                writer.WriteStartElement(new Row { RowIndex = (uint)i2 });
                                string text2 = "";
                                text = keyValuePair.Key.ToString();
                                // A null Value makes ToString throw here. The exception ends the
                                // export through the logging catch, and no data rows are written.
                                text2 = keyValuePair.Value.ToString();
                                WriteCell(GetColumnAddress(0) + i2, text, ref writer,2);
                                // A value that parses as a double under the current culture is
                                // rewritten in invariant form and stored as a number, so the file
                                // holds a dot as decimal separator. For example, "1,5" read under
                                // a comma-decimal culture becomes the number 1.5, while "abc" is
                                // written as a string cell.
                                if (double.TryParse(text2, out num))
                                {
                                    text2 = num.ToString(CultureInfo.InvariantCulture);
                                    WriteNumber(GetColumnAddress(1) + i2, text2, ref writer, 0);
                                }
                                else
                                {
                                    WriteCell(GetColumnAddress(1) + i2, text2, ref writer, 0);
                                }
                                writer.WriteEndElement();
                                i2++;
                            }
                            // One extra increment leaves a blank row between the summary and the
                            // column header row. For example, two summary entries fill rows 4 and
                            // 5, row 6 stays empty, and the header row goes on row 7. With no
                            // summary, the header row is row 4.
                            i2++;
                        }
                        // Counts the data rows written in this call, across all sheets.
                        int num3 = 0;
                        if (enumerable != null)
                        {                           
                            // Row index of the current sheet's column header row. It is the top of
                            // the autofilter range.
                            int num4 = i2;
                            foreach (T t in enumerable)
                            {
                                // Checked before each item is written. Once the next row index
                                // would pass MAX_SIZE, the current sheet is finished and a new one
                                // started. With the header on row 4, the first sheet's last data
                                // row is 1048576; the item that would go on row 1048577 opens the
                                // second sheet instead.
                                if ((long)i2 > MAX_SIZE)
                                {
                                    // Closes SheetData first, because the AutoFilter element has
                                    // to follow it inside the Worksheet.
                                    writer.WriteEndElement();
                                    if (autoFilter != null) 
                                    {
                                        // Writes the filter built for the last item on this sheet,
                                        // so its range starts at this sheet's own header row.
                                        writer.WriteStartElement(autoFilter);
                                        writer.WriteEndElement();
                                    }
                                    // Closing flushes the finished worksheet part before the same
                                    // variable points at a writer for the new part.
                                    writer.Close();
                                    // sheetId is a field, so this increment carries over to later
                                    // calls. The new tab is named worksheetName plus the number.
                                    // For example, "Data" with sheetId starting at 1 gives a
                                    // second tab "Data2".
                                    sheetId++;
                                    WorksheetPart worksheetPart1 = workbookpart.AddNewPart<WorksheetPart>();
                                    // Appending to the existing Sheets element puts the new Sheet
                                    // after the earlier ones, so the tabs keep the order they were
                                    // created in.
                                    Sheets f = d.WorkbookPart.Workbook.GetFirstChild<Sheets>();
                                    Sheet item1 = new Sheet()
                                    {
                                        Id = d.WorkbookPart.GetIdOfPart(worksheetPart1),
                                        SheetId = (uint)sheetId,
                                        Name = worksheetName + sheetId
                                    };
                                    f.Append(item1);
                                    writer = OpenXmlWriter.Create(worksheetPart1);
                                    writer.WriteStartElement(new Worksheet());
                                    writer.WriteStartElement(new Columns());
                                    List<OpenXmlAttribute> item2 = new List<OpenXmlAttribute>();
                                    item2.Add(new OpenXmlAttribute("min", null, "1"));// Column to which custom width setting to apply
                                    item2.Add(new OpenXmlAttribute("width", null, "20"));// Column width
                                    item2.Add(new OpenXmlAttribute("customWidth", null, "1"));
                                    item2.Add(new OpenXmlAttribute("max", null, "1"));// Column no. to which custom width setting to apply ( multiple column can be constructed to specify width for multiple column).
                                    writer.WriteStartElement(new Column(), item2);   // E.g. item1 only specifies column A, so max =1 , if max = 2 specifies Column A and B
                                    writer.WriteEndElement();
                                    writer.WriteEndElement();
                                    writer.WriteStartElement(new SheetData());
                                    // Overflow sheets have no title or summary rows. Their column
                                    // header row is row 3 and data starts at row 4.
                                    i2 = 3;
                                    // Moves the autofilter start to the new sheet's header row at
                                    // 3.
                                    num4 = i2;
                                    flag = true;
                                }
                                // Rebuilt for every item, but only the filter from the last item
                                // before a sheet closes gets written. Its reference is joined from
                                // the first column letter and num4,
                                // ResourceManager.mGainRelationExpression, the last column letter,
                                // and Resources.NUMBERFORMAT_2.
                                autoFilter = new AutoFilter()
                                {
                                    Reference = string.Concat(
                                    string.Concat(columnLetters.First().ToString(), num4),
                                    ResourceManager.mGainRelationExpression,
                                    columnLetters.Last().ToString(),
                                    Resources.NUMBERFORMAT_2) ?? ""
                                };
                                
                                // Cancellation between items returns at once. No further rows,
                                // statistics or autofilter are written, and the Close and Save
                                // calls at the end are skipped; the using block still disposes the
                                // package.
                                if (token.IsCancellationRequested)
                                {
                                    return;
                                }

                                // Runs for the first item on each sheet. The header cells use
                                // format 1, which has the bold font 1, the headerColor fill and
                                // thin borders on all sides.
                                if (flag)
                                {
                                    writer.WriteStartElement(new Row { RowIndex = (uint)i2 });
                                    for (int j2 = 0; j2 < count; j2++)
                                    {                                      
                                        // DisplayName comes from TypeDescriptor. Without a
                                        // DisplayName attribute it is the property name itself.
                                        text = properties[j2].DisplayName.ToString();
                                        WriteCell(columnLetters[j2] + i2, text, ref writer, 1);
                                    }
                                    i2++;
                                    writer.WriteEndElement();
                                    flag = false;
                                }
                                // i2 is 3 or more at this point, so each item reaches this branch
                                // and produces one row.
                                if (i2 > 0)
                                {
                                    // One cell per property, in the same column order as the
                                    // header row.
                                    writer.WriteStartElement(new Row { RowIndex = (uint)i2 });
                                    for (int i3 = 0; i3 < count; i3++)
                                    {
                                        PropertyDescriptor propertyDescriptor = properties[i3];
                                        // A null property value becomes an empty string cell. Any
                                        // other value is written through its ToString, so its text
                                        // follows the value's type and the current culture.
                                        if (properties[propertyDescriptor.Name.ToString()].GetValue(t) == null)
                                        {
                                            text = string.Empty;
                                        }
                                        else
                                        {
                                            text = properties[propertyDescriptor.Name.ToString()].GetValue(t).ToString();
                                        }
                                        // num is reset before each parse. Text that parses as a
                                        // double, or failing that as a long, is written as a
                                        // number from num in invariant form. Everything else,
                                        // including the empty text from null, is written as a
                                        // string cell in format 0.
                                        num = 0;
                                        if (double.TryParse(text, out num) || long.TryParse(text, out num2))
                                        {
                                            text = num.ToString(CultureInfo.InvariantCulture);
                                            WriteNumber(columnLetters[i3] + i2, text, ref writer, 0);
                                        }
                                        else
                                        {
                                            WriteCell(columnLetters[i3] + i2, text, ref writer, 0);
                                        }
                                    }
                                    writer.WriteEndElement();
                                    i2++;
                                    num3++;
                                }
                            }                           
                        }
                        // Statistics rows follow the last data row with no blank row between them,
                        // on whichever sheet is current. After an overflow they land on the last
                        // sheet.
                        if (statisticsdictionary != null)
                        {                       
                            foreach (KeyValuePair<string, int?> keyValuePair2 in statisticsdictionary)
                            {
                                writer.WriteStartElement(new Row { RowIndex = (UInt32)i2 });
                                string text3 = "";
                                text = keyValuePair2.Key.ToString();
                                // A null int? value gives an empty string. It fails to parse and
                                // is written as an empty string cell.
                                text3 = keyValuePair2.Value.ToString();
                                // The entry whose key equals ResourceManager.N1132R is written as
                                // a heading pair: the key in A and
                                // Resources.EXPORTSTATISTICS_SUMMARY in B, both in header format
                                // 1. Its own value is not written. If that key is also the last
                                // key, this branch still wins.
                                if (text == ResourceManager.N1132R)
                                {
                                    WriteCell(GetColumnAddress(0) + i2, text, ref writer,1);
                                    WriteCell(GetColumnAddress(1) + i2, Resources.EXPORTSTATISTICS_SUMMARY, ref writer,1);
                                }else if(keyValuePair2.Key == statisticsdictionary.Keys.Last())
                                {
                                    // The last key in the dictionary's enumeration order closes
                                    // the box. Format 11 gives column A the rowColor fill, a thick
                                    // left border and thin right and bottom borders. Format 7
                                    // gives column B the bold underlined font 2 with thin right
                                    // and bottom borders.
                                    WriteCell(GetColumnAddress(0) + i2, text, ref writer, 11);
                                    if (double.TryParse(text3, out num))
                                    {
                                        text3 = num.ToString(CultureInfo.InvariantCulture);
                                        WriteNumber(GetColumnAddress(1) + i2, text3, ref writer, 7);
                                    }
                                    else
                                    {
                                        WriteCell(GetColumnAddress(1) + i2, text3, ref writer, 7);
                                    }
                                }
                                else
                                {
                                    // Other entries use format 8 for column A: the rowColor fill
                                    // with a thick left and a thin right border. They use format
                                    // 12 for column B: the bold underlined font and a thin right
                                    // border. Together, consecutive rows form the sides of the box
                                    // that the last row closes.
                                    WriteCell(GetColumnAddress(0) + i2, text, ref writer, 8);                                   
                                    if (double.TryParse(text3, out num))
                                    {
                                        text3 = num.ToString(CultureInfo.InvariantCulture);
                                        WriteNumber(GetColumnAddress(1) + i2, text3, ref writer, 12);
                                    }
                                    else
                                    {
                                        WriteCell(GetColumnAddress(1) + i2, text3, ref writer, 12);
                                    }
                                }
                                writer.WriteEndElement();
                                i2++;                              
                            }                           
                        }

                        // Ends SheetData so the AutoFilter of the current sheet can follow it.
                        writer.WriteEndElement();
                        if (autoFilter != null)
                        {
                            writer.WriteStartElement(autoFilter);
                            writer.WriteEndElement();
                        }
                        // Closing the writer completes the last worksheet part. The workbook is
                        // saved afterwards so the Sheets list, with every Sheet added including
                        // overflow tabs, is written to the package.
                        writer.Close();
                        d.WorkbookPart.Workbook.Save();
                        d.Close();

                    }
                    catch (Exception ex)
                    {
                        // Failures after the package is created are logged with their message
                        // under the exporter category and are not rethrown.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.XLSXEXPORTER_CREATEEXCELDOCUMENT, Resources.CATEGORYXLSXEXPORTER, new string[]
                        {
                            ex.Message
                        });
                    }
                }

            }
            catch (Exception ex2)
            {
                // Catches failures from SpreadsheetDocument.Create itself, such as an invalid
                // path, and anything thrown while the package is disposed.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.XLSXEXPORTER_CREATEEXCELDOCUMENT, Resources.CATEGORYXLSXEXPORTER, new string[]
                {
                    ex2.Message
                });
            }
        }

        /// <summary>
        /// Appends one worksheet to the existing file and returns true only when every item was
        /// written and the writer closed. Cancellation and any exception return false, and
        /// exceptions are not logged. No styles part is added, so formats 0, 1 and 5 resolve
        /// against the file's existing stylesheet. There is no row-limit split, summary or
        /// statistics section. sheetId goes into the Sheet entry unchanged, so the caller must pass
        /// one that the workbook has not used.
        /// </summary>
        public bool UpdateExcelDifferentSheet<T>(string worksheetName, IEnumerable<T> enumerable, int sheetId, string header, CancellationToken token = default(CancellationToken), List<string> columnNames = null)
        {
            bool result = false;
            try
            {
                // Opening with isEditable true lets the new worksheet part and the appended Sheet
                // entry be saved back into the same file.
                using (SpreadsheetDocument d = SpreadsheetDocument.Open(excelFileName, true))
                {                    
                    PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(typeof(T));
                    try
                    {
                        if (token.IsCancellationRequested)
                        {
                            // Cancelled before anything is added, so the finally block saves the
                            // workbook unchanged.
                            return result;
                        }
                        WorksheetPart worksheetPart = d.WorkbookPart.AddNewPart<WorksheetPart>();
                        // Taken from the Workbook's Sheets property, so the file must already have
                        // a Sheets element, as one written by CreateExcelDocument does.
                        Sheets sheets = d.WorkbookPart.Workbook.Sheets;

                        // Append a new worksheet and associate it with the workbook.
                        Sheet sheet = new Sheet()
                        {
                            Id = d.WorkbookPart.GetIdOfPart(worksheetPart),
                            SheetId = (uint)sheetId,
                            Name = worksheetName
                        };
                       sheets.Append(sheet);
                        string text = "";                       
                        int count = properties.Count;
                        // Computed once for all rows in the same way as in CreateExcelDocument:
                        // property i maps to column letter i.
                        string[] columnLetters = new string[count];
                        for (int i = 0; i < count; i++)
                        {
                            columnLetters[i] = GetColumnAddress(i);
                        }
                        OpenXmlWriter writer = OpenXmlWriter.Create(worksheetPart);
                        // The filter range is fixed to start at row 4, where this method writes
                        // the column header row. It is written even when enumerable yields no
                        // items and no header row exists.
                        AutoFilter autoFilter = new AutoFilter()
                        {
                            Reference = string.Concat(
                            string.Concat(
                            string.Concat(columnLetters.First().ToString(), 4),
                            ResourceManager.mGainRelationExpression,
                            columnLetters.Last().ToString(),
                            Resources.NUMBERFORMAT_2) ?? "")
                        };
                        writer.WriteStartElement(new Worksheet());
                        writer.WriteStartElement(new Columns());
                        List<OpenXmlAttribute> itemAttribute = new List<OpenXmlAttribute>();
                        itemAttribute.Add(new OpenXmlAttribute("min", null, "1"));// Column to which custom width setting to apply
                        itemAttribute.Add(new OpenXmlAttribute("width", null, "20"));// Column width
                        itemAttribute.Add(new OpenXmlAttribute("customWidth", null, "1"));
                        itemAttribute.Add(new OpenXmlAttribute("max", null, "1"));
                        writer.WriteStartElement(new Column(), itemAttribute);
                        writer.WriteEndElement();
                        writer.WriteEndElement();
                        writer.WriteStartElement(new SheetData());

                        // The title goes in A1 with format 5. Rows 2 and 3 stay empty, and the
                        // column header row is row 4.
                        writer.WriteStartElement(new Row { RowIndex = 1 });
                        text = header;
                        WriteCell(GetColumnAddress(0) + 1, text, ref writer, 5);
                        writer.WriteEndElement();
                        // num is the next row index. The value 4 also marks that the column header
                        // row has not been written yet.
                        int num = 4;
                        double num2 = 0;
                        long num3 = 0;
                        int num4 = 0;
                        // A null enumerable throws here. The catch returns false, but the finally
                        // still saves, so the Sheet entry appended above stays in the workbook.
                        foreach (T t in enumerable)
                        {                            
                            if (token.IsCancellationRequested)
                            {
                                // Cancellation closes SheetData and the writer before returning
                                // false. The finally block then saves and closes the document.
                                writer.WriteEndElement();
                                writer.Close();
                                return result;
                            }
                            // Only the first item sees num equal to 4. Writing the header moves
                            // num to 5, so the block below writes that same item in the same pass,
                            // and later items skip this block.
                            if (num == 4)
                            {
                                writer.WriteStartElement(new Row { RowIndex = (uint)num });
                                for (int j = 0; j < count; j++)
                                {                                    
                                    text = properties[j].DisplayName.ToString();                                    
                                    // XmlConvert.DecodeName turns escaped sequences of the form
                                    // _xHHHH_ back into characters. For example,
                                    // "Unit_x0020_Price" becomes "Unit Price". The same decoding
                                    // is applied to non-null values below, before they are parsed.
                                    text = XmlConvert.DecodeName(text);
                                    WriteCell(columnLetters[j] + num, text, ref writer, 1);
                                }
                                num++;
                                writer.WriteEndElement();
                            }
                            // num is 5 or more from the first item on, so each item produces one
                            // data row.
                            if (num > 4)
                            {
                                writer.WriteStartElement(new Row { RowIndex = (uint)num });
                                for (int k = 0; k < count; k++)
                                {
                                    PropertyDescriptor propertyDescriptor = properties[k];
                                    if (properties[propertyDescriptor.Name.ToString()].GetValue(t) == null)
                                    {
                                        text = string.Empty;
                                    }
                                    else
                                    {
                                        text = properties[propertyDescriptor.Name.ToString()].GetValue(t).ToString();
                                        text = XmlConvert.DecodeName(text);
                                    }
                                    num2 = 0;
                                    // Numbers are detected as in CreateExcelDocument: double under
                                    // the current culture first, then long. The invariant text
                                    // from num2 is decoded again, which leaves plain digits and a
                                    // dot unchanged.
                                    if (double.TryParse(text, out num2) || long.TryParse(text, out num3))
                                    {
                                        text = num2.ToString(CultureInfo.InvariantCulture);
                                        text = XmlConvert.DecodeName(text);
                                        WriteNumber(columnLetters[k] + num, text, ref writer, 0);
                                    }
                                    else
                                    {
                                        WriteCell(columnLetters[k] + num, text, ref writer, 0);
                                    }
                                }                               
                                num++;
                                num4++;
                                writer.WriteEndElement();
                            }
                        }
                        // Ends SheetData so the AutoFilter can be written after it, as the
                        // worksheet schema requires.
                        writer.WriteEndElement();
                        writer.WriteStartElement(autoFilter);
                        writer.WriteEndElement();
                        writer.Close();
                        // Reached only after every item has been written and the writer closed.
                        result = true;

                    }
                    catch (Exception)
                    {                    
                      // Any failure after the file opened is swallowed and reported only as false.
                      result = false;
                    }
                    finally
                    {
                      // Runs on success, failure and cancellation alike, so whatever was added to
                      // the workbook, including the new Sheet entry, is saved. An exception thrown
                      // here is caught by the outer catch.
                      d.WorkbookPart.Workbook.Save();
                      d.Close();
                    }
                }

            }
            catch (Exception)
            {
                // Catches failures to open the file, for example a missing excelFileName, and
                // anything thrown by the finally block.
                result = false;
            }
            return result;
        }
        /// <summary>
        /// Builds the stylesheet whose cell format order defines the style numbers the writers pass
        /// in. 0 is plain, 1 the column header, 2 the rowColor fill, 5 the title, and 7, 8, 11 and
        /// 12 form the statistics box. Fonts, fills, borders and formats are referenced only by
        /// position, so inserting or reordering an Append call shifts every index after it.
        /// headerColor and rowColor are read here.
        /// </summary>
        public Stylesheet CreateStylesheet()
        {
            // Declares the prefixes named by ResourceManager.mx and ResourceManager.x14ac and
            // lists the latter as ignorable. Markup compatibility requires every ignorable prefix
            // to be declared on the element.
            Stylesheet result = new Stylesheet
            {
                MCAttributes = new MarkupCompatibilityAttributes
                {
                    Ignorable = ResourceManager.x14ac
                }
            };
            result.AddNamespaceDeclaration(ResourceManager.mx, ResourceManager.fmturiMx);
            result.AddNamespaceDeclaration(ResourceManager.x14ac, ResourceManager.fmturiX14ac);
            Fonts fonts = new Fonts
            {
                Count = 1,
                KnownFonts = true
            };
            // Font 0, the default, is assembled from the parts appended further down: 11 point,
            // theme colour 1, ResourceManager.schemeMinor name, family 2 and the minor scheme.
            Font font = new Font();
            FontSize fontSize = new FontSize
            {
                Val = 11.0
            };
            Color color = new Color
            {
                Theme = 1u
            };
            FontName fontName = new FontName
            {
                Val = ResourceManager.schemeMinor
            };
            FontFamilyNumbering fontFamilyNumbering = new FontFamilyNumbering
            {
                Val = 2
            };
            FontScheme fontScheme = new FontScheme
            {
                Val = FontSchemeValues.Minor
            };

            // Font 1, bold in theme colour 1. Format 1, the column header, uses it.
            Font font2 = new Font(new Bold(), new Color
            {
                Theme = 1u
            },
            new FontName
            {
                Val = ResourceManager.schemeMinor
            }, new FontFamilyNumbering
            {
                Val = 2
            });
            // Font 2, bold and underlined with its colour from ResourceManager.N1F497D. Formats 3,
            // 7 and 12 use it.
            Font font3 = new Font(new Bold(),
            new Underline(),
            new Color
            {
                Rgb = ResourceManager.N1F497D
            }, new FontName
            {
                Val = ResourceManager.schemeMinor
            }, new FontFamilyNumbering
            {
                Val = 2
            });
            // Font 3, bold with its colour from ResourceManager.N000000. Format 4 uses it.
            Font font4 = new Font(new Bold(), new Color
            {
                Rgb = ResourceManager.N000000
            }, new FontName
            {
                Val = ResourceManager.schemeMinor
            }, new FontFamilyNumbering
            {
                Val = 2
            });
            // Font 4, bold 16 point. Format 5, the title in both export methods, uses it.
            Font font5 = new Font(new Bold(),
            new FontName
            {
                Val = ResourceManager.schemeMinor
            },
            new FontFamilyNumbering
            {
                Val = 2
            },
            new FontSize
            {
                Val = 16.0
            });
            // Font 5, 20 point, not bold.
            Font font6 = new Font(new FontName
            {
                Val = ResourceManager.schemeMinor
            },
            new FontFamilyNumbering
            {
                Val = 2
            },
            new FontSize
            {
                Val = 20.0
            });
            // Font 6, 15 point. Format 6 uses it.
            Font font7 = new Font(new FontName
            {
                Val = ResourceManager.schemeMinor
            },
            new FontFamilyNumbering
            {
                Val = 2
            },
            new FontSize
            {
                Val = 15.0
            });
            // Font 7, bold with its colour from ResourceManager.N3F3F3F. Format 9 uses it.
            Font font8 = new Font(new Bold(), new Color
            {
                Rgb = ResourceManager.N3F3F3F
            }, new FontName
            {
                Val = ResourceManager.schemeMinor
            }, new FontFamilyNumbering
            {
                Val = 2
            });
            // Font 8, bold with its colour from ResourceManager.N515151. Format 13 uses it.
            Font font9 = new Font(new Bold(), new Color
            {
                Rgb = ResourceManager.N515151
            }, new FontName
            {
                Val = ResourceManager.schemeMinor
            }, new FontFamilyNumbering
            {
                Val = 2
            });
            font.Append(fontSize);
            font.Append(color);
            font.Append(fontName);
            font.Append(fontFamilyNumbering);
            font.Append(fontScheme);
            // Append order fixes the font indices: font is 0, font2 is 1, and so on to font9 at 8.
            // The FontId values in the cell formats refer to these positions.
            fonts.Append(font);
            fonts.Append(font2);
            fonts.Append(font3);
            fonts.Append(font4);
            fonts.Append(font5);
            fonts.Append(font6);
            fonts.Append(font7);
            fonts.Append(font8);
            fonts.Append(font9);
            Fills fills = new Fills
            {
                Count = 5u
            };
            // Excel reserves fill slots 0 and 1 for the None and Gray125 patterns. These two come
            // first, so the coloured fills start at index 2.
            Fill fill = new Fill();
            PatternFill patternFill = new PatternFill
            {
                PatternType = PatternValues.None
            };

            fill.Append(patternFill);

            Fill fill2 = new Fill();
            PatternFill patternFill2 = new PatternFill
            {
                PatternType = PatternValues.Gray125
            };
            
            fill2.Append(patternFill2);
            // Fill 2 is a solid fill coloured from headerColor. Format 1 uses it.
            Fill fill3 = new Fill();
            PatternFill patternFill3 = new PatternFill
            {
                PatternType = PatternValues.Solid
            };
            ForegroundColor foregroundColor = new ForegroundColor();
            // headerColor is compared with each Resources colour constant in turn, and the first
            // match wins. Null selects ResourceManager.NFF1B71, the same value as the PINK1
            // branch. A non-null key with no match selects ResourceManager.N494949.
            if (headerColor != null)
            {
                if (headerColor == Resources.CYAN)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N4DD0E1
                    };
                }
                else if (headerColor == Resources.ORANGE)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFFD485
                    };
                }
                else if (headerColor == Resources.VIOLET)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N9575CD
                    };
                }
                else if (headerColor == Resources.LIGHTBLUE)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N3BABFF
                    };
                }
                else if (headerColor == Resources.RED)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NEF5350
                    };
                }
                else if (headerColor == Resources.YELLOW)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFFFF59
                    };
                }
                else if (headerColor == Resources.GREEN)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N66BB6A
                    };
                }
                else if (headerColor == Resources.BLUE)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N64B5F6
                    };
                }
                else if (headerColor == Resources.PURPLE)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N7E57C2
                    };
                }
                else if (headerColor == Resources.PINK)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NF06292
                    };
                }
                else if (headerColor == Resources.ORANGEACCENT1)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFABC06
                    };
                }
                else if (headerColor == Resources.ORANGEACCENT2)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFD9900
                    };
                }
                else if (headerColor == Resources.DARKGOLDENROD)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NDD8F6C
                    };
                }
                else if (headerColor == Resources.ORCHID1)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NEF76CC
                    };
                }
                else if (headerColor == Resources.ORCHID)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NF076CC
                    };
                }
                else if (headerColor == Resources.ORCHID2)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFF1DDC
                    };
                }
                else if (headerColor == Resources.PALEGREEN)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N99EA87
                    };
                }
                else if (headerColor == Resources.PALEGREEN1)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N9999D0
                    };
                }
                else if (headerColor == Resources.PALEGREEN2)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N99FF99
                    };
                }
                else if (headerColor == Resources.GRAY1)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NCCC0DA
                    };
                }
                else if (headerColor == Resources.GRAY2)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N808080
                    };
                }
                else if (headerColor == Resources.RED1)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NDE1212
                    };
                }
                else if (headerColor == Resources.VIOLET1)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N7030A0
                    };
                }
                else if (headerColor == Resources.TEAL)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N006699
                    };
                }
                else if (headerColor == Resources.BLUE3)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N0000CC
                    };
                }
                else if (headerColor == Resources.BLUE4)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N03A9F4
                    };
                }
                else if (headerColor == Resources.BLUE5)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N3498DB
                    };
                }
                else if (headerColor == Resources.GREEN5)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N334526
                    };
                }
                else if (headerColor == Resources.GREEN4)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N77E3B5
                    };
                }
                else if (headerColor == Resources.GREEN6)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N006600
                    };
                }
                else if (headerColor == Resources.GREEN7)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N008080
                    };
                }
                else if (headerColor == Resources.GREEN8)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N1ABC9E
                    };
                }
                else if (headerColor == Resources.GREEN9)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NB7171D
                    };
                }
                else if (headerColor == Resources.GREEN10)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N3FA3A4
                    };
                }
                else if (headerColor == Resources.BROWN)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N8C6A58
                    };
                }
                else if (headerColor == Resources.BROWN1)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N663300
                    };
                }
                else if (headerColor == Resources.PINK1)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFF1B71
                    };
                }
                else if (headerColor == Resources.PINK2)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N9B25AE
                    };
                }
                else if (headerColor == Resources.COLOR39)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB39
                    };
                }
                else if (headerColor == Resources.COLOR40)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB40
                    };
                }
                else if (headerColor == Resources.COLOR41)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB41
                    };
                }
                else if (headerColor == Resources.COLOR42)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB42
                    };
                }
                else if (headerColor == Resources.COLOR43)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB43
                    };
                }
                else if (headerColor == Resources.COLOR44)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB44
                    };
                }
                else if (headerColor == Resources.COLOR45)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB45
                    };
                }
                else if (headerColor == Resources.COLOR46)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB46
                    };
                }
                else if (headerColor == Resources.COLOR47)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB47
                    };
                }
                else if (headerColor == Resources.COLOR48)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N000000
                    };
                }
                else if (headerColor == Resources.COLOR49)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N929492
                    };
                }
                else if (headerColor == Resources.COLOR50)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB50
                    };
                }
                else if (headerColor == Resources.COLOR51)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB51
                    };
                }
                else if (headerColor == Resources.COLOR52)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB52
                    };
                }
                else if (headerColor == Resources.COLOR53)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB53
                    };
                }
                else if (headerColor == Resources.COLOR54)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB54
                    };
                }
                else if (headerColor == Resources.COLOR55)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB55
                    };
                }
                else if (headerColor == Resources.COLOR56)
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB56
                    };
                }
                else
                {
                    foregroundColor = new ForegroundColor
                    {
                        Rgb = ResourceManager.N494949
                    };
                }
            }
            else
            {
                foregroundColor = new ForegroundColor
                {
                    Rgb = ResourceManager.NFF1B71
                };
            }
            
            // With a Solid pattern, the foreground colour is what fills the cell. The background
            // entry is still written, here as palette index 64.
            BackgroundColor backgroundColor = new BackgroundColor
            {
                Indexed = 64u
            };

            patternFill3.Append(foregroundColor);
            patternFill3.Append(backgroundColor);

            fill3.Append(patternFill3);
            // Fill 3 is a solid fill coloured from rowColor. Formats 2, 8 and 11 use it.
            Fill fill4 = new Fill();
            PatternFill patternFill5 = new PatternFill
            {
                PatternType = PatternValues.Solid
            };
            ForegroundColor foregroundColor2 = new ForegroundColor();
            // This chain mirrors the headerColor chain entry for entry. A colour key added to one
            // should be added to the other, so both fields map the same key to the same value.
            if (rowColor != null)
            {
                if (rowColor == Resources.CYAN)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N4DD0E1
                    };
                }
                else if (rowColor == Resources.ORANGE)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFFD485
                    };
                }
                else if (rowColor == Resources.VIOLET)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N9575CD
                    };
                }
                else if (rowColor == Resources.LIGHTBLUE)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N3BABFF
                    };
                }
                else if (rowColor == Resources.RED)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NEF5350
                    };
                }
                else if (rowColor == Resources.YELLOW)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFFFF59
                    };
                }
                else if (rowColor == Resources.GREEN)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N66BB6A
                    };
                }
                else if (rowColor == Resources.BLUE)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N64B5F6
                    };
                }
                else if (rowColor == Resources.PURPLE)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N7E57C2
                    };
                }
                else if (rowColor == Resources.PINK)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NF06292
                    };
                }
                else if (rowColor == Resources.ORANGEACCENT1)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFABC06
                    };
                }
                else if (rowColor == Resources.ORANGEACCENT2)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFD9900
                    };
                }
                else if (rowColor == Resources.DARKGOLDENROD)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NDD8F6C
                    };
                }
                else if (rowColor == Resources.ORCHID1)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NEF76CC
                    };
                }
                else if (rowColor == Resources.ORCHID)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NF076CC
                    };
                }
                else if (rowColor == Resources.ORCHID2)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFF1DDC
                    };
                }
                else if (rowColor == Resources.PALEGREEN)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N99EA87
                    };
                }
                else if (rowColor == Resources.PALEGREEN1)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N9999D0
                    };
                }
                else if (rowColor == Resources.PALEGREEN2)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N99FF99
                    };
                }
                else if (rowColor == Resources.GRAY1)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NCCC0DA
                    };
                }
                else if (rowColor == Resources.GRAY2)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N808080
                    };
                }
                else if (rowColor == Resources.RED1)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NDE1212
                    };
                }
                else if (rowColor == Resources.VIOLET1)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N7030A0
                    };
                }
                else if (rowColor == Resources.TEAL)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N006699
                    };
                }
                else if (rowColor == Resources.BLUE3)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N0000CC
                    };
                }
                else if (rowColor == Resources.BLUE4)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N03A9F4
                    };
                }
                else if (rowColor == Resources.BLUE5)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N3498DB
                    };
                }
                else if (rowColor == Resources.GREEN5)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N334526
                    };
                }
                else if (rowColor == Resources.GREEN4)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N77E3B5
                    };
                }
                else if (rowColor == Resources.GREEN6)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N006600
                    };
                }
                else if (rowColor == Resources.GREEN7)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N008080
                    };
                }
                else if (rowColor == Resources.GREEN8)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N1ABC9E
                    };
                }
                else if (rowColor == Resources.GREEN9)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NB7171D
                    };
                }
                else if (rowColor == Resources.GREEN10)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N3FA3A4
                    };
                }
                else if (rowColor == Resources.BROWN)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N8C6A58
                    };
                }
                else if (rowColor == Resources.BROWN1)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N663300
                    };
                }
                else if (rowColor == Resources.PINK1)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.NFF1B71
                    };
                }
                else if (rowColor == Resources.PINK2)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N9B25AE
                    };
                }
                else if (rowColor == Resources.COLOR39)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB39
                    };
                }
                else if (rowColor == Resources.COLOR40)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB40
                    };
                }
                else if (rowColor == Resources.COLOR41)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB41
                    };
                }
                else if (rowColor == Resources.COLOR42)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB42
                    };
                }
                else if (rowColor == Resources.COLOR43)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB43
                    };
                }
                else if (rowColor == Resources.COLOR44)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB44
                    };
                }
                else if (rowColor == Resources.COLOR45)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB45
                    };
                }
                else if (rowColor == Resources.COLOR46)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB46
                    };
                }
                else if (rowColor == Resources.COLOR47)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB47
                    };
                }
                else if (rowColor == Resources.COLOR48)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N000000
                    };
                }
                else if (rowColor == Resources.COLOR49)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N929492
                    };
                }
                else if (rowColor == Resources.COLOR50)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB50
                    };
                }
                else if (rowColor == Resources.COLOR51)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB51
                    };
                }
                else if (rowColor == Resources.COLOR52)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB52
                    };
                }
                else if (rowColor == Resources.COLOR53)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB53
                    };
                }
                else if (rowColor == Resources.COLOR54)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB54
                    };
                }
                else if (rowColor == Resources.COLOR55)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB55
                    };
                }
                else if (rowColor == Resources.COLOR56)
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.RGB56
                    };
                }
                else
                {
                    foregroundColor2 = new ForegroundColor
                    {
                        Rgb = ResourceManager.N494949
                    };
                }
            }
            else
            {
                foregroundColor2 = new ForegroundColor
                {
                    Rgb = ResourceManager.NFF1B71
                };
            }           
            // Unlike fill 2, this background uses ResourceManager.N929492 instead of palette index
            // 64.
            BackgroundColor backgroundColor2 = new BackgroundColor
            {
                Rgb = ResourceManager.N929492
            };
            patternFill5.Append(foregroundColor2);
            patternFill5.Append(backgroundColor2);

            fill4.Append(patternFill5);
            // Fill 4 is a solid fill with a fixed colour from ResourceManager.NEBEFEB that neither
            // colour field affects.
            Fill fill5 = new Fill();
            PatternFill patternFill6 = new PatternFill
            {
                PatternType = PatternValues.Solid
            };
            ForegroundColor foregroundColor3 = new ForegroundColor
            {
                Rgb = ResourceManager.NEBEFEB
            };
            BackgroundColor backgroundColor3 = new BackgroundColor
            {
                Indexed = 64u
            };
            patternFill6.Append(foregroundColor3);
            patternFill6.Append(backgroundColor3);

            fill5.Append(patternFill6);
            // Fill indices follow this order: 0 none, 1 gray125, 2 headerColor, 3 rowColor, 4 the
            // fixed colour.
            fills.Append(fill);
            fills.Append(fill2);
            fills.Append(fill3);
            fills.Append(fill4);
            fills.Append(fill5);
            Borders borders = new Borders
            {
                Count = 1u
            };
            // A border with thin lines on all four sides. It is appended second, so it is border
            // 1, which format 1 uses.
            Border border = new Border(new LeftBorder
            {
                Style = BorderStyleValues.Thin
            },
            new RightBorder
            {
                Style = BorderStyleValues.Thin
            },
            new TopBorder
            {
                Style = BorderStyleValues.Thin
            },
            new BottomBorder
            {
                Style = BorderStyleValues.Thin
            });
            // Assembled below with thin left, right, top and bottom lines and an empty diagonal.
            // It is appended first, so it is border 0.
            Border border2 = new Border();
            LeftBorder leftBorder = new LeftBorder
            {
                Style= BorderStyleValues.Thin 
            };
            RightBorder rightBorder = new RightBorder
            {
                Style = BorderStyleValues.Thin
            };
            TopBorder topBorder = new TopBorder
            {
                Style = BorderStyleValues.Thin
            };
            BottomBorder bottomBorder = new BottomBorder
            {
                Style = BorderStyleValues.Thin
            };
            DiagonalBorder diagonalBorder = new DiagonalBorder();
            // Border 2: thick left and thin right. Format 8 uses it for the left statistics
            // column.
            Border border3 = new Border(new LeftBorder
            {
                Style = BorderStyleValues.Thick
            },
            new RightBorder
            {
                Style = BorderStyleValues.Thin
            });
            // Border 3: a thin right line only. Format 12 uses it for the right statistics column.
            Border border4 = new Border(new RightBorder
            {
                Style = BorderStyleValues.Thin
            });
            // Border 4: thick left, thin right and thin bottom. Format 11 uses it in the last
            // statistics row.
            Border border5 = new Border(new LeftBorder
            {
                Style = BorderStyleValues.Thick
            },
            new RightBorder
            {
                Style = BorderStyleValues.Thin
            },
            new BottomBorder
            {
                Style = BorderStyleValues.Thin
            });
            // Border 5: thin right and thin bottom. Formats 7 and 10 use it.
            Border border6 = new Border(new RightBorder
            {
                Style = BorderStyleValues.Thin
            },
            new BottomBorder
            {
                Style = BorderStyleValues.Thin
            });
            // The sides are appended in the order the border schema expects: left, right, top,
            // bottom, then diagonal.
            border2.Append(leftBorder);
            border2.Append(rightBorder);
            border2.Append(topBorder);
            border2.Append(bottomBorder);
            border2.Append(diagonalBorder);
            // Border indices follow this order: border2 is 0, border is 1, and border3 to border6
            // are 2 to 5.
            borders.Append(border2);
            borders.Append(border);
            borders.Append(border3);
            borders.Append(border4);
            borders.Append(border5);
            borders.Append(border6);
            // A single master format. Each cell format below points at it with FormatId 0, and so
            // does the Normal cell style.
            CellStyleFormats cellStyleFormats = new CellStyleFormats
            {
                Count = 1u
            };
            CellFormat cellFormat = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 0u,
                FillId = 0u,
                BorderId = 0u
                
            };
            cellStyleFormats.Append(cellFormat);
            CellFormats cellFormats = new CellFormats
            {
                Count = 4u
            };
            // Format 0 uses font 0, fill 0 and border 0. Plain data cells and summary values use
            // it.
            CellFormat cellFormat2 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 0u,
                FillId = 0u,
                BorderId = 0u,
                FormatId = 0u
            };
            // Format 1 is the column header: bold font 1, headerColor fill 2 and thin border 1 on
            // all sides, with fill and border applied.
            CellFormat cellFormat3 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 1u,
                FillId = 2u,
                BorderId = 1u,
                FormatId = 0u,
                ApplyFill = true,
                ApplyBorder = true
            };
            // Format 2 has the rowColor fill 3 on the default font. Summary keys use it.
            CellFormat cellFormat4 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 0u,
                FillId = 3u,
                BorderId = 0u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 3 is the bold underlined font 2 with no FillId set.
            CellFormat cellFormat5 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 2u,
                BorderId = 0u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 4 uses the bold font 3.
            CellFormat cellFormat6 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 3u,
                BorderId = 0u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 5 is the bold 16-point font 4. Both methods write their title cell with it.
            CellFormat cellFormat7 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 4u,
                BorderId = 0u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 6 uses the 15-point font 6.
            CellFormat cellFormat8 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 6u,
                BorderId = 0u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 7 is font 2 with border 5 (thin right and bottom). It is the value cell of
            // the last statistics row.
            CellFormat cellFormat9 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 2u,
                BorderId = 5u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 8 is the rowColor fill with border 2 (thick left, thin right). It is the key
            // cell of the inner statistics rows.
            CellFormat cellFormat10 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 0u,
                FillId = 3u,
                BorderId = 2u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 9 uses font 7 with fill 0.
            CellFormat cellFormat11 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 7u,
                FillId = 0u,
                BorderId = 0u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 10 is the default font with border 5.
            CellFormat cellFormat12 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 0u,
                BorderId = 5u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 11 is the rowColor fill with border 4 (thick left, thin right and bottom). It
            // is the key cell of the last statistics row.
            CellFormat cellFormat13 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 0u,
                FillId = 3u,
                BorderId = 4u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 12 is font 2 with border 3 (thin right). It is the value cell of the inner
            // statistics rows.
            CellFormat cellFormat14 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 2u,
                FillId = 0u,
                BorderId = 3u,
                FormatId = 0u,
                ApplyFill = true
            };
            // Format 13 uses font 8 and applies the font.
            CellFormat cellFormat15 = new CellFormat
            {
                NumberFormatId = 0u,
                FontId = 8u,
                FillId = 0u,
                BorderId = 0u,
                FormatId = 0u,
                ApplyFont = true
            };
            // Append order gives the style index passed to WriteCell and WriteNumber, from
            // cellFormat2 at 0 to cellFormat15 at 13.
            cellFormats.Append(cellFormat2);
            cellFormats.Append(cellFormat3);
            cellFormats.Append(cellFormat4);
            cellFormats.Append(cellFormat5);
            cellFormats.Append(cellFormat6);
            cellFormats.Append(cellFormat7);
            cellFormats.Append(cellFormat8);
            cellFormats.Append(cellFormat9);
            cellFormats.Append(cellFormat10);
            cellFormats.Append(cellFormat11);
            cellFormats.Append(cellFormat12);
            cellFormats.Append(cellFormat13);
            cellFormats.Append(cellFormat14);
            cellFormats.Append(cellFormat15);
            CellStyles cellStyles = new CellStyles
            {
                Count = 1u
            };
            // The built-in Normal style, pointing at master format 0.
            CellStyle item = new CellStyle
            {
                Name = "Normal",
                FormatId = 0u,
                BuiltinId = 0u
            };
            cellStyles.Append(item);
            DifferentialFormats differentialFormats = new DifferentialFormats
            {
                Count = 0u
            };
            // No custom table styles are defined. Only the default table and pivot style names
            // from ResourceManager are set.
            TableStyles tableStyles = new TableStyles
            {
                Count = 0u,
                DefaultTableStyle = ResourceManager.mediumStyleLight,
                DefaultPivotStyle = ResourceManager.pivotStyleMedium
            };
            // One empty extension whose Uri comes from ResourceManager.fmtriId2.
            StylesheetExtensionList extensionList = new StylesheetExtensionList();
            StylesheetExtension stylesheetExtension = new StylesheetExtension
            {
                Uri = ResourceManager.fmtriId2
            };
            extensionList.Append(stylesheetExtension);
            // Children are appended in the order the stylesheet schema requires: fonts, fills,
            // borders, cellStyleXfs, cellXfs, cellStyles, dxfs, tableStyles, extLst. No numFmts
            // element is written, and every format uses built-in number format 0.
            result.Append(fonts);
            result.Append(fills);
            result.Append(borders);
            result.Append(cellStyleFormats);
            result.Append(cellFormats);
            result.Append(cellStyles);
            result.Append(differentialFormats);
            result.Append(tableStyles);
            result.Append(extensionList);
            return result;
        }

        /// <summary>
        /// Maps a zero-based column index to letters: 0 gives A and 25 gives Z. From 26 on, the
        /// first letter is num/26 counted from A minus one and the second is num%26 counted from A,
        /// and Resources.NUMBERFORMAT_4 joins the two. For example, 27 gives A and B, 51 gives A
        /// and Z, and 52 gives B and A. Any exception is logged and the empty string returned.
        /// </summary>
        private string GetColumnAddress(int num)
        {
            string text = "";
            try
            {
                if (num < 26)
                {
                    char c = (char)('A' + num);
                    return c.ToString();
                }
                char c2 = (char)('A' + num / 26 - 1);
                char c3 = (char)('A' + num % 26);
                text = string.Format(Resources.NUMBERFORMAT_4, c2, c3);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.XLSXEXPORTER_GETCOLUMNADDRESS, Resources.CATEGORYXLSXEXPORTER, new string[]
                {
                    ex.Message
                });
            }
            return text;
        }

        /// <summary>
        /// Writes one complete cell through the streaming writer, so the caller must have a Row
        /// open. The text goes into the cell's own CellValue with data type String, so no shared
        /// string table is involved. style is a position in CreateStylesheet's cell format list.
        /// </summary>
        private static void WriteCell(string reference, string value, ref OpenXmlWriter writer, int style)
        {
            OpenXmlWriter openXmlWriter = writer;
            Cell element = new Cell
            {
                CellValue = new CellValue(value),
                CellReference = reference,
                DataType = CellValues.String,
                StyleIndex = (uint)style
            };
           
            openXmlWriter.WriteElement(element);
            new Cell();
        }

        /// <summary>
        /// value must already be numeric text in invariant form, as the callers produce with
        /// ToString(CultureInfo.InvariantCulture). It is stored with data type Number under the
        /// given cell format.
        /// </summary>
        private static void WriteNumber(string reference, string value, ref OpenXmlWriter writer, int style)
        {
            OpenXmlWriter openXmlWriter =writer;
           Cell element = new Cell
            {
                CellValue = new CellValue(value),
                CellReference = reference,
                DataType = CellValues.Number,
                StyleIndex = (uint)style
            };
            
            openXmlWriter.WriteElement(element);
        }

        /// <summary>
        /// Writes the text with data type Date. SpreadsheetML expects such cells to hold ISO 8601
        /// date text.
        /// </summary>
        private static void WriteDate(string reference, string value, ref OpenXmlWriter writer, int style)
        {
            OpenXmlWriter openXmlWriter =writer;
            Cell element = new Cell
            {
                CellValue = new CellValue(value),
                CellReference = reference,
                DataType = CellValues.Date,
                StyleIndex = (uint)style
            };
               
            openXmlWriter.WriteElement(element);
        }

        /// <summary>
        /// Writes the text with data type Boolean. SpreadsheetML boolean cells hold 0 or 1.
        /// </summary>
        private static void WriteBoolean(string reference, string value, ref OpenXmlWriter writer, int style)
        {
            OpenXmlWriter openXmlWriter =writer;
            Cell element = new Cell
            {
                CellValue = new CellValue(value),
                CellReference = reference,
                DataType = CellValues.Boolean,
                StyleIndex = (uint)style
            };
           
            openXmlWriter.WriteElement(element);
        }
    }
}
