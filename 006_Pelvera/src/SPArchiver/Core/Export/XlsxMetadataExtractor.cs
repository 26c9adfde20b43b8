/*
 * Writes .xlsx spreadsheets with the Open XML SDK, streaming each worksheet through an
 * OpenXmlWriter rather than building it in memory. CreateExcelDocument writes a whole workbook
 * from a typed sequence in one call. The library path works in steps: CreateDocument or
 * OpenDocument, then a CreateNewWorkSheetPartForLibrary method, then WriteColumnsInSheet for the
 * header and WriteRowsInSheet for the data, then Dispose. Those steps share state in fields,
 * chiefly the current writer, the next row number and the next sheet id, so they must run in that
 * order on one instance. When a sheet fills up, WriteIntoAnotherSheet closes it and continues in a
 * new one, and every cell takes its look from the stylesheet that CreateStylesheet builds.
 */
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Linq.Expressions;
using System.IO;
using System.Globalization;
using System.Security;
using System.Xml;


namespace Pelvera.SPArchiver.Core.Export
{
    /// <summary>
    /// The fields below carry state between the library-path calls, so one instance works on one
    /// output file at a time.
    /// </summary>
    internal class XlsxMetadataExtractor : IDisposable
    {
        /// <summary>
        /// Package opened by CreateDocument or OpenDocument; CloseDocument and Dispose save and
        /// close it.
        /// </summary>
        private SpreadsheetDocument _newDocument;
        /// <summary>
        /// Workbook part of that package; the CreateNewWorkSheetPartForLibrary methods add nothing
        /// while it is null.
        /// </summary>
        internal WorkbookPart _workBookPart;
        /// <summary>
        /// Writer of the sheet being filled. Each newly added sheet replaces it, and
        /// WriteColumnsInSheet, WriteRowsInSheet and Dispose all write through it.
        /// </summary>
        internal OpenXmlWriter _writer;
        /// <summary>
        /// Writers keyed by list id, filled only by the Guid overload of
        /// CreateNewWorkSheetPartForLibrary; TryAdd keeps the first writer stored for a given id.
        /// </summary>
        internal ConcurrentDictionary<Guid, OpenXmlWriter> _openxmlWriterCollection = new ConcurrentDictionary<Guid, OpenXmlWriter>();
        /// <summary>
        /// 1-based row number, as in A1 references, at which the next header or data row is
        /// written. It advances after each row and goes back to 1 when a sheet is added to existing
        /// Sheets.
        /// </summary>
        internal uint rowIndex = 1;
        /// <summary>
        /// Id given to the next added sheet. The Guid and Append methods increment it, the string
        /// overload recomputes it from the sheet count, and CreateExcelDocument increments it on
        /// overflow, so the value carries across calls on one instance.
        /// </summary>
        internal uint sheetId = 1;
        /// <summary>
        /// First row of the data area of the current sheet; WriteIntoAnotherSheet sets it to 3 for
        /// each new sheet.
        /// </summary>
        internal uint startIndex = 3;
        /// <summary>
        /// 1048576 is the largest row number a worksheet in this format can hold; reaching it is
        /// what starts a new sheet.
        /// </summary>
        internal const long rowsPerIndex = 1048576;
        /// <summary>
        /// Path used by CreateDocument, OpenDocument, CreateExcelDocument and the File.Exists
        /// check. The public constructor leaves it empty, so it has to be assigned before any of
        /// those calls.
        /// </summary>
        internal string _fileName = "";
        /// <summary>
        /// Lock object taken by WriteIntoAnotherSheet. WriteRowsInSheet locks _syncObject instead,
        /// so the two methods do not exclude each other.
        /// </summary>
        public object test = new object();

        /// <summary>
        /// Constructor for XlsxMetadataExtractor
        /// </summary>
        /// <param name="fileName"></param>
        private XlsxMetadataExtractor(string fileName)
        {
            _fileName = fileName;
        }

        public XlsxMetadataExtractor()
        {
        }


        /// <summary>
        /// Taken around each row in WriteRowsInSheet, so concurrent calls cannot interleave cells
        /// within one row.
        /// </summary>
        private object _syncObject = new object();
        /// <summary>
        /// Key that CreateStylesheet looks up to choose the colour of fill 3, which cell formats 2,
        /// 8 and 11 use.
        /// </summary>
        private string rowColor = string.Empty;
        /// <summary>
        /// Key that CreateStylesheet looks up to choose the colour of fill 2, which cell format 1,
        /// the header style, uses.
        /// </summary>
        private string headerColor = string.Empty;

        /// <summary>
        /// Creates document in the specified file
        /// </summary>
        /// <returns></returns>
        internal bool CreateDocument()
        {
            // Any failure, such as a path that cannot be written, is reported through the false
            // result rather than thrown.
            bool res = true;
            try
            {
                // autoSave true makes the package write its parts back when it is closed.
                _newDocument = SpreadsheetDocument.Create(_fileName, SpreadsheetDocumentType.Workbook, true);
                // The Workbook root has to exist before the sheet-adding methods can find or
                // append its Sheets element.
                _workBookPart = _newDocument.AddWorkbookPart();
                _workBookPart.Workbook = new Workbook();
            }
            catch
            {
                res = false;
            }
            return res;
        }

        /// <summary>
        /// Opens the excel document in read-write mode
        /// </summary>
        internal void OpenDocument()
        {
            try
            {
                // Opens an existing file for editing. Unlike CreateDocument, errors propagate to
                // the caller.
                _newDocument = SpreadsheetDocument.Open(_fileName, true);
                // Reusing the file's own workbook part lets the sheet-adding methods append after
                // the sheets already there.
                _workBookPart = _newDocument.WorkbookPart;
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        #region Methods to create an xlsx document



        /// <summary>
        /// Creates a new excel document for update
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="worksheetName">Name of the default worksheet</param>
        /// <param name="enumerable">List of data to be written in the excel</param>
        public void CreateExcelDocument<T>(string worksheetName, IEnumerable<T> enumerable)
        {

            try
            {
                // An exception here, such as one from a null name, is swallowed and the name is
                // used unchanged.
                try
                {
                    // Keeps at most 30 characters; a 40-character name keeps its first 30.
                    // Overflow sheets later append the sheet id to this shortened name.
                    if (worksheetName.Length >= 30)
                    {
                        worksheetName = worksheetName.Substring(0, 30);
                    }
                }
                catch (Exception ex)
                {
                }
                // This local package is separate from _newDocument and is closed by the using
                // block. The method leaves _newDocument and _workBookPart untouched, but it reads
                // and increments the sheetId field.
                using (SpreadsheetDocument xlWorkbook = SpreadsheetDocument.Create(_fileName, SpreadsheetDocumentType.Workbook))
                {
                    // Column order follows the property order that TypeDescriptor returns for T,
                    // and each property's DisplayName becomes its column header.
                    PropertyDescriptorCollection props = TypeDescriptor.GetProperties(typeof(T));

                    try
                    {
                        WorkbookPart workbookPart = xlWorkbook.AddWorkbookPart();
                        workbookPart.Workbook = new Workbook();
                        // The worksheet part is created first because the Sheet entry needs its
                        // relationship id.
                        WorksheetPart worksheetPart = workbookPart.AddNewPart<WorksheetPart>();
                        // Add Sheets to the Workbook.
                        Sheets sheets = xlWorkbook.WorkbookPart.Workbook.AppendChild<Sheets>(new Sheets());

                        // Append a new worksheet and associate it with the workbook.
                        Sheet sheet = new Sheet()
                        {
                            Id = xlWorkbook.WorkbookPart.GetIdOfPart(worksheetPart),
                            SheetId = sheetId,
                            Name = worksheetName
                        };
                        sheets.Append(sheet);

                        // The stylesheet is in place before any cell is written, so the style
                        // indexes 1 and 5 used below resolve to real formats.
                        WorkbookStylesPart stylesheetPart = workbookPart.AddNewPart<WorkbookStylesPart>();
                        stylesheetPart.Stylesheet = CreateStylesheet();
                        // Saving writes the stylesheet into its part now; later cells refer to it
                        // only by index.
                        stylesheetPart.Stylesheet.Save();

                        string value = "";
                        int columnCount = props.Count;
                        // Letters are computed once per column and reused for every row; three
                        // properties give A, B and C.
                        string[] columnAlphabet = new string[columnCount];
                        for (int i = 0; i < columnCount; i++)
                        {
                            columnAlphabet[i] = GetExcelColumnName(i);
                        }
                        OpenXmlWriter writer;

                        AutoFilter autoFilter = null;

                        // From here the sheet XML is streamed in schema order: Worksheet, Columns,
                        // SheetData, then AutoFilter after SheetData closes.
                        writer = OpenXmlWriter.Create(worksheetPart);

                        writer.WriteStartElement(new Worksheet());
                        writer.WriteStartElement(new Columns());
                        // One Column element spanning columns 1 to 16384, the last column a sheet
                        // can have, gives every column a custom width of 30.
                        List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();
                        attributes.Add(new OpenXmlAttribute("Min", null, "1"));
                        attributes.Add(new OpenXmlAttribute("Max", null, "16384"));
                        attributes.Add(new OpenXmlAttribute("Width", null, "30.00"));
                        attributes.Add(new OpenXmlAttribute("CustomWidth", null, "1"));
                        writer.WriteStartElement(new Column(), attributes);
                        writer.WriteEndElement();
                        writer.WriteEndElement();


                        writer.WriteStartElement(new SheetData());
                        // Row 3 holds a single caption cell in A3 with style 5, the bold 16-point
                        // font. Rows 1 and 2 stay empty, and the header follows at row 4.
                        writer.WriteStartElement(new Row { RowIndex = (UInt32)(3) });
                        value = "Document";
                        AppendTextCell(GetExcelColumnName(0) + 3, value, writer,5);
                        writer.WriteEndElement();

                        double dbl = 0;
                        long lng = 0;
                        bool columnHeaderInsertFlag = true;
                        // These locals shadow the rowIndex and startIndex fields, so this method
                        // does not move the library path's row counter.
                        int rowIndex = 4;
                        int index = 0;
                        // A null sequence yields a sheet with only the caption row and no filter.
                        if (enumerable != null)
                        {
                            int startIndex = rowIndex;

                            foreach (T item in enumerable)
                            {
                                // Checked before each item, so the item that would land past row
                                // 1048576 goes to a freshly started sheet instead.
                                if (rowIndex > rowsPerIndex)
                                {
                                    // Ends SheetData first, because the AutoFilter element has to
                                    // follow it.
                                    writer.WriteEndElement();

                                    // write the auto filter element...
                                    if (autoFilter != null)
                                    {
                                        writer.WriteStartElement(autoFilter);
                                        writer.WriteEndElement();
                                    }

                                    writer.Close();

                                    // Add a worksheet to the workbook
                                    sheetId++;
                                    // The new sheet is named after the base name plus its id; base
                                    // "Items" with sheetId 2 gives "Items2".
                                    WorksheetPart newWorksheetPart = workbookPart.AddNewPart<WorksheetPart>();
                                    Sheets theSheets = xlWorkbook.WorkbookPart.Workbook.GetFirstChild<Sheets>();
                                    Sheet newSheet = new Sheet()
                                    {
                                        Id = xlWorkbook.WorkbookPart.GetIdOfPart(newWorksheetPart),
                                        SheetId = sheetId,
                                        Name = worksheetName + sheetId,
                                    };
                                    theSheets.Append(newSheet);

                                    writer = OpenXmlWriter.Create(newWorksheetPart);
                                    writer.WriteStartElement(new Worksheet());
                                    writer.WriteStartElement(new Columns());

                                    List<OpenXmlAttribute> attributes2 = new List<OpenXmlAttribute>();
                                    attributes2.Add(new OpenXmlAttribute("Min", null, "1"));
                                    attributes2.Add(new OpenXmlAttribute("Max", null, "16384"));
                                    attributes2.Add(new OpenXmlAttribute("Width", null, "30.00"));
                                    attributes2.Add(new OpenXmlAttribute("CustomWidth", null, "1"));
                                    writer.WriteStartElement(new Column(), attributes2);
                                    writer.WriteEndElement();

                                    writer.WriteEndElement();
                                    writer.WriteStartElement(new SheetData());
                                    // Overflow sheets have no caption row, so their header goes at
                                    // row 3 and the filter range restarts there.
                                    startIndex = 3;
                                    rowIndex = startIndex;
                                    columnHeaderInsertFlag = true;
                                }

                                // The filter range runs from the first column at startIndex to the
                                // last column at the row this item is written to, and it is rebuilt
                                // for every item. With 5 properties, startIndex 4 and one item it is "A4:E5".
                                autoFilter = new AutoFilter() { Reference = (string.Concat(string.Concat(columnAlphabet.First().ToString() + startIndex, ":"), columnAlphabet.Last().ToString() + (columnHeaderInsertFlag ? rowIndex + 1 : rowIndex).ToString())) ?? "" };

                                // The header row is written once per sheet, just before that
                                // sheet's first data row.
                                if (columnHeaderInsertFlag == true)
                                {
                                    writer.WriteStartElement(new Row { RowIndex = (UInt32)(rowIndex) });
                                    for (int i = 0; i < columnCount; i++)
                                    {
                                        value = props[i].DisplayName.ToString();
                                        AppendTextCell(columnAlphabet[i] + rowIndex.ToString(), value, writer,1);
                                    }
                                    // The header uses up a row, so the item itself goes one row
                                    // below it.
                                    rowIndex = rowIndex + 1;
                                    writer.WriteEndElement();
                                    columnHeaderInsertFlag = false;
                                }

                                if (rowIndex > 0)
                                {

                                    // Each property becomes one cell, in the same column order as
                                    // the header.
                                    writer.WriteStartElement(new Row { RowIndex = (UInt32)(rowIndex) });
                                    for (int i = 0; i < columnCount; i++)
                                    {
                                        PropertyDescriptor p = props[i];
                                        // A null property value becomes an empty text cell.
                                        if (props[p.Name.ToString()].GetValue(item) == null)
                                        {
                                            value = "";
                                        }
                                        else
                                            value = props[p.Name.ToString()].GetValue(item).ToString();

                                        dbl = 0;
                                        // A value that parses as a double under the current
                                        // culture becomes a numeric cell written in invariant
                                        // form; "1e3", for example, is stored as 1000. Anything
                                        // else stays text.
                                        if (double.TryParse(value, out dbl) || long.TryParse(value, out lng))
                                        {
                                            value = dbl.ToString(CultureInfo.InvariantCulture);
                                            AppendNumericCell(columnAlphabet[i] + rowIndex.ToString(), value, writer, 0);
                                        }
                                        else
                                        {
                                            AppendTextCell(columnAlphabet[i] + rowIndex.ToString(), value, writer, 0);
                                        }
                                    }
                                    writer.WriteEndElement();

                                    rowIndex = rowIndex + 1;
                                    index++;
                                }
                            }

                        }

                        // Closes the last sheet's SheetData. The final filter range covers that
                        // sheet's header and all of its rows.
                        writer.WriteEndElement();
                        // write the auto filter element...
                        if (autoFilter != null)
                        {
                            // Written after SheetData, as the schema requires.
                            writer.WriteStartElement(autoFilter);
                            writer.WriteEndElement();
                        }

                        // The writer is closed before the workbook is saved so the sheet part
                        // holds complete XML.
                        writer.Close();

                        xlWorkbook.WorkbookPart.Workbook.Save();
                        xlWorkbook.Close();
                    }
                    catch (Exception ex)
                    {
                        throw;
                    }
                }
            }
            catch (Exception ex)
            {
                throw;
            }
        }
        #endregion

        #region General functions to write metadata into xlsx file

        /// <summary>
        /// Closes the open document
        /// </summary>
        internal void CloseDocument()
        {
            // Does nothing when no document was created or opened. It does not touch _writer,
            // which must already be closed so the sheet part is complete.
            if (_newDocument != null)
            {
                _newDocument.WorkbookPart.Workbook.Save();
                _newDocument.Close();
            }
        }

        /// <summary>
        /// Closes the writer
        /// </summary>
        internal void CloseWriter()
        {
            // Writes no end elements before closing, unlike Dispose.
            if (_writer != null)
            {
                _writer.Close();
                _writer.Dispose();
            }
        }

        /// <summary>
        /// Creates a new excel document with default worksheet for update
        /// </summary>
        /// <param name="LibraryName">Name of the default worksheet</param>
        /// <param name="fields">List of column names to be written in the excel</param>
        internal void CreateConsolidatedMetadataFileForLibrary(string LibraryName, List<string> fields)
        {
            try
            {
                // Only a new file is set up here: document, first sheet and header row. For an
                // existing file nothing happens, and any exception is swallowed.
                if (!(File.Exists(_fileName)))
                {
                    CreateDocument();
                    // The order matters: this call sets the _writer and rowIndex that
                    // WriteColumnsInSheet uses next.
                    CreateNewWorkSheetPartForLibrary(LibraryName);
                    WriteColumnsInSheet(fields);
                }
            }
            catch (Exception ex)
            {
            }

        }

        //creates a new worksheet part
        internal void CreateNewWorkSheetPartForLibrary(string workSheetName, Guid ListId)
        {
            try
            {
                // Without a workbook part nothing is added; every exception in this method is
                // swallowed.
                if (_workBookPart != null)
                {

                    WorksheetPart NewWorksheetPart = _workBookPart.AddNewPart<WorksheetPart>();
                    Sheets theSheets = null;

                    // Append a new worksheet to existing worksheet and associate it with the workbook.
                    if (_workBookPart.Workbook.Sheets != null)
                    {
                        // When the workbook already has sheets, the new one starts at row 1 with
                        // the next id, and the previous sheet's writer is closed before its
                        // replacement is created.
                        theSheets = _workBookPart.Workbook.GetFirstChild<Sheets>();
                        rowIndex = 1;
                        sheetId++;
                        CloseWriter();
                    }
                    else
                        theSheets = _workBookPart.Workbook.AppendChild<Sheets>(new Sheets());

                    // A stylesheet is added only when the workbook lacks one, so an opened file
                    // keeps its own styles and their indexes.
                    if (_workBookPart.WorkbookStylesPart == null || _workBookPart.WorkbookStylesPart.Stylesheet == null)
                    {
                        WorkbookStylesPart stylesheetPart = _workBookPart.AddNewPart<WorkbookStylesPart>();
                        stylesheetPart.Stylesheet = CreateStylesheet();
                        stylesheetPart.Stylesheet.Save();
                    }

                    // The Sheet entry ties the workbook's sheet list to the new part through its
                    // relationship id.
                    Sheet newSheet = new Sheet()
                    {
                        Id = _workBookPart.GetIdOfPart(NewWorksheetPart),
                        SheetId = sheetId,
                        Name = workSheetName
                    };
                    theSheets.Append(newSheet);

                    // The new writer replaces _writer. Columns and an open SheetData are written
                    // so rows can follow straight away.
                    _writer = OpenXmlWriter.Create(NewWorksheetPart);

                    _writer.WriteStartElement(new Worksheet());
                    _writer.WriteStartElement(new Columns());


                    List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();
                    attributes.Add(new OpenXmlAttribute("Min", null, "1"));
                    attributes.Add(new OpenXmlAttribute("Max", null, "16384"));
                    attributes.Add(new OpenXmlAttribute("Width", null, "30.00"));
                    attributes.Add(new OpenXmlAttribute("CustomWidth", null, "1"));
                    _writer.WriteStartElement(new Column(), attributes);
                    _writer.WriteEndElement();
                    _writer.WriteEndElement();

                    _writer.WriteStartElement(new SheetData());

                    // Registers the writer under the list id; if the id is already present, the
                    // earlier writer stays.
                    _openxmlWriterCollection.TryAdd(ListId, _writer);
                }
            }
            catch (Exception e)
            {
            }
        }

        /// <summary>
        /// Returns false when the workbook at Url already has a worksheet with exactly this name
        /// (the match is case-sensitive). It returns true when there is no such sheet or when
        /// anything fails, including Excel being unavailable.
        /// </summary>
        internal bool CheckCondition(string Url, string sheetname)
        {
            bool flag = true;
            try
            {
                Microsoft.Office.Interop.Excel.Application excelApp;
                Type type;
                var g = typeof(Microsoft.Office.Interop.Excel.Application).GUID;
                // Creates the Excel Application from its COM ProgID. Excel must therefore be
                // installed on the machine.
                type = System.Type.GetTypeFromProgID("Excel.Application");
                excelApp = (Microsoft.Office.Interop.Excel.Application)Activator.CreateInstance(type);
                // Excel opens the file by itself, so Url must be a path Excel can open; the
                // package held by this instance plays no part.
                var workbook = excelApp.Workbooks.Open(Url);
                foreach (Microsoft.Office.Interop.Excel.Worksheet worksheet in workbook.Worksheets)
                {
                    if (worksheet.Name == sheetname)
                    {
                        flag = false;
                        ((Microsoft.Office.Interop.Excel._Workbook)workbook).Close();
                        return flag;
                    }
                }
                ((Microsoft.Office.Interop.Excel._Workbook)workbook).Close();
                return flag;
            }
            catch (Exception e)
            {
                flag = true;
            }
            return flag;


        }

        //creates a new worksheet part
        internal bool CreateNewWorkSheetPartForLibrary(string workSheetName)
        {
            // Returns false for an empty name, for a name already in the workbook, or on any
            // exception. Otherwise it returns true, including when there is no workbook part and
            // nothing is added.
            bool result = true;
            try
            {
                // TrimEnd removes every trailing '0', not just one, so "Docs100" becomes "Docs1".
                // An empty name throws here and yields false.
                if (workSheetName[workSheetName.Length - 1] == '0')
                {
                    workSheetName = workSheetName.TrimEnd(workSheetName[workSheetName.Length - 1]);
                }
                if (_workBookPart != null)
                {

                    WorksheetPart NewWorksheetPart = _workBookPart.AddNewPart<WorksheetPart>();
                    Sheets theSheets = null;

                    // Append a new worksheet to existing worksheet and associate it with the workbook.
                    if (_workBookPart.Workbook.Sheets != null)
                    {
                        theSheets = _workBookPart.Workbook.GetFirstChild<Sheets>();
                        rowIndex = 1;
                        // The id is the sheet count plus one, so two existing sheets give id 3.
                        // This overload does not close the previous writer.
                        sheetId = (uint)theSheets.Count() + 1;
                    }
                    else
                        theSheets = _workBookPart.Workbook.AppendChild<Sheets>(new Sheets());

                    if (_workBookPart.WorkbookStylesPart == null || _workBookPart.WorkbookStylesPart.Stylesheet == null)
                    {
                        WorkbookStylesPart stylesheetPart = _workBookPart.AddNewPart<WorkbookStylesPart>();
                        stylesheetPart.Stylesheet = CreateStylesheet();
                        stylesheetPart.Stylesheet.Save();
                    }

                    // Exact, case-sensitive comparison against every existing sheet name; a match
                    // returns false before any Sheet entry or writer is created.
                    for (int i = 0; i < theSheets.ChildElements.Count; i++)
                    {
                        if ((string)(theSheets.ChildElements[i] as Sheet).Name == workSheetName)
                        {
                            result = false;
                            return result;
                        }
                    }

                    Sheet newSheet = new Sheet()
                    {
                        Id = _workBookPart.GetIdOfPart(NewWorksheetPart),
                        SheetId = sheetId,
                        Name = workSheetName
                    };
                    
                    theSheets.Append(newSheet);

                    // The new writer replaces _writer, and SheetData is left open for
                    // WriteColumnsInSheet and WriteRowsInSheet.
                    _writer = OpenXmlWriter.Create(NewWorksheetPart);

                    _writer.WriteStartElement(new Worksheet());
                    _writer.WriteStartElement(new Columns());


                    List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();
                    attributes.Add(new OpenXmlAttribute("Min", null, "1"));
                    attributes.Add(new OpenXmlAttribute("Max", null, "16384"));
                    attributes.Add(new OpenXmlAttribute("Width", null, "30.00"));
                    attributes.Add(new OpenXmlAttribute("CustomWidth", null, "1"));
                    _writer.WriteStartElement(new Column(), attributes);
                    _writer.WriteEndElement();
                    _writer.WriteEndElement();

                    _writer.WriteStartElement(new SheetData());
                }
            }
            catch (Exception ex)
            {
                result = false;
            }
            return result;
        }
        //creates a new worksheet part
        internal void CreateNewWorkSheetPartForLibraryAppend(string workSheetName)
        {
            try
            {
                // Works like the Guid overload but neither closes the previous writer nor
                // registers the new one; exceptions are swallowed.
                if (_workBookPart != null)
                {

                    WorksheetPart NewWorksheetPart = _workBookPart.AddNewPart<WorksheetPart>();
                    Sheets theSheets = null;

                    // Append a new worksheet to existing worksheet and associate it with the workbook.
                    if (_workBookPart.Workbook.Sheets != null)
                    {
                        theSheets = _workBookPart.Workbook.GetFirstChild<Sheets>();
                        rowIndex = 1;
                        // The id is incremented rather than recomputed, so it relies on sheetId
                        // still matching the last sheet added through this instance.
                        sheetId++;
                    }
                    else
                        theSheets = _workBookPart.Workbook.AppendChild<Sheets>(new Sheets());

                    if (_workBookPart.WorkbookStylesPart == null || _workBookPart.WorkbookStylesPart.Stylesheet == null)
                    {
                        WorkbookStylesPart stylesheetPart = _workBookPart.AddNewPart<WorkbookStylesPart>();
                        stylesheetPart.Stylesheet = CreateStylesheet();
                        stylesheetPart.Stylesheet.Save();
                    }

                    Sheet newSheet = new Sheet()
                    {
                        Id = _workBookPart.GetIdOfPart(NewWorksheetPart),
                        SheetId = sheetId,
                        Name = workSheetName
                    };
                    theSheets.Append(newSheet);

                    _writer = OpenXmlWriter.Create(NewWorksheetPart);

                    _writer.WriteStartElement(new Worksheet());
                    _writer.WriteStartElement(new Columns());


                    List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();
                    attributes.Add(new OpenXmlAttribute("Min", null, "1"));
                    attributes.Add(new OpenXmlAttribute("Max", null, "16384"));
                    attributes.Add(new OpenXmlAttribute("Width", null, "30.00"));
                    attributes.Add(new OpenXmlAttribute("CustomWidth", null, "1"));
                    _writer.WriteStartElement(new Column(), attributes);
                    _writer.WriteEndElement();
                    _writer.WriteEndElement();

                    _writer.WriteStartElement(new SheetData());
                }
            }
            catch (Exception e)
            {
            }
        }

        /// <summary>
        /// Creates another worksheet when the row limit of worksheet is reached.
        /// This functions should be called before writing a row into the worksheet.
        /// Writes the column header on the first row of the new worksheet
        /// </summary>
        /// <param name="worksheetName">Name to be given to the new worksheet</param>
        /// <param name="fields">List of column names</param>
        /// <param name="rowIndex">Current row index of the previous worksheet</param>
        /// <param name="_writer">Writer of the previous worksheet</param>
        public void WriteIntoAnotherSheet(string worksheetName, List<string> fields, ref uint rowIndex, ref OpenXmlWriter _writer)
        {
            // The check and the whole sheet switch run under the test lock, so concurrent callers
            // switch sheets one at a time.
            lock (test)
            {
                // Below the limit nothing happens: rowIndex 1048575 keeps the current sheet, while
                // 1048576 starts a new one, so the switch happens before that last row is written.
                if (rowIndex >= rowsPerIndex)
                {
                    // Ends SheetData before the writer is closed; the Worksheet element is left to
                    // the close.
                    _writer.WriteEndElement();
                    _writer.Close();

                    //Creating new worksheet
                    sheetId++;
                    // The new sheet is named after the base name plus the new id; "Docs" with
                    // sheetId going from 1 to 2 gives "Docs2".
                    WorksheetPart newWorksheetPart = _workBookPart.AddNewPart<WorksheetPart>();
                    Sheets theSheets = _workBookPart.Workbook.GetFirstChild<Sheets>();
                    Sheet newSheet = new Sheet()
                    {
                        Id = _workBookPart.GetIdOfPart(newWorksheetPart),
                        SheetId = sheetId,
                        Name = worksheetName + sheetId,
                    };
                    theSheets.Append(newSheet);

                    // The parameters shadow the fields of the same names, so the new writer
                    // reaches the caller only through the ref argument.
                    _writer = OpenXmlWriter.Create(newWorksheetPart);
                    _writer.WriteStartElement(new Worksheet());
                    _writer.WriteStartElement(new Columns());

                    List<OpenXmlAttribute> attributes2 = new List<OpenXmlAttribute>();
                    attributes2.Add(new OpenXmlAttribute("Min", null, "1"));
                    attributes2.Add(new OpenXmlAttribute("Max", null, "16384"));
                    attributes2.Add(new OpenXmlAttribute("Width", null, "30.00"));
                    attributes2.Add(new OpenXmlAttribute("CustomWidth", null, "1"));
                    _writer.WriteStartElement(new Column(), attributes2);
                    _writer.WriteEndElement();
                    _writer.WriteEndElement();

                    _writer.WriteStartElement(new SheetData());


                    //Write the column headers in the sheet
                    rowIndex = 3;
                    // rowIndex here is the ref parameter, but WriteColumnsInSheet reads the
                    // instance fields _writer and rowIndex. The header therefore lands in the new
                    // sheet at row 3 only when the caller passed those fields by ref.
                    startIndex = rowIndex;
                    WriteColumnsInSheet(fields);
                }
            }
        }

        /// <summary>
        /// Writes the column names in the worksheet
        /// </summary>
        /// <param name="fields">List of column names to be written</param>
        internal OpenXmlWriter WriteColumnsInSheet(List<string> fields)
        {
            try
            {

                // Writes one header row at the field rowIndex through _writer and advances
                // rowIndex by one. If _writer is null, the exception is swallowed and null is
                // returned.
                int columnCount = fields.Count;

                string[] columnAlphabet = new string[columnCount];
                // Letters come from the column position, so column i always gets the same letter
                // in the header and in the data rows.
                for (int i = 0; i < columnCount; i++)
                {
                    columnAlphabet[i] = GetExcelColumnName(i);
                }

                _writer.WriteStartElement(new Row { RowIndex = (UInt32)rowIndex });
                for (int i = 0; i <= columnCount - 1; i++)
                {
                    // DecodeName turns escaped sequences of the form _xHHHH_ back into characters;
                    // "Due_x0020_Date" becomes "Due Date".
                    string passvalue = System.Xml.XmlConvert.DecodeName(fields[i]);
                    // An empty decoded name leaves its cell out, but later columns keep their
                    // letters because each letter comes from the index.
                    if (passvalue != "")
                    {
                        // Style 1 is the header format: bold font 1, the header fill and thin
                        // borders on all sides.
                        AppendTextCell(columnAlphabet[i] + rowIndex.ToString(), passvalue, _writer, 1);
                    }
                }
                _writer.WriteEndElement();
                rowIndex = rowIndex + 1; 
            }
            catch (Exception ex)
            {
            }

            return _writer;
        }

        /// <summary>
        /// Writes a row the the worksheet. Numeric values are written as numeric cells.
        /// </summary>
        /// <param name="fields">List of column names</param>
        /// <param name="data">Mapping of column names and its corressponding values</param>
        internal void WriteRowsInSheet(List<string> fields, Dictionary<string, Dictionary<string, string>> data)
        {
            try
            {
                // With no current writer nothing is written.
                if (_writer != null)
                {
                    int columnCount = fields.Count;

                    long lng = 0;
                    double dbl = 0;
                    string[] columnAlphabet = new string[columnCount];
                    for (int i = 0; i < columnCount; i++)
                    {
                        columnAlphabet[i] = GetExcelColumnName(i);
                    }

                    // Outer keys are not used. Each inner dictionary becomes one row, in the
                    // dictionary's enumeration order, and its values are matched to columns by
                    // field name.
                    foreach (KeyValuePair<string, Dictionary<string, string>> keyValue in data)
                    {
                        // Locking per row lets another thread add its rows between these rows,
                        // though never within one.
                        lock (_syncObject)
                        {
                            try
                            {

                                // A null inner dictionary writes no row and does not advance
                                // rowIndex.
                                if (keyValue.Value != null)
                                {
                                    _writer.WriteStartElement(new Row { RowIndex = (UInt32)rowIndex });
                                    Dictionary<string, string> values = keyValue.Value;
                                    for (int i = 0; i <= columnCount - 1; i++)
                                    {
                                        try
                                        {
                                            string passField = fields[i];
                                            // A field missing from the row throws here; the inner
                                            // catch skips only that cell, which stays blank.
                                            string value = values[passField];
                                            // The value is decoded the same way as the header
                                            // names.
                                            value = XmlConvert.DecodeName(value);
                                            // long is tried before double so that large integers
                                            // keep every digit. For example, "12345678901234567"
                                            // survives as a long but would be rounded as a double.
                                            // Digits with leading zeros stay text, e.g. "007".
                                            if (value != null && value.Length > 1 && value[0] == '0' && value.All(char.IsDigit))
                                            {
                                                AppendTextCell(columnAlphabet[i] + rowIndex.ToString(), value, _writer, 0);
                                            }
                                            else if (long.TryParse(value, out lng))
                                            {
                                                // Passing the value through long normalizes its
                                                // text, so "+42" is written as 42.
                                                value = lng.ToString();
                                                AppendNumericCell(columnAlphabet[i] + rowIndex.ToString(), value, _writer, 0);
                                            }
                                            else
                                            if (double.TryParse(value, out dbl))
                                            {
                                                // Non-integers such as "3.25" are parsed under the
                                                // current culture and written with a dot separator,
                                                // which the file's number cells use.
                                                value = dbl.ToString(CultureInfo.InvariantCulture);
                                                AppendNumericCell(columnAlphabet[i] + rowIndex.ToString(), value, _writer, 0);
                                            }
                                            else
                                            {
                                                AppendTextCell(columnAlphabet[i] + rowIndex.ToString(), value, _writer, 0);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                        }
                                    }
                                    // The row element already carries its number, so advancing
                                    // rowIndex before closing it does not change the output.
                                    rowIndex = rowIndex + 1;
                                    _writer.WriteEndElement();
                                }
                            }
                            catch (Exception ex)
                            {
                                // An error outside a single cell shows a message box, and
                                // processing continues with the next row.
                                MessageBox.Show("Inner Exception in Xlsx Metadata Extractor");
                            }

                        }
                    }
                }
            }
            catch (Exception ex)
            {

            }
        }


        /// <summary>
        /// Builds the one stylesheet the workbook uses. The style numbers passed to the Append*Cell
        /// methods are positions in the CellFormats list built here, so changing the append order
        /// changes how every cell looks.
        /// </summary>
        public Stylesheet CreateStylesheet()
        {
            // https://msdn.microsoft.com/en-us/library/documentformat.openxml.spreadsheet.aspx
            Stylesheet stylesheet = new Stylesheet() { MCAttributes = new MarkupCompatibilityAttributes() { Ignorable = "x14ac" } };
            // mc and x14ac are declared and x14ac is marked ignorable, so readers that do not know
            // that namespace can skip it.
            stylesheet.AddNamespaceDeclaration("mc", "http://schemas.openxmlformats.org/markup-compatibility/2006");
            stylesheet.AddNamespaceDeclaration("x14ac", "http://schemas.microsoft.com/office/spreadsheetml/2009/9/ac");

            //Fonts
            Fonts fonts = new Fonts() { Count = (UInt32Value)1U, KnownFonts = true };
            // Font ids follow the append order below: 0 the basic 11-point font, 1 bold for
            // headers, 2 bold underlined, 3, 7 and 8 bold with their own colours, 4 bold 16-point,
            // 5 20-point, and 6 15-point.
            Font fontBasic = new Font();
            FontSize fontSize = new FontSize() { Val = 11D };
            Color color = new Color() { Theme = (UInt32Value)1U };
            FontName fontName = new FontName() { Val = "Calibri" };
            FontFamilyNumbering fontFamilyNumbering = new FontFamilyNumbering() { Val = 2 };
            FontScheme fontScheme = new FontScheme() { Val = FontSchemeValues.Minor };

            Font fontHeader = new Font(new Bold(), new Color() { Theme = (UInt32Value)1U }, new FontName() { Val = "Calibri" }, new FontFamilyNumbering() { Val = 2 });
            Font font1 = new Font(new Bold(), new Underline(), new Color() { Rgb = "FF0070C0" }, new FontName() { Val = "Calibri" }, new FontFamilyNumbering() { Val = 2 });
            Font font2 = new Font(new Bold(), new Color() { Rgb = "FF404040" }, new FontName() { Val = "Calibri" }, new FontFamilyNumbering() { Val = 2 });
            Font font4 = new Font(new Bold(), new FontName() { Val = "Calibri" }, new FontFamilyNumbering() { Val = 2 }, new FontSize() { Val = 16 });
            Font font5 = new Font(new FontName() { Val = "Calibri" }, new FontFamilyNumbering() { Val = 2 }, new FontSize() { Val = 20 });
            Font font6 = new Font(new FontName() { Val = "Calibri" }, new FontFamilyNumbering() { Val = 2 }, new FontSize() { Val = 15 });
            Font font7 = new Font(new Bold(), new Color() { Rgb = "FFFFC000" }, new FontName() { Val = "Calibri" }, new FontFamilyNumbering() { Val = 2 });
            Font font8 = new Font(new Bold(), new Color() { Rgb = "FF00B050" }, new FontName() { Val = "Calibri" }, new FontFamilyNumbering() { Val = 2 });

            fontBasic.Append(fontSize);
            fontBasic.Append(color);
            fontBasic.Append(fontName);
            fontBasic.Append(fontFamilyNumbering);
            fontBasic.Append(fontScheme);

            fonts.Append(fontBasic);
            fonts.Append(fontHeader);
            fonts.Append(font1);
            fonts.Append(font2);
            fonts.Append(font4);
            fonts.Append(font5);
            fonts.Append(font6);
            fonts.Append(font7);
            fonts.Append(font8);

            //Fills

            Fills fills = new Fills() { Count = (UInt32Value)5U };

            // FillId = 0
            Fill fillBasic = new Fill();
            // Fills 0 and 1 are the none and gray125 patterns that the format expects at the start
            // of the list, so custom fills start at id 2.
            PatternFill patternFill = new PatternFill() { PatternType = PatternValues.None };
            fillBasic.Append(patternFill);

            Fill fillGray = new Fill();

            // FillId = 1
            PatternFill patternFillGray = new PatternFill() { PatternType = PatternValues.Gray125 };
            fillGray.Append(patternFillGray);

            // FillId = 2
            Fill fillHeader = new Fill();
            PatternFill patternFillHeader = new PatternFill() { PatternType = PatternValues.Solid };
            ForegroundColor foregroundColorHeader;
            // Chooses the header fill colour by exact string match against the keys below. A
            // non-null string outside the list takes the last else, and null takes the separate
            // default.
            if (headerColor != null)
            {
                if (headerColor== "#c80b070b")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb= "FFC80B07" };
                    foregroundColorHeader = foregroundColor1;
                }
                else
                if (headerColor == "#0b070b98")
                {
                    ForegroundColor foregroundColor2 = new ForegroundColor() { Rgb = "FF0B0798" };
                    foregroundColorHeader = foregroundColor2;
                }
                else
                if (headerColor == "#3d20e018")
                {
                    ForegroundColor foregroundColor3 = new ForegroundColor() { Rgb = "FF3D20E0" };
                    foregroundColorHeader = foregroundColor3;
                }
                else
                if (headerColor == "#b3e0e01e")
                {
                    ForegroundColor foregroundColor4 = new ForegroundColor() { Rgb = "FFB3E0E0" };
                    foregroundColorHeader = foregroundColor4;
                }
                else
                if (headerColor == "#11e0a4a2")
                {
                    ForegroundColor foregroundColor5 = new ForegroundColor() { Rgb = "FFE0A4A2" };
                    foregroundColorHeader = foregroundColor5;
                }
                else
                if (headerColor == "#ea5a5f1d")
                {
                    ForegroundColor foregroundColor6 = new ForegroundColor() { Rgb = "FFEA5A5F" };
                    foregroundColorHeader = foregroundColor6;
                }
                else
                if (headerColor == "#32def9dc")
                {
                    ForegroundColor foregroundColor7 = new ForegroundColor() { Rgb = "FF32DEF9" };
                    foregroundColorHeader = foregroundColor7;
                }
                else
                if (headerColor == "#32f9b052")
                {
                    ForegroundColor foregroundColor8 = new ForegroundColor() { Rgb = "FF32F9B0" };
                    foregroundColorHeader = foregroundColor8;
                }
                else
                if (headerColor == "#48c86d26")
                {
                    ForegroundColor foregroundColor9 = new ForegroundColor() { Rgb = "FF48C86D" };
                    foregroundColorHeader = foregroundColor9;
                }
                else
                if (headerColor == "#0d0f204a")
                {
                    ForegroundColor foregroundColor10 = new ForegroundColor() { Rgb = "FF0D0F20" };
                    foregroundColorHeader = foregroundColor10;
                }
                else
                if (headerColor == "#0e61993a")
                {
                    ForegroundColor foregroundColor11 = new ForegroundColor() { Rgb = "FF0E6199" };
                    foregroundColorHeader = foregroundColor11;
                }
                else
                if (headerColor == "#05a6310c")
                {
                    ForegroundColor foregroundColor12 = new ForegroundColor() { Rgb = "FF05A631" };
                    foregroundColorHeader = foregroundColor12;
                }
                else
                if (headerColor == "#a0e032e3")
                {
                    ForegroundColor foregroundColor13 = new ForegroundColor() { Rgb = "FFA0E032" };
                    foregroundColorHeader = foregroundColor13;
                }
                else
                if (headerColor == "#5086eb04")
                {
                    ForegroundColor foregroundColor14 = new ForegroundColor() { Rgb = "FF5086EB" };
                    foregroundColorHeader = foregroundColor14;
                }
                else
                if (headerColor == "#b5288805")
                {
                    ForegroundColor foregroundColor15 = new ForegroundColor() { Rgb = "FFB52888" };
                    foregroundColorHeader = foregroundColor15;
                }
                else
                if (headerColor == "#400936ea")
                {
                    ForegroundColor foregroundColor16 = new ForegroundColor() { Rgb = "FF400936" };
                    foregroundColorHeader = foregroundColor16;
                }
                else
                if (headerColor == "#b1d84730")
                {
                    ForegroundColor foregroundColor17 = new ForegroundColor() { Rgb = "FFB1D847" };
                    foregroundColorHeader = foregroundColor17;
                }
                else
                if (headerColor == "#44e0df25")
                {
                    ForegroundColor foregroundColor18 = new ForegroundColor() { Rgb = "FF44E0DF" };
                    foregroundColorHeader = foregroundColor18;
                }
                else
                if (headerColor == "#06b25b3e")
                {
                    ForegroundColor foregroundColor19 = new ForegroundColor() { Rgb = "FF06B25B" };
                    foregroundColorHeader = foregroundColor19;
                }
                else
                if (headerColor == "#016213ec")
                {
                    ForegroundColor foregroundColor20 = new ForegroundColor() { Rgb = "FF0162EC" };
                    foregroundColorHeader = foregroundColor20;
                }
                else
                if (headerColor == "#0b85459f")
                {
                    ForegroundColor foregroundColor21 = new ForegroundColor() { Rgb = "FF0B8545" };
                    foregroundColorHeader = foregroundColor21;
                }
                else
                if (headerColor == "#0eda3504")
                {
                    ForegroundColor foregroundColor22 = new ForegroundColor() { Rgb = "FF0EDA35" };
                    foregroundColorHeader = foregroundColor22;
                }
                else
                if (headerColor == "#8ef7fee3")
                {
                    ForegroundColor foregroundColor23 = new ForegroundColor() { Rgb = "FF8EF7FE" };
                    foregroundColorHeader = foregroundColor23;
                }
                else
                if (headerColor == "#e3fed619")
                {
                    ForegroundColor foregroundColor24 = new ForegroundColor() { Rgb = "FFE3FED6" };
                    foregroundColorHeader = foregroundColor24;
                }
                else
                if (headerColor == "#27349182")
                {
                    ForegroundColor foregroundColor25 = new ForegroundColor() { Rgb = "FF273491" };
                    foregroundColorHeader = foregroundColor25;
                }
                else
                if (headerColor == "#fee321c2")
                {
                    ForegroundColor foregroundColor26 = new ForegroundColor() { Rgb = "FFFEE321" };
                    foregroundColorHeader = foregroundColor26;
                }
                else
                if (headerColor == "#e372a1be")
                {
                    ForegroundColor foregroundColor27 = new ForegroundColor() { Rgb = "FFE372A1" };
                    foregroundColorHeader = foregroundColor27;
                }
                else
                if (headerColor == "#4ceb3b23")
                {
                    ForegroundColor foregroundColor28 = new ForegroundColor() { Rgb = "FF4CEB3B" };
                    foregroundColorHeader = foregroundColor28;
                }
                else
                if (headerColor == "#79794dfd")
                {
                    ForegroundColor foregroundColor29 = new ForegroundColor() { Rgb = "FF79794D" };
                    foregroundColorHeader = foregroundColor29;
                }
                else
                if (headerColor == "#55d57afa")
                {
                    ForegroundColor foregroundColor30 = new ForegroundColor() { Rgb = "FF55D57A" };
                    foregroundColorHeader = foregroundColor30;
                }
                else
                if (headerColor == "#2e60ecaf")
                {
                    ForegroundColor foregroundColor31 = new ForegroundColor() { Rgb = "FF2E60EC" };
                    foregroundColorHeader = foregroundColor31;
                }
                else
                if (headerColor == "#d20bd1c1")
                {
                    ForegroundColor foregroundColor32 = new ForegroundColor() { Rgb = "FFD20BD1" };
                    foregroundColorHeader = foregroundColor32;
                }
                else
                if (headerColor == "#ddb1b38d")
                {
                    ForegroundColor foregroundColor33 = new ForegroundColor() { Rgb = "FFDDB1B3" };
                    foregroundColorHeader = foregroundColor33;
                }
                else
                if (headerColor == "#ad1e3236")
                {
                    ForegroundColor foregroundColor34 = new ForegroundColor() { Rgb = "FFAD1E32" };
                    foregroundColorHeader = foregroundColor34;
                }
                else
                if (headerColor == "#db38d183")
                {
                    ForegroundColor foregroundColor35 = new ForegroundColor() { Rgb = "FFDB38D1" };
                    foregroundColorHeader = foregroundColor35;
                }
                else
                if (headerColor == "#7c6cd73b")
                {
                    ForegroundColor foregroundColor36 = new ForegroundColor() { Rgb = "FF7C6CD7" };
                    foregroundColorHeader = foregroundColor36;
                }
                else
                if (headerColor == "#82f30d41")
                {
                    ForegroundColor foregroundColor37 = new ForegroundColor() { Rgb = "FF82F30D" };
                    foregroundColorHeader = foregroundColor37;
                }
                else
                if (headerColor == "#51236e70")
                {
                    ForegroundColor foregroundColor38 = new ForegroundColor() { Rgb = "FF51236E" };
                    foregroundColorHeader = foregroundColor38;
                }
                else
                {
                    ForegroundColor foregroundColor39 = new ForegroundColor() { Rgb = "FF31859B" };
                    foregroundColorHeader = foregroundColor39;
                }
            }
            else
            {
                ForegroundColor foregroundColor40 = new ForegroundColor() { Rgb = "FF51236E" };
                foregroundColorHeader = foregroundColor40;
            }

            BackgroundColor backgroundColor1 = new BackgroundColor() { Indexed = (UInt32Value)64U };
            // The foreground colour is appended before the background because the PatternFill
            // schema puts fgColor first.
            patternFillHeader.Append(foregroundColorHeader);
            patternFillHeader.Append(backgroundColor1);

            fillHeader.Append(patternFillHeader);

            // FillId = 3
            Fill fillColumnHeader = new Fill();
            PatternFill patternFillColumnHeader = new PatternFill() { PatternType = PatternValues.Solid };

            ForegroundColor foregroundColorColumnHeader = new ForegroundColor();
            // Same lookup for rowColor, feeding fill 3, with its own default for unmatched
            // strings.
            if (rowColor != null)
            {
                if (rowColor == "#c80b070b")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFC80B07" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#0b070b98")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF0B0798" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#3d20e018")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF3D20E0" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#b3e0e01e")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFB3E0E0" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#11e0a4a2")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFE0A4A2" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#ea5a5f1d")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFEA5A5F" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#32def9dc")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF32DEF9" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#32f9b052")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF32F9B0" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#48c86d26")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF48C86D" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#0d0f204a")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF0D0F20" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#0e61993a")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF0E6199" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#05a6310c")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF05A631" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#a0e032e3")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFA0E032" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#5086eb04")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF5086EB" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#b5288805")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFB52888" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#400936ea")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF400936" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#b1d84730")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFB1D847" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#44e0df25")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF44E0DF" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#06b25b3e")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF06B25B" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#016213ec")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF0162EC" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#0b85459f")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF0B8545" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#0eda3504")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF0EDA35" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#8ef7fee3")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF8EF7FE" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#e3fed619")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFE3FED6" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#27349182")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF273491" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#fee321c2")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFFEE321" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#e372a1be")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFE372A1" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#4ceb3b23")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF4CEB3B" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#79794dfd")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF79794D" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#55d57afa")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF55D57A" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#2e60ecaf")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF2E60EC" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#d20bd1c1")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFD20BD1" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#ddb1b38d")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFDDB1B3" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#ad1e3236")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFAD1E32" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#db38d183")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFDB38D1" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#7c6cd73b")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF7C6CD7" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#82f30d41")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF82F30D" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                if (rowColor == "#51236e70")
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF51236E" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
                else
                {
                    ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FFDCE6F1" };
                    foregroundColorColumnHeader = foregroundColor1;
                }
            }
            else
            {
                ForegroundColor foregroundColor1 = new ForegroundColor() { Rgb = "FF51236E" };
                foregroundColorColumnHeader = foregroundColor1;
            }

            BackgroundColor backgroundColor2 = new BackgroundColor() { Rgb = "FF8496B0" };
            // The same fgColor-then-bgColor order applies here.
            patternFillColumnHeader.Append(foregroundColorColumnHeader);
            patternFillColumnHeader.Append(backgroundColor2);

            fillColumnHeader.Append(patternFillColumnHeader);


            // FillId = 4
            Fill fillContent = new Fill();
            PatternFill patternFillContnet = new PatternFill() { PatternType = PatternValues.Solid };
            ForegroundColor foregroundColorContent = new ForegroundColor() { Rgb = "FFDCE6F1" };
            BackgroundColor backgroundColor3 = new BackgroundColor() { Indexed = (UInt32Value)64U };
            patternFillContnet.Append(foregroundColorContent);
            patternFillContnet.Append(backgroundColor3);

            fillContent.Append(patternFillContnet);

            // Append order fixes the fill ids that the cell formats refer to: 0 none, 1 gray125, 2
            // header, 3 rowColor, 4 content.
            fills.Append(fillBasic);
            fills.Append(fillGray);
            fills.Append(fillHeader);
            fills.Append(fillColumnHeader);
            fills.Append(fillContent);

            //Borders

            Borders borders = new Borders() { Count = (UInt32Value)1U };

            Border border0 = new Border(new LeftBorder() { Style = BorderStyleValues.Thin },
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

            Border border2 = new Border(new LeftBorder() { Style = BorderStyleValues.Thick },
                    new RightBorder() { Style = BorderStyleValues.Thin });

            Border border3 = new Border(new RightBorder() { Style = BorderStyleValues.Thin });

            Border border4 = new Border(new LeftBorder() { Style = BorderStyleValues.Thick },
                    new RightBorder() { Style = BorderStyleValues.Thin },
                    new BottomBorder() { Style = BorderStyleValues.Thin });

            Border border5 = new Border(new RightBorder() { Style = BorderStyleValues.Thin },
                    new BottomBorder() { Style = BorderStyleValues.Thin });

            // Border ids follow this append order, not the variable names: id 0 is border1 (four
            // thin sides plus an empty diagonal), id 1 is border0 (four thin sides), and ids 2 to
            // 5 follow as appended.
            borders.Append(border1);
            borders.Append(border0);
            borders.Append(border2);
            borders.Append(border3);
            borders.Append(border4);
            borders.Append(border5);

            // CellStyleFormats
            CellStyleFormats cellStyleFormats = new CellStyleFormats() { Count = (UInt32Value)1U };

            CellFormat cellFormat0 = new CellFormat() { NumberFormatId = 0, FontId = 0, FillId = 0, BorderId = 0 };

            cellStyleFormats.Append(cellFormat0);

            // CellFormats
            CellFormats cellFormats = new CellFormats() { Count = (UInt32Value)4U };

            // Cell format ids are list positions. 0 is the default, 1 the header (font 1, fill 2,
            // border 1), 2 has fill 3 with no border, and 5 is the bold 16-point caption font; the
            // rest combine other fonts, fills and borders.
            CellFormat cellFormat0_0 = new CellFormat() { NumberFormatId = 0, FontId = 0, FillId = 0, BorderId = 0, FormatId = 0 };
            CellFormat cellFormat1 = new CellFormat() { NumberFormatId = 0, FontId = 1, FillId = 2, BorderId = 1, FormatId = 0, ApplyFill = true, ApplyBorder = true };
            CellFormat cellFormat2 = new CellFormat() { NumberFormatId = 0, FontId = 0, FillId = 3, BorderId = 0, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat3 = new CellFormat() { NumberFormatId = 0, FontId = 2, BorderId = 0, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat4 = new CellFormat() { NumberFormatId = 0, FontId = 3, BorderId = 0, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat5 = new CellFormat() { NumberFormatId = 0, FontId = 4, BorderId = 0, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat6 = new CellFormat() { NumberFormatId = 0, FontId = 6, BorderId = 0, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat7 = new CellFormat() { NumberFormatId = 0, FontId = 2, BorderId = 5, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat8 = new CellFormat() { NumberFormatId = 0, FontId = 0, FillId = 3, BorderId = 2, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat9 = new CellFormat() { NumberFormatId = 0, FontId = 7, FillId = 0, BorderId = 0, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat10 = new CellFormat() { NumberFormatId = 0, FontId = 0, BorderId = 5, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat11 = new CellFormat() { NumberFormatId = 0, FontId = 0, FillId = 3, BorderId = 4, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat12 = new CellFormat() { NumberFormatId = 0, FontId = 2, FillId = 0, BorderId = 3, FormatId = 0, ApplyFill = true };
            CellFormat cellFormat13 = new CellFormat() { NumberFormatId = 0, FontId = 8, FillId = 0, BorderId = 0, FormatId = 0, ApplyFont = true };


            cellFormats.Append(cellFormat0_0);
            cellFormats.Append(cellFormat1);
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

            // CellStyles
            CellStyles cellStyles = new CellStyles() { Count = (UInt32Value)1U };
            // The single Normal style points at cell style format 0, which every cell format here
            // inherits through FormatId 0.
            CellStyle cellStyle0 = new CellStyle() { Name = "Normal", FormatId = 0, BuiltinId = 0 };

            cellStyles.Append(cellStyle0);
            DifferentialFormats differentialFormats = new DifferentialFormats() { Count = (UInt32Value)0U };
            TableStyles tableStyles = new TableStyles() { Count = (UInt32Value)0U, DefaultTableStyle = "TableStyleMedium2", DefaultPivotStyle = "PivotStyleLight16" };

            StylesheetExtensionList stylesheetExtensionList = new StylesheetExtensionList();

            StylesheetExtension stylesheetExtension = new StylesheetExtension() { Uri = "{EB79DEF2-80B8-43e5-95BD-54CBDDF9020C}" };
            stylesheetExtensionList.Append(stylesheetExtension);

            // Children are appended in the order the stylesheet schema requires: fonts, fills,
            // borders, cell style formats, cell formats, cell styles, then the rest.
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
        /// Maps a 0-based column index to its letters: 0 gives "A", 25 "Z", 26 "AA", 27 "AB", 52
        /// "BA" and 701 "ZZ".
        /// </summary>
        internal string GetExcelColumnName(int columnIndex)
        {
            string result = "";
            try
            {
                //  Function to get column letter         
                if (columnIndex < 26)
                {
                    // 65 is the character code of 'A', so adding the index gives the letter
                    // directly.
                    return ((char)(65 + columnIndex)).ToString();
                }
                // Integer division picks the first letter and the remainder the second; the -1
                // makes 26 map to "A" rather than "B".
                char firstChar = (char)(65 + columnIndex / 26 - 1);
                char secondChar = (char)(65 + (columnIndex % 26));
                result = string.Format("{0}{1}", firstChar, secondChar);

            }
            catch (Exception ex)
            {

            }
            return result;
        }

        /// <summary>
        /// Writes one self-contained cell whose text is stored in the cell itself rather than in a
        /// shared string table, so no shared-string part is needed. Any write error is swallowed
        /// and the cell is skipped.
        /// </summary>
        internal static void AppendTextCell(string cellReference, string cellStringValue, OpenXmlWriter writer, int StyleIndex)
        {
            try
            {
                // Add a new Excel Cell to our Row 
                writer.WriteElement(new Cell()
                {
                    CellValue = new CellValue(cellStringValue),
                    CellReference = cellReference,
                    DataType = CellValues.String,
                    StyleIndex = (UInt32)StyleIndex
                });
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Writes the text as a number cell exactly as given, so callers pass a culture-invariant
        /// number such as "3.25".
        /// </summary>
        internal static void AppendNumericCell(string cellReference, string cellStringValue, OpenXmlWriter writer, int StyleIndex)
        {
            try
            {
                // Add a new Excel Cell to our Row 
                 writer.WriteElement(new Cell()
                {
                    CellValue = new CellValue(cellStringValue),
                    CellReference = cellReference,
                    DataType = CellValues.Number,
                    StyleIndex = (UInt32)StyleIndex
                });
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Date cells hold the text as given, and readers expect an ISO 8601 date string for this
        /// type.
        /// </summary>
        private static void AppendDateTimeCell(string cellReference, string cellStringValue, OpenXmlWriter writer, int StyleIndex)
        {
            try
            {
                writer.WriteElement(new Cell()
                {
                    CellValue = new CellValue(cellStringValue),
                    CellReference = cellReference,
                    DataType = CellValues.Date,
                    StyleIndex = (UInt32)StyleIndex
                });
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Boolean cells expect "1" or "0" as their value.
        /// </summary>
        private static void AppendBooleanCell(string cellReference, string cellStringValue, OpenXmlWriter writer, int StyleIndex)
        {
            try
            {
                writer.WriteElement(new Cell()
                {
                    CellValue = new CellValue(cellStringValue),
                    CellReference = cellReference,
                    DataType = CellValues.Boolean,
                    StyleIndex = (UInt32)StyleIndex
                });
            }
            catch (Exception ex)
            {
            }
        }


        #endregion

        #region IDisposable Members

        /// <summary>
        /// Finishes in the order writer, workbook, package: the writer is closed first so the sheet
        /// XML is complete before the workbook is saved and the package closed.
        /// </summary>
        public void Dispose()
        {
            if (_writer != null)
            {
                // Ends the element still open on the writer, which after the sheet-adding methods
                // and row writes is SheetData.
                _writer.WriteEndElement();
                _writer.Close();
                _writer.Dispose();
            }

            if (_workBookPart != null && _workBookPart.Workbook != null)
            {
                // Saving the workbook part records any Sheet entries added during this session
                // before the package closes.
                _workBookPart.Workbook.Save();
            }

            if (_newDocument != null)
            {
                _newDocument.Close();
            }
        }

        #endregion
    }
}
