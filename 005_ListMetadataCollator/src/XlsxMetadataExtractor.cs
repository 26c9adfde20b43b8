/*
 * Builds .xlsx workbooks with the Open XML SDK, streaming rows through OpenXmlWriter instead of
 * building worksheet objects in memory. CreateExcelDocument is self-contained: from one
 * IEnumerable<T> it writes a title, a header of T's property names and one row per item. The
 * consolidated path keeps a package open across calls: CreateDocument (or
 * CreateConsolidatedMetadataFileForLibrary), then CreateNewWorkSheetPartForLibrary per sheet,
 * WriteColumnsInSheet for the header, WriteRowsInSheet for data, and finally
 * CloseWriter/CloseDocument or Dispose. That path shares _workBookPart, _writer, rowIndex, sheetId
 * and the per-list writer map, and both row writers serialize on _syncObject. CreateExcelDocument
 * and WriteIntoAnotherSheet move to a new sheet, named after the base name plus the new sheet id,
 * once the row number passes rowsPerIndex; every cell's StyleIndex points into the stylesheet
 * CreateStylesheet builds.
 */
using System;
using System.Collections;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Pelvera.DocKIT.Core.Logging;
namespace ListMetadataCollator
{
    /// <summary>
    /// Provides method to export metadata information from Sharepoint to an Excel file.
    /// </summary>
    internal class XlsxMetadataExtractor : IDisposable
    {
        #region Fields and Properties
        /// <summary>
        /// Instance of SpreadsheetDocument which
        /// could contain one or more sheets.
        /// </summary>
        private SpreadsheetDocument _newDocument;
        /// <summary>
        /// Instance of WorkBookpart that manages a collection of WorksheetParts.
        /// </summary>
        internal WorkbookPart _workBookPart;
        /// <summary>
        /// Instance of OpenXmlWriter that writes OpenXml elements to a stream using an XmlWriter, but in an expedited manner.
        /// </summary>
        internal OpenXmlWriter _writer;
        /// <summary>
        /// Maps a list id to the OpenXmlWriter of that list's sheet, so the ListId overload of
        /// WriteRowsInSheet can find it. Within this class, entries come only from the two-argument
        /// CreateNewWorkSheetPartForLibrary. TryAdd keeps the first writer when an id repeats.
        /// </summary>
        internal ConcurrentDictionary<Guid, OpenXmlWriter> _openxmlWriterCollection = new ConcurrentDictionary<Guid, OpenXmlWriter>();
        /// <summary>
        /// Next row number on the consolidated path. WriteColumnsInSheet and the ListId overload of
        /// WriteRowsInSheet write at it and then advance it. Adding a further sheet resets it to 3,
        /// so rows 1 and 2 of those sheets stay empty.
        /// </summary>
        internal uint rowIndex = 3;
        /// <summary>
        /// Sheet id for the next Sheet entry. It starts at 1 and is incremented before each later
        /// sheet, so ids run 1, 2, 3 within a workbook, and rollover sheet names use it as a
        /// suffix. CreateExcelDocument also increments this field, so its value carries over
        /// between calls on one instance.
        /// </summary>
        internal uint sheetId = 1;
        /// <summary>
        /// Row where the current consolidated sheet's table begins; WriteIntoAnotherSheet sets it
        /// back to 3 when it opens a rollover sheet.
        /// </summary>
        internal uint startIndex = 3;
        /// <summary>
        /// Row-number threshold for rollover: a row number above 1048576 makes the writers move on
        /// to a new sheet.
        /// </summary>
        internal const Int64 rowsPerIndex = 1048576;
        internal string _fileName = "";
        /// <summary>
        /// Public lock taken by WriteIntoAnotherSheet, so only one thread at a time closes a sheet
        /// and opens the next.
        /// </summary>
        public object sheetRolloverLock = new object();
        #endregion
        /// <summary>
        /// Guards the row loops of both WriteRowsInSheet overloads. An OpenXmlWriter must receive a
        /// row's start tag, its cells and its end tag in sequence, with no other row in between.
        /// </summary>
        private object _syncObject = new object();
        /// <summary>
        /// Color key for the data-row fill, fill 3, which CreateStylesheet looks up in its color
        /// table. A null key keeps the ebf1f7 default.
        /// </summary>
        private string rowColor = string.Empty;
        /// <summary>
        /// Color key for the header fill, fill 2, looked up the same way; a null or unmatched key
        /// gives F25C77.
        /// </summary>
        private string headerColor = string.Empty;
        #region Public Constructors and Method
        /// <summary>
        /// Creates an extractor that writes to the given file.
        /// </summary>
        /// <param name="fileName"></param>
        private XlsxMetadataExtractor(string fileName)
        {
            // Only stores the path; nothing exists on disk until CreateDocument or
            // CreateExcelDocument creates the package.
            _fileName = fileName;
        }

        /// <summary>
        /// Leaves _fileName at its field initializer. The field is internal, so code in the same
        /// assembly sets the path before CreateDocument or CreateExcelDocument uses it.
        /// </summary>
        public XlsxMetadataExtractor()
        {
            
        }

        /// <summary>
        /// Creates a SpreadsheetDocument. 
        /// </summary>
        internal void CreateDocument()
        {
            // The third argument turns on auto-save, so parts changed in memory are written back
            // when the package closes. Create makes a new package at the path, replacing any file
            // already there.
            _newDocument = SpreadsheetDocument.Create(_fileName, SpreadsheetDocumentType.Workbook, true);
            // The workbook part and its empty Workbook root are kept in _workBookPart. Both
            // CreateNewWorkSheetPartForLibrary overloads do nothing while that field is null, so
            // this must run first.
            _workBookPart = _newDocument.AddWorkbookPart();
            _workBookPart.Workbook = new Workbook();
        }

        /// <summary>
        /// Creates a new Excel document using given enumerable and exports it to given file.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="worksheetName">Name of the Sheet</param>
        /// <param name="enumerable">Collection of objects</param>
        public void CreateExcelDocument<T>(string worksheetName, IEnumerable<T> enumerable)
        {
			// The outer try also covers SpreadsheetDocument.Create and the name check. Failures
			// inside the using block are logged twice, once by each catch, under the same code,
			// and then rethrown to the caller.
			try
            {
                try
                {
                    // Worksheet names of 30 characters or more are replaced by a fixed name;
                    // shorter ones pass unchanged. A null name makes Length throw; that is logged
                    // here, and the export goes on with the null name.
                    if (worksheetName.Length >= 30)
                    {
                        worksheetName = "MetadataInfo";
                    }
                }
                catch(Exception ex)
                {
                    // Only the name check is covered by this catch, so the export continues after
                    // the log entry.
                    LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "EXPXL181", ex.Message);
                }
                //Create and open the Excel document provided in filename
                using (SpreadsheetDocument document = SpreadsheetDocument.Create(_fileName, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook))
                {
                    //Using type descriptor get all the properties
                    PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(typeof(T));
                    // Columns follow the order TypeDescriptor.GetProperties returns for T. The
                    // header shows each property's DisplayName, and each data row reads the same
                    // properties from the item.
                    try
                    {
                        WorkbookPart workbookPart = document.AddWorkbookPart();
                        workbookPart.Workbook = new Workbook();
                        //Add WorkSheetPart
                        WorksheetPart worksheetPart = workbookPart.AddNewPart<WorksheetPart>();
                        //append a new worksheet (which contains rows) to the sheets collection of the workbook
                        Sheets sheets = document.WorkbookPart.Workbook.AppendChild(new Sheets());
                        // The first sheet takes the current sheetId field and the possibly
                        // shortened worksheetName. Rollover sheets later go into this same Sheets
                        // element.
                        Sheet sheet = new Sheet()
                        {
                            Id = document.WorkbookPart.GetIdOfPart(worksheetPart),
                            SheetId = sheetId,
                            Name = worksheetName
                        };
                        sheets.Append(sheet);

                        // The stylesheet is added before any cell is written. Cells refer to its
                        // formats only by index: 5 for the title, 1 for header cells and 0 for
                        // data cells.
                        WorkbookStylesPart stylesPart = workbookPart.AddNewPart<WorkbookStylesPart>();
                        stylesPart.Stylesheet = CreateStylesheet();
                        stylesPart.Stylesheet.Save();
                        string value = "";
                        // One column per property, so a type with three properties fills columns A
                        // to C.
                        int count = properties.Count;
                        string[] arr = new string[count];
                        //Generating the column name given a column index
                        for (int column = 0; column < count; column++)
                        {
                            // Letters are computed once per column, so arr[0] is "A" and arr[1] is
                            // "B". Each cell reference is the letter followed by the row number.
                            string columnName = GetExcelColumnName(column);
                            arr[column] = columnName;
                        }
                        //Create OpenXmlWriter and add attributes to the columns created in Worksheet.
                        OpenXmlWriter writer = OpenXmlWriter.Create(worksheetPart);
                        // autoFilter stays null until the first item is read. It is rebuilt for
                        // every item and written after SheetData ends, so the value from the last
                        // item on a sheet is the one stored.
                        AutoFilter autoFilter = null;
                        // Element order inside the worksheet is Worksheet, then Columns with one
                        // Column, then SheetData holding the rows. Every WriteStartElement needs a
                        // matching WriteEndElement before the parent closes.
                        writer.WriteStartElement(new Worksheet());
                        writer.WriteStartElement(new Columns());
                        List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();
                        // The single Column entry spans columns 1 to 5 and sets the bestFit and
                        // customWidth flags; columns after the fifth get no entry.
                        attributes.Add(new OpenXmlAttribute("min", null, "1"));
                        attributes.Add(new OpenXmlAttribute("max", null, "5"));
                        attributes.Add(new OpenXmlAttribute("bestFit", null, "1"));
                        attributes.Add(new OpenXmlAttribute("customWidth", null, "1"));
                        writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Column(), attributes);
                        // The first WriteEndElement closes Column and the second closes Columns,
                        // leaving Worksheet open for SheetData.
                        writer.WriteEndElement();
                        writer.WriteEndElement();
                        writer.WriteStartElement(new SheetData());
                        // Row 3 of the first sheet holds the title in cell A3. Style 5 maps to the
                        // bold 16-point font in CreateStylesheet, and rows 1 and 2 stay empty.
                        writer.WriteStartElement(new Row() { RowIndex = 3 });
                        value = "List Metadata Info";
                        AppendTextCell(GetExcelColumnName(0) + 3, value, writer, 5);
                        writer.WriteEndElement();
                        // dblValue and intValue receive the parse results below. count1 counts the
                        // data rows written.
                        double dblValue = 0;
                        Int64 intValue = 0;
                        bool isHeader = true;
                        // newRowIdx is the row the next write goes to: on the first sheet the
                        // header lands on row 4 and item k on row 4 + k.
                        Int32 newRowIdx = 4;
                        int count1 = 0;
                        // A null enumerable, like an empty one, gives a sheet with only the title
                        // row and no filter. The header is written only when the first item
                        // arrives.
                        if (enumerable != null)
                        {
                            // This local rowIndex shadows the field. It records the header row of
                            // the current sheet and is used only for the filter range.
                            int rowIndex = newRowIdx;
                            foreach (T item in enumerable)
                            {
                                // Rollover happens when newRowIdx exceeds rowsPerIndex. The
                                // current SheetData is ended, its filter written and the writer
                                // closed before a new part is added. With "MetadataInfo" and
                                // sheetId 1, the next sheet gets id 2 and the name
                                // "MetadataInfo2".
                                if (newRowIdx > rowsPerIndex)
                                {
                                    writer.WriteEndElement();
                                    if (autoFilter != null)
                                    {
                                        writer.WriteStartElement(autoFilter);
                                        writer.WriteEndElement();
                                    }
                                    writer.Close();
                                    // Incrementing the shared field keeps sheet ids unique within
                                    // the workbook; it also stays raised after this method
                                    // returns.
                                    sheetId++;
                                    WorksheetPart worksheetPart1 = workbookPart.AddNewPart<WorksheetPart>();
                                    // The new Sheet goes into the Sheets element that already
                                    // exists, found with GetFirstChild, so the workbook keeps one
                                    // sheet list.
                                    Sheets sheets1 = document.WorkbookPart.Workbook.GetFirstChild<Sheets>();
                                    Sheet sheet1 = new Sheet()
                                    {
                                        Id = document.WorkbookPart.GetIdOfPart(worksheetPart1),
                                        SheetId = sheetId,
                                        Name = worksheetName + sheetId
                                    };
                                    sheets1.Append(sheet1);
                                    // The old writer is closed, so from here on every element goes
                                    // to the new part through this writer.
                                    writer = OpenXmlWriter.Create(worksheetPart1);
                                    writer.WriteStartElement(new Worksheet());
                                    writer.WriteStartElement(new Columns());
                                    List<OpenXmlAttribute> attributes1 = new List<OpenXmlAttribute>();
                                    attributes1.Add(new OpenXmlAttribute("min", null, "1"));
                                    attributes1.Add(new OpenXmlAttribute("max", null, "5"));
                                    attributes1.Add(new OpenXmlAttribute("bestFit", null, "1"));
                                    attributes1.Add(new OpenXmlAttribute("customWidth", null, "1"));
                                    writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Column(), attributes1);
                                    writer.WriteEndElement();
                                    writer.WriteEndElement();
                                    writer.WriteStartElement(new SheetData());
                                    // Rollover sheets have no title row: the header goes to row 3
                                    // and data starts at row 4. isHeader is set so the next step
                                    // writes the header again on the new sheet.
                                    newRowIdx = 3;
                                    rowIndex = newRowIdx;
                                    isHeader = true;
                                }
                                // The range runs from the first column letter on the header row to
                                // the last column letter on row 2000; with three properties on the
                                // first sheet this gives "A4:C2000". If T has no properties, arr
                                // is empty and First throws, which ends the export through the
                                // catch below.
                                autoFilter = new AutoFilter() { Reference = arr.First().ToString() + rowIndex +":" + arr.Last().ToString() + "2000" };
                                //Adding a row to the Writer using Writer instance we added earlier.
                                if (isHeader)
                                {
                                    // The header is written once per sheet, just before that
                                    // sheet's first data row. Style 1 gives bold text, fill 2 and
                                    // a thin border on all four sides.
                                    writer.WriteStartElement(new Row() { RowIndex = (uint)newRowIdx });
                                    //Set column style and properties.
                                    for (int col = 0; col < count; col++)
                                    {
                                        // DisplayName is the display name attribute when the
                                        // property has one, otherwise the property name.
                                        value = properties[col].DisplayName.ToString();
                                        AppendTextCell(arr[col] + newRowIdx.ToString(), value, writer, 1);
                                    }
                                    newRowIdx++;
                                    writer.WriteEndElement();
                                    isHeader = false;
                                }
                                // newRowIdx never drops below 3, so this branch runs for every
                                // item.
                                if (newRowIdx > 0)
                                {
                                    writer.WriteStartElement(new Row() { RowIndex = (uint)newRowIdx });
                                    //Set column style and properties.
                                    for (int col = 0; col < count; col++)
                                    {
                                        PropertyDescriptor prop = properties[col];
                                        // A null property value becomes an empty text cell. For a
                                        // non-null value GetValue is called again to get the text,
                                        // so the getter runs twice.
                                        if (properties[prop.Name.ToString()].GetValue(item) == null)
                                        {
                                            value = String.Empty;
                                        }
                                        else
                                        {
                                            // The text comes from the value's own ToString, so the
                                            // current culture shapes numbers and other formatted
                                            // values at this point.
                                            value = properties[prop.Name.ToString()].GetValue(item).ToString();
                                        }
                                        dblValue = 0;
                                        // A value is numeric when it parses as a double or as an
                                        // Int64 under the current culture: "12" becomes numeric
                                        // cell 12, while "abc" stays text.
                                        if (double.TryParse(value, out dblValue) || Int64.TryParse(value, out intValue))
                                        {
                                            // The number is written with the invariant culture,
                                            // so the decimal separator is always a point.
                                            value = dblValue.ToString(CultureInfo.InvariantCulture);
                                            // Numeric cells use style 0, the default format with
                                            // no fill or border.
                                            AppendNumericCell(arr[col] + newRowIdx.ToString(), value, writer, 0);
                                        }
                                        else
                                        {
                                            // Values that do not parse are written as text, as is
                                            // the empty string from a null property.
                                            AppendTextCell(arr[col] + newRowIdx.ToString(), value, writer, 0);
                                        }
                                    }
                                    // The row is closed before newRowIdx advances, so each Row
                                    // element ends before the next one starts.
                                    writer.WriteEndElement();
                                    newRowIdx++;
                                    count1 = count1 + 1;
                                }
                            }
                        }
                        // Ends SheetData of the last sheet. The filter follows only when at least
                        // one item was read.
                        writer.WriteEndElement();
                        if (autoFilter != null)
                        {
                            writer.WriteStartElement(autoFilter);
                            writer.WriteEndElement();
                        }
                        // Close flushes the buffered XML into the worksheet part; the workbook is
                        // saved next.
                        writer.Close();
                        //Save Worksheet and close document.
                        document.WorkbookPart.Workbook.Save();
                        // Saving the Workbook element stores the sheet list, and Close writes the
                        // package to _fileName. The using block disposes the same document again
                        // afterwards.
                        document.Close();
                    }
                    catch(Exception ex)
                    {
                        // Any failure is logged and passed on, so the caller can tell a partial
                        // file from a complete one.
                        LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "EXPXL295", ex.Message);
                        throw;
                    }
                }
            }
            catch(Exception ex)
            {
                // The bare throw passes the original exception on with its stack trace after
                // logging.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "EXPXL295", ex.Message);
                throw;
            }
        }

        /// <summary>
        /// Saves the workbook and closes the document. 
        /// </summary>
        internal void CloseDocument()
        {
            // Before CreateDocument has run, _newDocument is null and nothing happens. Saving the
            // Workbook element keeps the Sheets entries added by CreateNewWorkSheetPartForLibrary,
            // then Close writes the package.
            if (_newDocument != null)
            {
                // The workbook root is saved explicitly because sheets were added to it after the
                // package was created.
                _newDocument.WorkbookPart.Workbook.Save();
                _newDocument.Close();
            }
        }

        /// <summary>
        /// Flush all buffered XML to the underlying XmlWriter, and closes the OpenXmlWriter. 
        /// </summary>
        internal void CloseWriter()
        {
            // Only the writer currently in _writer is closed. The field keeps the closed writer
            // afterwards.
            if (_writer != null)
            {
                // Close flushes buffered XML into the worksheet part; Dispose then releases the
                // writer.
                _writer.Close();
                _writer.Dispose();
            }
        }

        /// <summary>
        /// Creates WorkSheetPart for Consolidated exports.
        /// </summary>
        /// <param name="LibraryName"></param>
        /// <param name="fields"></param>
        internal void CreateConsolidatedMetadataFileForLibrary(string LibraryName, List<string> fields)
        {
            // Sets up the document only when no file exists at _fileName. It creates the package,
            // adds the library's sheet through the one-argument overload and writes the header at
            // rowIndex (3 on a new instance), leaving rowIndex one higher.
            try
            {
                // CreateDocument creates the file, so a second call for the same path finds it and
                // does nothing.
                if (!File.Exists(_fileName))
                {
                    CreateDocument();
                    // The one-argument overload does not register the writer in
                    // _openxmlWriterCollection; WriteColumnsInSheet reaches it through _writer.
                    CreateNewWorkSheetPartForLibrary(LibraryName);
                    WriteColumnsInSheet(fields);
                }
            }
            catch(Exception ex)
            {
                // Errors here are logged and not rethrown, so the caller cannot tell a failed
                // setup from a successful one.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "EXPXL181", ex.Message);
            }
        }

        /// <summary>
        /// Creates Work sheet to the exist Excel document with given name.
        /// </summary>
        /// <param name="workSheetName">Name of the worksheet</param>
        internal void CreateNewWorkSheetPartForLibrary(string workSheetName, Guid ListId)
        {
            // Adds a sheet for one list, opens a streaming writer on it and registers the writer
            // under ListId. While _workBookPart is null nothing happens; failures are logged, not
            // thrown.
            try
            {
                if (_workBookPart != null)
                {
                    // The worksheet part is created first, because the Sheet entry below needs its
                    // relationship id from GetIdOfPart.
                    WorksheetPart worksheetPart = _workBookPart.AddNewPart<WorksheetPart>();
                    Sheets sheets = null;
                    // An existing Sheets element means an earlier sheet exists. In that case the
                    // row counter returns to 3, the sheet id moves on by one and the previous
                    // writer is closed. Rows for a list must therefore be written before the next
                    // list's sheet is added, because the writer stored for that list is the one
                    // closed here.
                    if (_workBookPart.Workbook.Sheets != null)
                    {
                        sheets = _workBookPart.Workbook.GetFirstChild<Sheets>();
                        rowIndex = 3;
                        sheetId = sheetId + 1;
                        CloseWriter();
                    }
                    else
                    {
                        // The first sheet creates the Sheets element and keeps sheetId and
                        // rowIndex at their current values.
                        sheets = _workBookPart.Workbook.AppendChild(new Sheets());
                    }

                    // The stylesheet is added once per workbook; later sheets reuse it, because
                    // cells refer to formats only by index.
                    if (_workBookPart.WorkbookStylesPart == null || _workBookPart.WorkbookStylesPart.Stylesheet == null)
                    {
                        WorkbookStylesPart stylesPart = _workBookPart.AddNewPart<WorkbookStylesPart>();
                        stylesPart.Stylesheet = CreateStylesheet();
                        stylesPart.Stylesheet.Save();
                    }

                    // SheetId must differ for each sheet in a workbook, which the increment above
                    // ensures for every sheet after the first. The name is used as given.
                    Sheet sheet = new Sheet()
                    {
                        Id = _workBookPart.GetIdOfPart(worksheetPart),
                        SheetId = sheetId,
                        Name = workSheetName
                    };
                    sheets.Append(sheet);
                    // The writer is left open inside SheetData, ready for WriteColumnsInSheet and
                    // WriteRowsInSheet to add rows. Dispose ends one open element before closing
                    // it.
                    _writer = OpenXmlWriter.Create(worksheetPart);
                    _writer.WriteStartElement(new Worksheet());
                    _writer.WriteStartElement(new Columns());
                    List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();
                    attributes.Add(new OpenXmlAttribute("min", null, "1"));
                    attributes.Add(new OpenXmlAttribute("max", null, "5"));
                    attributes.Add(new OpenXmlAttribute("bestFit", null, "1"));
                    attributes.Add(new OpenXmlAttribute("customWidth", null, "1"));
                    _writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Column(), attributes);
                    _writer.WriteEndElement();
                    _writer.WriteEndElement();
                    _writer.WriteStartElement(new SheetData());
                    // TryAdd returns false for a ListId that is already present, and the earlier
                    // writer stays mapped. The new writer is still the one held in _writer.
                    _openxmlWriterCollection.TryAdd(ListId, _writer);
                }
            }
            catch(Exception ex)
            {
                // Failures are logged under their own code and not rethrown; _writer may then
                // still hold the previous sheet's writer.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "EXPXL391", ex.Message);
            }
        }

        /// <summary>
        /// Creates Work sheet to the exist Excel document with given name.
        /// </summary>
        /// <param name="workSheetName">Name of the worksheet</param>
        internal void CreateNewWorkSheetPartForLibrary(string workSheetName)
        {
            // Same sheet setup as the overload taking a list id, but the new writer is not
            // registered in _openxmlWriterCollection, so the ListId overload of WriteRowsInSheet
            // cannot find it. WriteColumnsInSheet and callers that pass the writer in explicitly
            // can reach it.
            try
            {
                if (_workBookPart != null)
                {
                    WorksheetPart worksheetPart = _workBookPart.AddNewPart<WorksheetPart>();
                    Sheets sheets = null;
                    if (_workBookPart.Workbook.Sheets != null)
                    {
                        // With an existing Sheets element, rowIndex returns to 3 and sheetId moves
                        // on by one. For the first sheet both keep their current values.
                        sheets = _workBookPart.Workbook.GetFirstChild<Sheets>();
                        rowIndex = 3;
                        sheetId = sheetId + 1;
                    }
                    else
                    {
                        sheets = _workBookPart.Workbook.AppendChild(new Sheets());
                    }

                    // The same one-stylesheet-per-workbook check as in the other overload.
                    if (_workBookPart.WorkbookStylesPart == null || _workBookPart.WorkbookStylesPart.Stylesheet == null)
                    {
                        WorkbookStylesPart stylesPart = _workBookPart.AddNewPart<WorkbookStylesPart>();
                        stylesPart.Stylesheet = CreateStylesheet();
                        stylesPart.Stylesheet.Save();
                    }

                    Sheet sheet = new Sheet()
                    {
                        Id = _workBookPart.GetIdOfPart(worksheetPart),
                        SheetId = sheetId,
                        Name = workSheetName
                    };
                    sheets.Append(sheet);
                    // _writer now points at the new sheet, so a following WriteColumnsInSheet
                    // writes its header there.
                    _writer = OpenXmlWriter.Create(worksheetPart);
                    _writer.WriteStartElement(new Worksheet());
                    _writer.WriteStartElement(new Columns());
                    List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();
                    attributes.Add(new OpenXmlAttribute("min", null, "1"));
                    attributes.Add(new OpenXmlAttribute("max", null, "5"));
                    attributes.Add(new OpenXmlAttribute("bestFit", null, "1"));
                    attributes.Add(new OpenXmlAttribute("customWidth", null, "1"));
                    _writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Column(), attributes);
                    _writer.WriteEndElement();
                    _writer.WriteEndElement();
                    _writer.WriteStartElement(new SheetData());
                }
            }
            catch(Exception ex)
            {
                // Errors are logged only, so a caller that goes on will use whatever _writer held
                // before.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "EXPXL391", ex.Message);
            }
        }

        /// <summary>
        /// Continues a consolidated sheet on a new sheet once the caller's row number exceeds
        /// rowsPerIndex; otherwise it does nothing. The new sheet is named worksheetName followed
        /// by the new sheet id, for example "Docs2" when sheetId was 1. It gets the same Columns
        /// setup and a header row written from fields.
        /// </summary>
        public void WriteIntoAnotherSheet(string worksheetName, List<string> fields,ref uint rowIndex, ref OpenXmlWriter _writer)
        {
            // Locks on the public field sheetRolloverLock, unlike the row writers, which lock _syncObject. Both
            // the rowIndex and the writer are passed by ref, so the caller sees the reset row 3
            // and the new writer.
            lock (sheetRolloverLock)
            {
                // The check runs inside the lock. When threads pass the same variable by ref, a
                // thread that was waiting here sees the reset row 3 and does not roll over again.
                if (rowIndex > rowsPerIndex)
                {
                    // Ends SheetData on the old writer and closes it, completing that worksheet
                    // part; no filter is written on this path.
                    _writer.WriteEndElement();
                    _writer.Close();
                    sheetId++;
                    // The new part comes from the shared _workBookPart field, so it joins the
                    // workbook that CreateDocument opened.
                    WorksheetPart worksheetPart1 = _workBookPart.AddNewPart<WorksheetPart>();
                    Sheets sheets1 = _workBookPart.Workbook.GetFirstChild<Sheets>();
                    Sheet sheet1 = new Sheet()
                    {
                        Id = _workBookPart.GetIdOfPart(worksheetPart1),
                        SheetId = sheetId,
                        Name = worksheetName + sheetId
                    };
                    sheets1.Append(sheet1);
                    // Assigning the ref parameter hands the new writer back to the caller.
                    _writer = OpenXmlWriter.Create(worksheetPart1);
                    _writer.WriteStartElement(new Worksheet());
                    _writer.WriteStartElement(new Columns());
                    List<OpenXmlAttribute> attributes1 = new List<OpenXmlAttribute>();
                    attributes1.Add(new OpenXmlAttribute("min", null, "1"));
                    attributes1.Add(new OpenXmlAttribute("max", null, "5"));
                    attributes1.Add(new OpenXmlAttribute("bestFit", null, "1"));
                    attributes1.Add(new OpenXmlAttribute("customWidth", null, "1"));
                    _writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Column(), attributes1);
                    _writer.WriteEndElement();
                    _writer.WriteEndElement();
                    _writer.WriteStartElement(new SheetData());
                    // Resetting rowIndex through the ref parameter makes the caller continue at
                    // row 3, and startIndex records the same start.
                    rowIndex = 3;
                    startIndex = rowIndex;
                    // WriteColumnsInSheet reads the fields _writer and rowIndex, not these
                    // parameters with the same names. The header reaches the new sheet at row 3
                    // only when the caller passed those fields by ref.
                    WriteColumnsInSheet(fields);
                }
            }
        }

        /// <summary>
        /// Writes provided list of fields into the worksheet
        /// </summary>
        /// <param name="fields">list of fields</param>
        internal OpenXmlWriter WriteColumnsInSheet(List<string> fields)
        {
            // Writes one header row at the field rowIndex with the field _writer, then advances
            // rowIndex by one so data rows start just below it. Any failure is logged and the
            // writer is still returned.
            try
            {
                // A null fields list throws here; the catch below only logs it.
                int count = fields.Count;
                string[] arr = new string[count];
                for (int i = 0; i < count; i++)
                {
                    string columnName = GetExcelColumnName(i);
                    arr[i] = columnName;
                }
                _writer.WriteStartElement(new Row() { RowIndex = rowIndex });
                for (int i = 0; i <= count - 1; i++)
                {
                    // XmlConvert.DecodeName turns _xHHHH_ escapes back into characters, so
                    // "Due_x0020_Date" becomes "Due Date".
                    string value = XmlConvert.DecodeName(fields[i]);
                    if (value != "")
                    {
                        // The reference is the column letter followed by the row number, for
                        // example "A3". Fields that decode to an empty string are skipped,
                        // which leaves a gap in that column.
                        AppendTextCell(arr[i] + rowIndex.ToString(), value, _writer, 1);
                    }
                }
                // The row is closed before rowIndex moves on: with rowIndex 3 the header fills row
                // 3 and the field becomes 4.
                _writer.WriteEndElement();
                rowIndex++;
            }
            catch(Exception ex)
            {
                // A failure here skips the rowIndex increment, so the next data row reuses the
                // header's row number.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "WriteColumnsInSheet", ex.Message);
            }
            // Returning _writer lets a caller keep hold of the writer the header went to.
            return _writer;
        }

        /// <summary>
        /// Writes one row per dictionary entry to the sheet of the given list, at the field
        /// rowIndex, which it advances. Column order follows fields, and each field name is looked
        /// up in the entry's inner dictionary. The double keys are not written; rows follow the
        /// dictionary's enumeration order.
        /// </summary>
        internal void WriteRowsInSheet(List<string> fields, Dictionary <double, Dictionary<string, string>> data, Guid ListId)
        {
            try
            {
                OpenXmlWriter _writer = null;
                // With no registered writer, nothing is written. When writers exist but ListId is
                // not among them, the indexer throws KeyNotFoundException; the outer catch logs it
                // and no rows are written.
                if (_openxmlWriterCollection.Count > 0)
                {
                    _writer = _openxmlWriterCollection[ListId];
                }
                if (_writer != null)
                {
                   
                    int count = fields.Count;
                    long longValue = 0;
                    double dblValue = 0;
                    string[] arr = new string[count];
                    // Letters are derived from the count of fields for each call, so fields[i]
                    // goes to column arr[i].
                    for (int i = 0; i < count; i++)
                    {
                        string columnName = GetExcelColumnName(i);
                        arr[i] = columnName;
                    }
                    foreach (KeyValuePair<double,Dictionary<string, string>> dict in data)
                    {
                        // The lock is taken once per entry, so two calls may alternate whole rows
                        // but never mix cells within one row. rowIndex is the shared field, so row
                        // numbers keep counting across every list until a new sheet resets them.
                        lock (_syncObject)
                        {
                            try
                            {
                                // An entry whose value is null writes no row and leaves rowIndex
                                // unchanged.
                                if (dict.Value != null)
                                {
                                    _writer.WriteStartElement(new Row() { RowIndex = rowIndex });
                                    Dictionary<string, string> item = (Dictionary<string, string>)dict.Value;
                                    for (int i = 0; i <= count - 1; i++)
                                    {
                                        try
                                        {
                                            // A field missing from the entry throws
                                            // KeyNotFoundException. The catch below logs it and
                                            // moves on, leaving that cell empty while the rest of
                                            // the row is written.
                                            string key = fields[i];
                                            string value = item[key];
                                            value = XmlConvert.DecodeName(value);
                                            // Integers are tried first, so "0042" becomes numeric
                                            // 42. A value that fails Int64 but parses as a double
                                            // under the current culture is written in invariant
                                            // form. Anything else becomes a text cell with style
                                            // 0.
                                            if (Int64.TryParse(value, out longValue))
                                            {
                                                value = longValue.ToString();
                                                AppendNumericCell(arr[i] + rowIndex.ToString(), value, _writer, 0);
                                            }
                                            else if (double.TryParse(value, out dblValue))
                                            {
                                                value = dblValue.ToString(CultureInfo.InvariantCulture);
                                                AppendNumericCell(arr[i] + rowIndex.ToString(), value, _writer, 0);
                                            }
                                            else
                                            {
                                                AppendTextCell(arr[i] + rowIndex.ToString(), value, _writer, 0);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            // The log line carries only the exception message, not
                                            // the field name, and the loop goes on with the next
                                            // field.
                                            LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "WriteRowsInSheet", "Following column have an issue. Please check, and change to the supported type and try exporting again.", ex.Message);
                                            continue;
                                        }
                                    }
                                    // rowIndex advances before the row's end tag is written. Both
                                    // happen under the lock, so other threads cannot see the
                                    // order.
                                    rowIndex++;
                                   
                                    _writer.WriteEndElement();
                                    
                                }
                            }
                            catch (Exception ex)
                            {
                                // A failure outside the cell loop is logged, and the next entry is
                                // still processed.
                                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "WriteRowsInSheet", "Following column have an issue. Please check, and change to the supported type and try exporting again.", ex.Message);
                            }
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                // Failures outside the rows, such as a null fields or data argument, are logged
                // and the method returns without throwing.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "WriteRowsInSheet", ex.Message);
            }
        }

        /// <summary>
        /// Writes rows to the writer the caller passes, starting at the given row number. rowIndex
        /// is a copy, so neither the caller's variable nor the field learns how many rows were
        /// written, and the caller has to advance its own counter.
        /// </summary>
        internal void WriteRowsInSheet(List<string> fields, Dictionary <double, Dictionary<string, string>> data, OpenXmlWriter _writer, uint rowIndex, string worksheetName)
        {
            try
            {
                // Here the lock covers the whole batch, so one call's rows stay together and in
                // order.
                lock (_syncObject)
                {
                    int count = fields.Count;
                    long longValue = 0;
                    double dblValue = 0;
                    string[] arr = new string[count];
                    for (int i = 0; i < count; i++)
                    {
                        string columnName = GetExcelColumnName(i);
                        arr[i] = columnName;
                    }
                    foreach (KeyValuePair<double,Dictionary<string, string>> dict in data)
                    {
                        try
                        {
                            // Null entries are skipped without using up a row number.
                            if (dict.Value != null)
                            {
                                _writer.WriteStartElement(new Row() { RowIndex = rowIndex });
                                Dictionary<string, string> item = (Dictionary<string, string>)dict.Value;
                                for (int i = 0; i <= count - 1; i++)
                                {
                                    try
                                    {
                                        string key = fields[i];
                                        string value = item[key];
                                        value = XmlConvert.DecodeName(value);
                                        // The same rule as the ListId overload: Int64 first, then
                                        // double in invariant form, otherwise text.
                                        if (Int64.TryParse(value, out longValue))
                                        {
                                            value = longValue.ToString();
                                            AppendNumericCell(arr[i] + rowIndex.ToString(), value, _writer, 0);
                                        }
                                        else if (double.TryParse(value, out dblValue))
                                        {
                                            value = dblValue.ToString(CultureInfo.InvariantCulture);
                                            AppendNumericCell(arr[i] + rowIndex.ToString(), value, _writer, 0);
                                        }
                                        else
                                        {
                                            AppendTextCell(arr[i] + rowIndex.ToString(), value, _writer, 0);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A missing field or a failing cell is logged and skipped,
                                        // leaving that cell empty in the row.
                                        LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "WriteRowsInSheet", "Following column have an issue. Please check, and change to the supported type and try exporting again.", ex.Message);
                                        continue;
                                    }
                                }
                                rowIndex++;
                                _writer.WriteEndElement();
                            }
                        }
                        catch (Exception ex)
                        {
                            // This catch also logs the stack trace, then continues with the next
                            // entry.
                            LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "WriteRowsInSheet", "Following column have an issue. Please check, and change to the supported type and try exporting again.", ex.Message, ex.StackTrace);
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "WriteRowsInSheet", ex.Message);
            }
        }

        /// <summary>
        /// Creates a default stylesheet
        /// </summary>
        /// <returns></returns>
        public Stylesheet CreateStylesheet()
        {
            // Cells refer to the formats by StyleIndex, and the order of each Append below is the
            // index. So 0 is the default format, 1 the header (bold, fill 2, thin border all
            // round), 2 the row fill and 5 the bold 16-point title. Reordering any Append changes
            // what every StyleIndex in use means. The mc declaration and Ignorable mark the x14ac
            // prefix as one readers may ignore.
            Stylesheet stylesheet = new Stylesheet() { MCAttributes = new MarkupCompatibilityAttributes() { Ignorable = "x14ac" } };
            stylesheet.AddNamespaceDeclaration("mc", "http://schemas.openxmlformats.org/markup-compatibility/2006");
            stylesheet.AddNamespaceDeclaration("x14ac", "http://schemas.microsoft.com/office/spreadsheetml/2009/9/ac");

            // Font ids come from the Append order further down, not from the variable names: 0
            // font (11-point, theme color 1), 1 font2 (bold), 2 font3 (bold, underlined), 3 font4,
            // 4 font7 (bold, size 16), 5 font8 (size 20), 6 font9 (size 15), 7 font10, 8 font11.
            Fonts fonts = new Fonts() { Count = (UInt32Value)1U, KnownFonts = true };
            Font font = new Font();
            FontSize fontSize = new FontSize() { Val = 11D };
            Color color = new Color() { Theme = (UInt32Value)1U };
            FontName fontName = new FontName() { Val = "Calibri" };
            FontFamilyNumbering fontFamilyNumbering = new FontFamilyNumbering() { Val = 2 };
            FontScheme fontScheme = new FontScheme() { Val = FontSchemeValues.Minor };

            Font font2 = new Font(new DocumentFormat.OpenXml.Spreadsheet.Bold(),
              new DocumentFormat.OpenXml.Spreadsheet.Color() { Theme = (UInt32Value)1U },
              new FontName() { Val = "Calibri" },
              new FontFamilyNumbering() { Val = 2 });
            Font font3 = new Font(new DocumentFormat.OpenXml.Spreadsheet.Bold(),
                new DocumentFormat.OpenXml.Spreadsheet.Underline(),
              new DocumentFormat.OpenXml.Spreadsheet.Color() { Rgb = "2c5280" },
              new FontName() { Val = "Calibri" },
              new FontFamilyNumbering() { Val = 2 });
            Font font4 = new Font(new DocumentFormat.OpenXml.Spreadsheet.Bold(),
              new DocumentFormat.OpenXml.Spreadsheet.Color() { Rgb = "ffffff" },
              new FontName() { Val = "Calibri" },
              new FontFamilyNumbering() { Val = 2 });
            Font font7 = new Font(new DocumentFormat.OpenXml.Spreadsheet.Bold(),
              new FontName() { Val = "Calibri" },
              new FontFamilyNumbering() { Val = 2 },
              new DocumentFormat.OpenXml.Spreadsheet.FontSize() { Val = 16 });
            Font font8 = new Font(new FontName() { Val = "Calibri" },
                new FontFamilyNumbering() { Val = 2 },
                new DocumentFormat.OpenXml.Spreadsheet.FontSize() { Val = 20 });
            Font font9 = new Font(new FontName() { Val = "Calibri" },
                new FontFamilyNumbering() { Val = 2 },
                new DocumentFormat.OpenXml.Spreadsheet.FontSize() { Val = 15 });
            Font font10 = new Font(new DocumentFormat.OpenXml.Spreadsheet.Bold(),
              new DocumentFormat.OpenXml.Spreadsheet.Color() { Rgb = "497ab7" },
              new FontName() { Val = "Calibri" },
              new FontFamilyNumbering() { Val = 2 });
            Font font11 = new Font(new DocumentFormat.OpenXml.Spreadsheet.Bold(),
              new DocumentFormat.OpenXml.Spreadsheet.Color() { Rgb = "2c5280" },
              new FontName() { Val = "Calibri" },
              new FontFamilyNumbering() { Val = 2 });

            //Add Font Color and Size Here
            font.Append(fontSize);
            // The default font is built step by step here; the other fonts received their children
            // through their constructors above.
            font.Append(color);
            font.Append(fontName);
            font.Append(fontFamilyNumbering);
            font.Append(fontScheme);

            // Font id 0 is the default font, the one used by the default cell format and the
            // Normal style.
            fonts.Append(font);
            fonts.Append(font2);
            fonts.Append(font3);
            fonts.Append(font4);
            fonts.Append(font7);
            fonts.Append(font8);
            fonts.Append(font9);
            fonts.Append(font10);
            fonts.Append(font11);

            // Fill ids follow the Append order: 0 none, 1 gray125, 2 the header color, 3 the row
            // color, 4 f1f1f1.
            Fills fills = new Fills() { Count = (UInt32Value)5U };

            // FillId = 0
            Fill fill = new Fill();
            PatternFill patternFill2 = new PatternFill() { PatternType = PatternValues.None };
            fill.Append(patternFill2);

            // FillId = 1
            Fill fill2 = new Fill();
            PatternFill patternFill3 = new PatternFill() { PatternType = PatternValues.Gray125 };
            fill2.Append(patternFill3);

            // FillId = 2
            Fill fill3 = new Fill();
            PatternFill patternFill4 = new PatternFill() { PatternType = PatternValues.Solid };
            ForegroundColor foregroundColor1;
            // headerColor is matched exactly, case included, against a fixed set of "#rrggbb"
            // keys. Many keys map to the same six digits without "#", while some map to other
            // values: "#f42536" gives "ff0000" and "#4242f4" gives "7442f4".
            if (headerColor != null)
            {
                if (headerColor == "#f42536")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "ff0000" };
                }
                else if (headerColor == "#f46b42")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "fd6925" };
                }
                else if (headerColor == "#f49b42")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "f69d00" };
                }
                else if (headerColor == "#f4b942")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "f9bf00" };
                }
                else if (headerColor == "#f4e242")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "ffe300" };
                }
                else if (headerColor == "#dcf441")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "def801" };
                }
                else if (headerColor == "#b0f441")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "aef201" };
                }
                else if (headerColor == "#7ff441")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "6cf401" };
                }
                else if (headerColor == "#42f46d")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "57f101" };
                }
                else if (headerColor == "#42f49d")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "3af09f" };
                }
                else if (headerColor == "#42f4b9")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "3daf99" };
                }
                else if (headerColor == "#42d4f4")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "35cef4" };
                }
                else if (headerColor == "#428ef4")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "3c8ef4" };
                }
                else if (headerColor == "#4242f4")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "7442f4" };
                }
                else if (headerColor == "#7f42f4")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "b741f3" };
                }
                else if (headerColor == "#b741f3")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "f25bde" };
                }
                else if (headerColor == "#f25bde")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "f25bde" };
                }
                else if (headerColor == "#f25c77")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "f25c77" };
                }
                else if (headerColor == "#000000")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "000000" };
                }
                else if (headerColor == "#e50606")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "e50606" };
                }
                else if (headerColor == "#e56406")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "e56406" };
                }
                else if (headerColor == "#e58e06")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "e58e06" };
                }
                else if (headerColor == "#e5b006")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "e5b006" };
                }
                else if (headerColor == "#e5de06")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "e5de06" };
                }
                else if (headerColor == "#96e506")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "96e506" };
                }
                else if (headerColor == "#0ae506")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "09e506" };
                }
                else if (headerColor == "#06e528")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "06e528" };
                }
                else if (headerColor == "#06e5a0")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "06e5A0" };
                }
                else if (headerColor == "#06d8e5")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "06D8E5" };
                }
                else if (headerColor == "#067ce5")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "067ce5" };
                }
                else if (headerColor == "#0606e5")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "0606e5" };
                }
                else if (headerColor == "#5f06e5")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "5f06e5" };
                }
                else if (headerColor == "#9d06e5")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "9d06e5" };
                }
                else if (headerColor == "#e506da")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "e506da" };
                }
                else if (headerColor == "#e506af")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "e506af" };
                }
                else if (headerColor == "#e5065e")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "e5065e" };
                }
                else if (headerColor == "#f24d4d")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "f24d4d" };
                }
                else if (headerColor == "#f2974d")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "f2974d" };
                }
                else if (headerColor == "#f2d24d")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "f2d24d" };
                }
                else if (headerColor == "#ccf24d")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "ccf24d" };
                }
                else if (headerColor == "#87f24d")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "87f24d" };
                }
                else if (headerColor == "#4df25e")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "4df25e" };
                }
                else if (headerColor == "#4df2a1")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "4df2a1" };
                }
                else if (headerColor == "#4df2ce")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "4df2ce" };
                }
                else if (headerColor == "#4dd3f2")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "4dd3f2" };
                }
                else if (headerColor == "#4d97f2")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "4d97f2" };
                }
                else if (headerColor == "#4d4df2")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "4d4df2" };
                }
                else if (headerColor == "#844df2")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "844df2" };
                }
                else if (headerColor == "#c64df2")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "c64df2" };
                }
                else if (headerColor == "#f24df2")
                {
                    foregroundColor1 = new ForegroundColor() { Rgb = "f24df2" };
                }
                else
                {
                    // A key that matches no entry, including one in another letter case, falls
                    // back to F25C77.
                    foregroundColor1 = new ForegroundColor() { Rgb = "F25C77" };
                }
            }
            else
            {
                // A null headerColor gets the same F25C77 fallback as an unmatched key.
                foregroundColor1 = new ForegroundColor() { Rgb = "F25C77" };
            }
            BackgroundColor backgroundColor3 = new BackgroundColor() { Indexed = (UInt32Value)64U };

            // In a solid pattern fill the ForegroundColor is the visible cell color.
            patternFill4.Append(foregroundColor1);
            patternFill4.Append(backgroundColor3);

            fill3.Append(patternFill4);

            // FillId = 3
            Fill fill4 = new Fill();
            PatternFill patternFill5 = new PatternFill() { PatternType = PatternValues.Solid };
            ForegroundColor foregroundColor2 = new ForegroundColor() { Rgb = "ebf1f7" };
            // rowColor uses the same key table as headerColor. A null key keeps the ebf1f7
            // default, while an unmatched non-null key gives F25C77.
            if (rowColor != null)
            {
                if (rowColor == "#f42536")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "ff0000" };
                }
                else if (rowColor == "#f46b42")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "fd6925" };
                }
                else if (rowColor == "#f49b42")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "f69d00" };
                }
                else if (rowColor == "#f4b942")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "f9bf00" };
                }
                else if (rowColor == "#f4e242")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "ffe300" };
                }
                else if (rowColor == "#dcf441")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "def801" };
                }
                else if (rowColor == "#b0f441")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "aef201" };
                }
                else if (rowColor == "#7ff441")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "6cf401" };
                }
                else if (rowColor == "#42f46d")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "57f101" };
                }
                else if (rowColor == "#42f49d")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "3af09f" };
                }
                else if (rowColor == "#42f4b9")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "3daf99" };
                }
                else if (rowColor == "#42d4f4")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "35cef4" };
                }
                else if (rowColor == "#428ef4")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "3c8ef4" };
                }
                else if (rowColor == "#4242f4")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "7442f4" };
                }
                else if (rowColor == "#7f42f4")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "b741f3" };
                }
                else if (rowColor == "#b741f3")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "f25bde" };
                }
                else if (rowColor == "#f25bde")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "f25bde" };
                }
                else if (rowColor == "#f25c77")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "f25c77" };
                }
                else if (rowColor == "#000000")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "000000" };
                }
                else if (rowColor == "#e50606")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "e50606" };
                }
                else if (rowColor == "#e56406")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "e56406" };
                }
                else if (rowColor == "#e58e06")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "e58e06" };
                }
                else if (rowColor == "#e5b006")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "e5b006" };
                }
                else if (rowColor == "#e5de06")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "e5de06" };
                }
                else if (rowColor == "#96e506")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "96e506" };
                }
                else if (rowColor == "#0ae506")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "09e506" };
                }
                else if (rowColor == "#06e528")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "06e528" };
                }
                else if (rowColor == "#06e5a0")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "06e5A0" };
                }
                else if (rowColor == "#06d8e5")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "06D8E5" };
                }
                else if (rowColor == "#067ce5")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "067ce5" };
                }
                else if (rowColor == "#0606e5")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "0606e5" };
                }
                else if (rowColor == "#5f06e5")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "5f06e5" };
                }
                else if (rowColor == "#9d06e5")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "9d06e5" };
                }
                else if (rowColor == "#e506da")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "e506da" };
                }
                else if (rowColor == "#e506af")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "e506af" };
                }
                else if (rowColor == "#e5065e")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "e5065e" };
                }
                else if (rowColor == "#f24d4d")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "f24d4d" };
                }
                else if (rowColor == "#f2974d")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "f2974d" };
                }
                else if (rowColor == "#f2d24d")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "f2d24d" };
                }
                else if (rowColor == "#ccf24d")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "ccf24d" };
                }
                else if (rowColor == "#87f24d")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "87f24d" };
                }
                else if (rowColor == "#4df25e")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "4df25e" };
                }
                else if (rowColor == "#4df2a1")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "4df2a1" };
                }
                else if (rowColor == "#4df2ce")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "4df2ce" };
                }
                else if (rowColor == "#4dd3f2")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "4dd3f2" };
                }
                else if (rowColor == "#4d97f2")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "4d97f2" };
                }
                else if (rowColor == "#4d4df2")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "4d4df2" };
                }
                else if (rowColor == "#844df2")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "844df2" };
                }
                else if (rowColor == "#c64df2")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "c64df2" };
                }
                else if (rowColor == "#f24df2")
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "f24df2" };
                }
                else
                {
                    foregroundColor2 = new ForegroundColor() { Rgb = "F25C77" };
                }
            }
            else
            {
                foregroundColor2 = new ForegroundColor() { Rgb = "ebf1f7" };
            }
            // The row fill's background entry is fixed at f25c77 whatever key is chosen.
            BackgroundColor backgroundColor4 = new BackgroundColor() { Rgb = "f25c77" };

            patternFill5.Append(foregroundColor2);
            patternFill5.Append(backgroundColor4);

            fill4.Append(patternFill5);

            // FillId = 4
            Fill fill5 = new Fill();
            PatternFill patternFill6 = new PatternFill() { PatternType = PatternValues.Solid };
            ForegroundColor foregroundColor3 = new ForegroundColor() { Rgb = "f1f1f1" };
            BackgroundColor backgroundColor5 = new BackgroundColor() { Indexed = (UInt32Value)64U };

            patternFill6.Append(foregroundColor3);
            patternFill6.Append(backgroundColor5);

            fill5.Append(patternFill6);

            // Appended in id order, so cell formats that name FillId 2 and 3 get the header and
            // row colors.
            fills.Append(fill);
            fills.Append(fill2);
            fills.Append(fill3);
            fills.Append(fill4);
            fills.Append(fill5);

            // Border ids follow the Append order, in which border1 comes before border. So 0 is
            // border1 (thin on four sides plus an empty diagonal), 1 is border (thin on four
            // sides), 2 thick left and thin right, 3 thin right, 4 thick left with thin right and
            // bottom, and 5 thin right and bottom.
            Borders borders = new Borders() { Count = (UInt32Value)1U };

            // BoderId = 1
            Border border = new Border(new LeftBorder() { Style = BorderStyleValues.Thin },
                new RightBorder() { Style = BorderStyleValues.Thin },
                new TopBorder() { Style = BorderStyleValues.Thin },
                new BottomBorder() { Style = BorderStyleValues.Thin });


            Border border1 = new Border();
            LeftBorder leftBorder = new LeftBorder() { Style = BorderStyleValues.Thin };
            RightBorder rightBorder = new RightBorder() { Style = BorderStyleValues.Thin };
            TopBorder topBorder = new TopBorder() { Style = BorderStyleValues.Thin };
            BottomBorder bottomBorder = new BottomBorder() { Style = BorderStyleValues.Thin };
            DiagonalBorder diagonalBorder = new DiagonalBorder();

            border1.Append(leftBorder);
            border1.Append(rightBorder);
            border1.Append(topBorder);
            border1.Append(bottomBorder);
            border1.Append(diagonalBorder);


            // Borders built through the constructor list only the sides they style; sides left out
            // have no line.
            Border border2 = new Border(new LeftBorder() { Style = BorderStyleValues.Thick },
                new RightBorder() { Style = BorderStyleValues.Thin });
            Border border3 = new Border(new RightBorder() { Style = BorderStyleValues.Thin });
            Border border4 = new Border(new LeftBorder() { Style = BorderStyleValues.Thick },
                new RightBorder() { Style = BorderStyleValues.Thin },
                new BottomBorder() { Style = BorderStyleValues.Thin });
            Border border5 = new Border(new RightBorder() { Style = BorderStyleValues.Thin },
                new BottomBorder() { Style = BorderStyleValues.Thin });


            borders.Append(border1);
            borders.Append(border);
            borders.Append(border2);
            borders.Append(border3);
            borders.Append(border4);
            borders.Append(border5);

            // A single base cell style format, which every cell format below names through
            // FormatId 0 and which the Normal style also uses.
            CellStyleFormats cellStyleFormats = new CellStyleFormats() { Count = (UInt32Value)1U };
            CellFormat cellFormat1 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)0U, FillId = (UInt32Value)0U, BorderId = (UInt32Value)0U };

            cellStyleFormats.Append(cellFormat1);

            // The CellFormats order is the StyleIndex that cells use: 0 cellFormat16, 1
            // cellFormat2, 2 cellFormat3, 3 cellFormat4, 4 cellFormat5, 5 cellFormat6, 6
            // cellFormat8, 7 cellFormat9, 8 cellFormat10, 9 cellFormat11, 10 cellFormat12, 11
            // cellFormat13, 12 cellFormat14, 13 cellFormat15. This class writes cells with indexes
            // 0, 1 and 5.
            CellFormats cellFormats = new CellFormats() { Count = (UInt32Value)4U };
            CellFormat cellFormat16 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)0U, FillId = (UInt32Value)0U, BorderId = (UInt32Value)0U, FormatId = (UInt32Value)0U };
            // StyleIndex 1 for header cells: FontId 1 is bold font2, FillId 2 takes the
            // headerColor lookup and BorderId 1 draws a thin line on all four sides.
            CellFormat cellFormat2 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)1U, FillId = (UInt32Value)2U, BorderId = (UInt32Value)1U, FormatId = (UInt32Value)0U, ApplyFill = true, ApplyBorder = true };
            CellFormat cellFormat3 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)0U, FillId = (UInt32Value)3U, BorderId = (UInt32Value)0U, FormatId = (UInt32Value)0U, ApplyFill = true };
            CellFormat cellFormat4 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)2U, BorderId = (UInt32Value)0U, FormatId = (UInt32Value)0U, ApplyFill = true };
            CellFormat cellFormat5 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)3U, BorderId = (UInt32Value)0U, FormatId = (UInt32Value)0U, ApplyFill = true };
            // StyleIndex 5 for the title: FontId 4 is font7, bold at size 16.
            CellFormat cellFormat6 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)4U, BorderId = (UInt32Value)0U, FormatId = (UInt32Value)0U, ApplyFill = true };
            CellFormat cellFormat8 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)6U, BorderId = (UInt32Value)0U, FormatId = (UInt32Value)0U, ApplyFill = true };
            CellFormat cellFormat9 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)2U, BorderId = (UInt32Value)5U, FormatId = (UInt32Value)0U, ApplyFill = true };
            CellFormat cellFormat10 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)0U, FillId = (UInt32Value)3U, BorderId = (UInt32Value)2U, FormatId = (UInt32Value)0U, ApplyFill = true };
            CellFormat cellFormat11 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)7U, FillId = (UInt32Value)0U, BorderId = (UInt32Value)0U, FormatId = (UInt32Value)0U, ApplyFill = true };
            CellFormat cellFormat12 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)0U, BorderId = (UInt32Value)5U, FormatId = (UInt32Value)0U, ApplyFill = true };
            CellFormat cellFormat13 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)0U, FillId = (UInt32Value)3U, BorderId = (UInt32Value)4U, FormatId = (UInt32Value)0U, ApplyFill = true };
            CellFormat cellFormat14 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)2U, FillId = (UInt32Value)0U, BorderId = (UInt32Value)3U, FormatId = (UInt32Value)0U, ApplyFill = true };
            CellFormat cellFormat15 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)8U, FillId = (UInt32Value)0U, BorderId = (UInt32Value)0U, FormatId = (UInt32Value)0U, ApplyFont = true };


            cellFormats.Append(cellFormat16);
            cellFormats.Append(cellFormat2);
            cellFormats.Append(cellFormat3);
            cellFormats.Append(cellFormat4);
            cellFormats.Append(cellFormat5);
            cellFormats.Append(cellFormat6);
            cellFormats.Append(cellFormat8);
            cellFormats.Append(cellFormat9);
            cellFormats.Append(cellFormat10);
            cellFormats.Append(cellFormat11);
            cellFormats.Append(cellFormat12);
            cellFormats.Append(cellFormat13);
            cellFormats.Append(cellFormat14);
            cellFormats.Append(cellFormat15);


            CellStyles cellStyles = new CellStyles() { Count = (UInt32Value)1U };
            // The Normal style ties built-in style 0 to base format 0.
            CellStyle cellStyle = new CellStyle() { Name = "Normal", FormatId = (UInt32Value)0U, BuiltinId = (UInt32Value)0U };

            cellStyles.Append(cellStyle);
            DifferentialFormats differentialFormats = new DifferentialFormats() { Count = (UInt32Value)0U };
            TableStyles tableStyles = new TableStyles() { Count = (UInt32Value)0U, DefaultTableStyle = "TableStyleMedium2", DefaultPivotStyle = "PivotStyleLight16" };

            StylesheetExtensionList stylesheetExtensionList = new StylesheetExtensionList();

            // The extension entry carries only its Uri attribute and no child content.
            StylesheetExtension stylesheetExtension = new StylesheetExtension() { Uri = "{EB79DEF2-80B8-43e5-95BD-54CBDDF9020C}" };


            stylesheetExtensionList.Append(stylesheetExtension);

            // Children are appended in the stylesheet schema's sequence: fonts, fills, borders,
            // cellStyleXfs, cellXfs, cellStyles, dxfs, tableStyles, extLst.
            stylesheet.Append(fonts);
            stylesheet.Append(fills);
            stylesheet.Append(borders);
            stylesheet.Append(cellStyleFormats);
            stylesheet.Append(cellFormats);
            stylesheet.Append(cellStyles);
            stylesheet.Append(differentialFormats);
            stylesheet.Append(tableStyles);
            stylesheet.Append(stylesheetExtensionList);

            return stylesheet;
        }

        /// <summary>
        /// Converts column index into excel column name.
        /// </summary>
        /// <param name="columnIndex"></param>
        /// <returns></returns>
        internal string GetExcelColumnName(int columnIndex)
        {
            // Maps a zero-based index to one or two letters. Below 26 the result is a single
            // letter, so 0 gives "A" and 25 gives "Z". From 26 on, the first letter comes from
            // index / 26 - 1 and the second from index % 26, so 26 gives "AA" and 27 gives "AB".
            // Only one- or two-letter names are produced.
            string columnName = "";
            try
            {
                char firstChar, secondChar;
                if (columnIndex < 26)
                {
                    // 65 is the character code of 'A', so adding the index walks through the
                    // alphabet.
                    char c = (char)(65 + columnIndex);
                    return c.ToString();
                }
                // Integer division groups indexes in blocks of 26: 26 to 51 give first letter 'A',
                // and 52 to 77 give 'B'.
                firstChar = (char)(65 + columnIndex / 26 - 1);
                secondChar = (char)(65 + columnIndex % 26);
                columnName = string.Format("{0}{1}", firstChar, secondChar);
            }
            catch(Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "160", ex.Message);
            }
            return columnName;
        }

        /// <summary>
        /// Generate an attribute for text cell and appends the cells to given worksheet part.
        /// </summary>
        /// <param name="cellReference"></param>
        /// <param name="cellStringValue"></param>
        /// <param name="workSheet"></param>
        internal static void AppendTextCell(string cellReference, string cellStringValue, OpenXmlWriter writer, int StyleIndex)
        {
            // The text is written into the cell itself with type String, without a shared string
            // table, so the workbook needs no SharedStringTablePart. A failure is logged with the
            // cell text and the cell is left out, while the caller goes on with the next cell.
            try
            {
                writer.WriteElement(new Cell()
                {
                    CellValue = new CellValue(cellStringValue),
                    CellReference = cellReference,
                    DataType = CellValues.String,
                    StyleIndex = (uint)StyleIndex
                });
            }
            catch(Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "611", cellStringValue, ex.Message);
            }
        }

        /// <summary>
        /// Generate an attribute for integer cell and appends the cells to given worksheet part.
        /// </summary>
        /// <param name="cellReference"></param>
        /// <param name="cellStringValue"></param>
        /// <param name="workSheet"></param>
        internal static void AppendNumericCell(string cellReference, string cellStringValue, OpenXmlWriter writer, int StyleIndex)
        {
            // The text is stored exactly as given, so callers pass numbers already formatted with
            // the invariant culture. A failure is logged and that cell is left out.
            try
            {

                //Append cells with double value to given worksheet part
                writer.WriteElement(new Cell()
                {
                    CellValue = new CellValue(cellStringValue),
                    CellReference = cellReference,
                    DataType = CellValues.Number,
                    StyleIndex = (uint)StyleIndex
                });
            }
            catch(Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "592", ex.Message);
            }
        }

        /// <summary>
        /// Generate an attribute for DateTime cell and appends the cells to given worksheet part.
        /// </summary>
        /// <param name="cellReference"></param>
        /// <param name="cellStringValue"></param>
        /// <param name="workSheet"></param>
        private static void AppendDateTimeCell(string cellReference, string cellStringValue, OpenXmlWriter writer, int StyleIndex)
        {
            // Date-typed cells hold their value as ISO 8601 text, so cellStringValue has to be in
            // that form.
            try
            {
                writer.WriteElement(new Cell()
                {
                    CellValue = new CellValue(cellStringValue),
                    CellReference = cellReference,
                    DataType = CellValues.Date,
                    StyleIndex = (uint)StyleIndex
                });
            }
            catch(Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "627", ex.Message);
            }
        }

        /// <summary>
        /// Generate an attribute for boolean cell and appends the cells to given worksheet part.
        /// </summary>
        /// <param name="cellReference"></param>
        /// <param name="cellStringValue"></param>
        /// <param name="workSheet"></param>
        private static void AppendBooleanCell(string cellReference, string cellStringValue, OpenXmlWriter writer, int StyleIndex)
        {
            // Boolean-typed cells in SpreadsheetML hold 1 or 0 as their text.
            try
            {
                writer.WriteElement(new Cell()
                {
                    CellValue = new CellValue(cellStringValue),
                    CellReference = cellReference,
                    DataType = CellValues.Boolean,
                    StyleIndex = (uint)StyleIndex
                }
            );
            }
            catch(Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "669", ex.Message);
            }
        }
        #endregion
        #region IDisposable Members

        /// <summary>
        /// Finishes the consolidated path. It ends the innermost open element on _writer, which is
        /// SheetData after rows were written through a writer from
        /// CreateNewWorkSheetPartForLibrary, then closes and disposes that writer, saves the
        /// Workbook element and closes the package.
        /// </summary>
        public void Dispose()
        {
            if (_writer != null)
            {
                // Only one element is ended here; the Close call that follows flushes the
                // remaining output into the worksheet part.
                _writer.WriteEndElement();
                _writer.Close();
                _writer.Dispose();
            }
            // Saving the Workbook element keeps the Sheets list in line with the worksheet parts
            // added. Auto-save, turned on in CreateDocument, then writes the parts when the
            // package closes.
            if (_workBookPart != null && _workBookPart.Workbook != null)
            {
                _workBookPart.Workbook.Save();
            }
            if (_newDocument != null)
                _newDocument.Close();
        }
        #endregion
    }
}
