/*
 * Streams list metadata into an xlsx workbook one row at a time through an OpenXmlWriter, instead
 * of building each worksheet in memory. Through IMetadataWriter, Open has the extractor create the
 * document, adds a worksheet part and writes the header row. WriteRows then appends data rows, and
 * Close ends the writer before the extractor closes the document. The extractor is shared state:
 * it holds the workbook part, the stylesheet factory, the column naming and the running sheetId.
 * When the row counter passes Excel's 1,048,576-row limit, the current sheet is ended and a new
 * numbered sheet with its own header starts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DocumentFormat.OpenXml;
using Pelvera.DocKIT.Core.Logging;
using System.IO;
using System.Xml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Pelvera.SharePoint.Core;

namespace ListMetadataCollator
{
    /// <summary>
    /// Calls must run as Open, then WriteRows any number of times, then Close, because _writer
    /// exists only after a worksheet part has been created.
    /// </summary>
    class XlsxFileWriter : IMetadataWriter
    {
        /// <summary>
        /// The streaming writer for the current worksheet part; it stays null until a worksheet
        /// part is created and is replaced when rows overflow into another sheet.
        /// </summary>
        OpenXmlWriter _writer;
        /// <summary>
        /// Keys used to look up each row's values; they match _displayfields by index, so header n
        /// sits over the values for key n.
        /// </summary>
        List<string> _fields;
        List<string> _displayfields;
        private XlsxMetadataExtractor _metadataExtractor;
        /// <summary>
        /// One-based number of the next row to write, used both as each Row's RowIndex and as the
        /// digits of each cell reference.
        /// </summary>
        private uint _rowIndex = 1;
        private string _workSheetName = string.Empty;
        /// <summary>
        /// Excel's per-sheet row maximum; once _rowIndex exceeds it, writing moves to a new sheet.
        /// </summary>
        private const long rowsPerIndex = 1048576;
        /// <summary>
        /// Suffix for overflow sheet names, so the second sheet is the base name followed by 2, the
        /// third by 3, and so on.
        /// </summary>
        private uint _sheetIndex = 1;
        /// <summary>
        /// Row where the header goes on sheets after the first; WriteIntoAnotherSheet sets it back
        /// to 3.
        /// </summary>
        internal uint startIndex = 3;
        
        /// <summary>
        /// XlsxFileWriter.
        /// </summary>
        internal XlsxFileWriter(string workSheetName, XlsxMetadataExtractor metadataExtractor, List<string> fields, List<string> DisplayFields)
        {
            // Open replaces the name and both lists, so the file-name constructor's empty lists
            // are only placeholders until then.
            _workSheetName = workSheetName;
            _metadataExtractor = metadataExtractor;
            _fields = fields;
            _displayfields = DisplayFields;

        }

        /// <summary>
        /// A writer for the workbook at fileName, its sheet named after the file.
        /// </summary>
        internal XlsxFileWriter(string fileName)
            : this(Path.GetFileNameWithoutExtension(fileName), new XlsxMetadataExtractor { _fileName = fileName }, new List<string>(), new List<string>())
        {
        }

        /// <summary>
        /// Adds a worksheet part, registers it in the workbook's Sheets list, makes sure a
        /// stylesheet exists, and leaves the writer inside an open Worksheet and SheetData so rows
        /// can follow. When the extractor has no workbook part nothing happens and _writer stays as
        /// it was.
        /// </summary>
        internal void CreateNewWorkSheetPartForLibrary()
        {
            try
            {
                if (_metadataExtractor._workBookPart != null)
                {
                    // Add a new worksheet part to the workbook part
                    WorksheetPart newWorksheetPart = _metadataExtractor._workBookPart.AddNewPart<WorksheetPart>();

                    // Check if the SheetData object in the Workbook is available.
                    Sheets sheets = null;
                    // If Sheets already exists, the header goes to startIndex (row 3 by default)
                    // and sheetId advances; otherwise a new Sheets element is appended and
                    // _rowIndex and sheetId keep their current values, so a fresh writer starts at
                    // row 1.
                    if (_metadataExtractor._workBookPart.Workbook.Sheets != null)
                    {
                        sheets = _metadataExtractor._workBookPart.Workbook.GetFirstChild<Sheets>();
                        _rowIndex = startIndex;
                        _metadataExtractor.sheetId++;
                    }
                    else
                    {
                        sheets = _metadataExtractor._workBookPart.Workbook.AppendChild<Sheets>(new Sheets());
                    }
                    // Check if the WorkbookStylesPart has stylesheet.If not add it.
                    if (_metadataExtractor._workBookPart.WorkbookStylesPart == null || _metadataExtractor._workBookPart.WorkbookStylesPart.Stylesheet == null)
                    {
                        // The stylesheet has to exist because header cells use style index 1 and
                        // data cells use style index 0.
                        WorkbookStylesPart workbookStylesPart = _metadataExtractor._workBookPart.AddNewPart<WorkbookStylesPart>();
                        workbookStylesPart.Stylesheet = _metadataExtractor.CreateStylesheet();
                        workbookStylesPart.Stylesheet.Save();
                    }
                    // Append a new worksheet and associate it with the workbook.
                    Sheet sheet = new Sheet()
                    {
                        Id = _metadataExtractor._workBookPart.GetIdOfPart(newWorksheetPart),
                        SheetId = _metadataExtractor.sheetId,
                        Name = _workSheetName.Length > 31 ? _workSheetName.Substring(0, 31) : _workSheetName
                    };
                    // The name given above is cut to Excel's 31-character sheet-name limit, so a
                    // 40-character list name keeps only its first 31 characters.
                    sheets.Append(sheet);
                    _writer = OpenXmlWriter.Create(newWorksheetPart);
                    _writer.WriteStartElement(new Worksheet());

                    // A single Column element covering columns 1 to 16384, the full column range,
                    // sets every column's width to 25; Columns must come before SheetData in a
                    // worksheet.
                    _writer.WriteStartElement(new Columns());
                    List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();

                    // Th below will be the default dimension which is the default column width for all the columns
                    attributes.Add(new OpenXmlAttribute("min", null, "1"));
                    attributes.Add(new OpenXmlAttribute("max", null, "16384"));

                    // set the width attribute to 25
                    attributes.Add(new OpenXmlAttribute("width", null, "25"));
                    attributes.Add(new OpenXmlAttribute("customWidth", null, "1"));
                    _writer.WriteStartElement(new Column(), attributes);
                    _writer.WriteEndElement();
                    _writer.WriteEndElement();
                    // SheetData is left open, and rows are written inside it until the writer is
                    // closed or the sheet overflows.
                    _writer.WriteStartElement(new SheetData());
                }
            }
            catch (Exception ex)
            {
                // Failures are logged and swallowed, so callers carry on with whatever _writer
                // holds.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), Properties.Resources.Log_Doc_Local_Path, ex.Message);
            }

        }

        /// <summary>
        /// Only the streaming writer is closed here; the workbook itself is closed by the
        /// extractor's CloseDocument.
        /// </summary>
        internal void CloseWriter()
        {
            if (_writer != null)
            {
                _writer.Close();
                _writer.Dispose();
            }
        }



        /// <summary>
        /// Writes the header row at _rowIndex from _displayfields with style index 1, advances
        /// _rowIndex, and returns the same writer.
        /// </summary>
        internal OpenXmlWriter WriteColumnsInSheet()
        {
            try
            {
                int noOfFields = _displayfields.Count;
                string[] excelColumnNames = new string[noOfFields];
                for (int n = 0; n < noOfFields; n++)
                {
                    // Column names come from the extractor by zero-based index, and a cell
                    // reference is that name joined to the row number.
                    excelColumnNames[n] = _metadataExtractor.GetExcelColumnName(n);
                }

                _writer.WriteStartElement(new Row() { RowIndex = _rowIndex });

                #region header columns
                for (int colIndex = 0; colIndex <= noOfFields - 1; colIndex++)
                {
                    // DecodeName turns XML name escapes back into characters; a name that decodes
                    // to empty gets no cell but still keeps its column position.
                    string str = System.Xml.XmlConvert.DecodeName(_displayfields[colIndex]);
                    if (str != "")
                        XlsxMetadataExtractor.AppendTextCell(excelColumnNames[colIndex] + _rowIndex, str, _writer, 1);
                }
                _writer.WriteEndElement();
                _rowIndex++;
                #endregion

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), Properties.Resources.List_Methodname_WriteColumnsInSheet, ex.Message);
            }
            return _writer;
        }


        /// <summary>
        /// Writes one Row per dictionary entry, taking values in _fields order; the entry keys
        /// themselves are never written.
        /// </summary>
        internal void WriteRowsInSheet(Dictionary<string, Dictionary<string, string>> data)
        {
            try
            {

                // if rowindex is exceeded the limit then move to another worksheet 
                if (_rowIndex > rowsPerIndex)
                {
                    WriteIntoAnotherSheet();
                }
                // For each data in list data are written with a new row
                int noOfFields = _fields.Count;
                long longValue = 0;
                double doubleValue = 0;
                string[] excelColumnNames = new string[noOfFields];
                for (int n = 0; n < noOfFields; n++)
                {
                    excelColumnNames[n] = _metadataExtractor.GetExcelColumnName(n);
                }

                foreach (var rowData in data)
                {
                    try
                    {
                        // Entries with a null value are skipped and use no row number.
                        if (rowData.Value != null)
                        {
                            if (_rowIndex > rowsPerIndex)
                            {
                                WriteIntoAnotherSheet();
                            }
                            _writer.WriteStartElement(new Row() { RowIndex = _rowIndex });
                            Dictionary<string, string> listData = rowData.Value;


                            for (int columnIndex = 0; columnIndex <= noOfFields - 1; columnIndex++)
                            {
                                try
                                {
                                    string key = _fields[columnIndex];
                                    string value = "";
                                    // A missing key leaves value null, since TryGetValue sets its
                                    // out value to the default.
                                    listData.TryGetValue(key, out value);
                                    value = XmlConvert.DecodeName(value);
                                    // Integers are tried before doubles, so "42" is stored as 42
                                    // rather than 42.0. Parsing uses the current culture, so "1,5"
                                    // can become 1.5 under some locales. Digits with leading zeros
                                    // stay text, so "007" keeps its zeros.
                                    if (value != null && value.Length > 1 && value[0] == '0' && Int64.TryParse(value, out longValue))
                                    {
                                        // A lone "0" has length 1, so it skips this branch and is
                                        // stored as the number 0.
                                        XlsxMetadataExtractor.AppendTextCell(excelColumnNames[columnIndex] + _rowIndex, value, _writer, 0);
                                    }
                                    else if (Int64.TryParse(value, out longValue))
                                    {
                                        // Formatting the parsed number again normalizes the text,
                                        // so " +42 " parses under the default integer style and is
                                        // written as 42.
                                        value = longValue.ToString();
                                        XlsxMetadataExtractor.AppendNumericCell(excelColumnNames[columnIndex] + _rowIndex, value, _writer, 0);
                                    }
                                    else if (double.TryParse(value, out doubleValue))
                                    {
                                        // Invariant formatting writes a dot as the decimal
                                        // separator, so 1.5 is written as "1.5" whatever the
                                        // current culture.
                                        value = doubleValue.ToString(System.Globalization.CultureInfo.InvariantCulture);
                                        XlsxMetadataExtractor.AppendNumericCell(excelColumnNames[columnIndex] + _rowIndex, value, _writer, 0);
                                    }
                                    else
                                    {
                                        XlsxMetadataExtractor.AppendTextCell(excelColumnNames[columnIndex] + _rowIndex, value, _writer, 0);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failing cell is logged and left out, but the row is still
                                    // closed and counted.
                                    LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), Properties.Resources.List_Methodname_GetListData, Properties.Resources.InnerException, ex.Message);
                                }
                            }
                            _rowIndex++;
                            _writer.WriteEndElement();
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), Properties.Resources.List_Methodname_GetListData, Properties.Resources.Exception_Caught, ex.Message, ex.StackTrace);
                    }
                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), Properties.Resources.List_Methodname_GetListData, ex.Message);
            }
        }

        /// <summary>
        /// The legacy export's calls: a new workbook with one sheet and its header, rows, then the
        /// sheet and the workbook closed.
        /// </summary>
        void IMetadataWriter.Open(string sheetName, List<string> fields, List<string> displayFields)
        {
            // CreateDocument has to run first because it makes the workbook part that the
            // worksheet setup needs, and the header row is written right after the sheet starts.
            _workSheetName = sheetName;
            _fields = fields;
            _displayfields = displayFields;
            _metadataExtractor.CreateDocument();
            CreateNewWorkSheetPartForLibrary();
            WriteColumnsInSheet();
        }

        void IMetadataWriter.WriteRows(Dictionary<string, Dictionary<string, string>> rows)
        {
            WriteRowsInSheet(rows);
        }

        void IMetadataWriter.Close()
        {
            // The writer is closed before the extractor closes the document, so the worksheet part
            // is finished first.
            CloseWriter();
            _metadataExtractor.CloseDocument();
        }

        /// <summary>
        /// Ends the current sheet's SheetData, closes its writer, then starts a new worksheet part
        /// with the same column layout, named with the base name plus _sheetIndex, and writes the
        /// header again. Does nothing unless _rowIndex is past the limit.
        /// </summary>
        public void WriteIntoAnotherSheet()
        {

            if (_rowIndex > rowsPerIndex)
            {
                _sheetIndex++;
                _writer.WriteEndElement();
                _writer.Close();


                // sheetId advances so each overflow sheet gets a new id.
                _metadataExtractor.sheetId++;
                WorksheetPart newWorksheetPart = _metadataExtractor._workBookPart.AddNewPart<WorksheetPart>();
                Sheets sheets = _metadataExtractor._workBookPart.Workbook.GetFirstChild<Sheets>();
                // Append a new worksheet and associate it with the workbook.
                Sheet sheet = new Sheet()
                {
                    Id = _metadataExtractor._workBookPart.GetIdOfPart(newWorksheetPart),
                    SheetId = _metadataExtractor.sheetId,
                    Name = _workSheetName + _sheetIndex
                };
                sheets.Append(sheet);
                _writer = OpenXmlWriter.Create(newWorksheetPart);
                _writer.WriteStartElement(new Worksheet());

                _writer.WriteStartElement(new Columns());
                List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();

                // Th below will be the default dimension which is the default column width for all the columns
                attributes.Add(new OpenXmlAttribute("min", null, "1"));
                attributes.Add(new OpenXmlAttribute("max", null, "16384"));

                // set the width attribute to 25
                attributes.Add(new OpenXmlAttribute("width", null, "25"));
                attributes.Add(new OpenXmlAttribute("customWidth", null, "1"));
                _writer.WriteStartElement(new Column(), attributes);
                _writer.WriteEndElement();
                _writer.WriteEndElement();
                _writer.WriteStartElement(new SheetData());
                // Overflow sheets put the header at row 3, so their data starts at row 4.
                _rowIndex = 3;
                startIndex = _rowIndex;

                WriteColumnsInSheet();


            }

        }
    }
}
