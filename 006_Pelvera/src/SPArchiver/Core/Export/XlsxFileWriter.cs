/*
 * Streams list data into worksheets of an Open XML workbook. The workbook's WorkbookPart, sheet-id
 * counter, stylesheet factory and cell writers are reached through an XlsxMetadataExtractor.
 * CreateNewWorkSheetPartForLibrary must run first: it adds a worksheet part, registers a named
 * Sheet and leaves an OpenXmlWriter positioned inside SheetData. WriteColumnsInSheet then writes
 * the header row, WriteRowsInSheet appends data rows with numbers told apart from text, and
 * CloseWriter closes the writer. All of these share _rowIndex; when it passes the 1048576-row
 * limit, WriteIntoAnotherSheet starts a continuation sheet and repeats the header.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using System.IO;
using System.Xml;
using System.Globalization;


namespace Pelvera.SPArchiver.Core.Export
{
  internal  class XlsxFileWriter
    {
        #region Private variables

        private List<string> _fields;
        private List<string> _displayfields;
        private XlsxMetadataExtractor _metadataExtractor;
        private OpenXmlWriter _writer;
        private const long rowsPerIndex = 1048576L;
        /// <summary>
        /// Next row number to write. It starts at 3, so the header lands on row 3 and data starts
        /// at row 4, and it is reset to 3 for each continuation sheet.
        /// </summary>
        private UInt32 _rowIndex = 3;
        private string _workSheetName = string.Empty;
        /// <summary>
        /// Counts this writer's sheets, so the first continuation sheet gets the suffix 2.
        /// </summary>
        private UInt32 _sheetIndex = 1;

        #endregion

        #region internal variables
       
        internal UInt32 startIndex = 3;


        #endregion


        /// <summary>
        /// Stores references only. _fields supplies the lookup keys for data cells and
        /// _displayfields the header texts, matched by index.
        /// </summary>
        internal XlsxFileWriter(string workSheetName, XlsxMetadataExtractor metadataExtractor, List<string> fields, List<string> displayfields)
        {

            
                this._workSheetName = workSheetName;
                this._metadataExtractor = metadataExtractor;
                this._fields = fields;
                this._displayfields = displayfields;
              
        }


        #region Static Methods

        /// <summary>
        /// Replaces each of the seven characters Excel forbids in sheet names with '_', e.g.
        /// "Q1/Q2: Docs" becomes "Q1_Q2_ Docs". Length is not limited here; the caller cuts it to
        /// 31.
        /// </summary>
        internal static string GetValidWorkSheetName(string fieldName)
        {
            StringBuilder sb = new StringBuilder(fieldName);
            char[] blacklist = { '\\', '/', ':', '*', '?', '[', ']' };
            foreach (char c in blacklist)
            {
                sb.Replace(c, '_');
            }
            return sb.ToString();
        }
        #endregion 

        #region Internal Methods

        /// <summary>
        /// Apart from WriteIntoAnotherSheet, this is the only place that creates _writer, so it
        /// must run before any header or row is written. Any exception is swallowed and leaves
        /// _writer as it was.
        /// </summary>
        internal void CreateNewWorkSheetPartForLibrary()
        {
            try
            {
                if (_metadataExtractor._workBookPart != null)
                {
                    WorksheetPart worksheetPart = _metadataExtractor._workBookPart.AddNewPart<WorksheetPart>();
                    Sheets sheets = null;
                    if (_metadataExtractor._workBookPart.Workbook.Sheets != null)
                    {
                        sheets = _metadataExtractor._workBookPart.Workbook.GetFirstChild<Sheets>();

                        
                        if (sheets != null)
                        {
                            // With two existing sheets, sheetId becomes 3 here and 4 after the
                            // increment below.
                            _metadataExtractor.sheetId = (uint)sheets.Count() + 1;
                        }
                        _rowIndex = 3;
                        _metadataExtractor.sheetId++;
                        List<Sheet> worksheets = sheets.Cast<Sheet>().ToList<Sheet>();
                        // Contains matches substrings, so for "Docs" a sheet named "My Docs" also
                        // counts as a clash and supplies the suffix.
                        if (worksheets.Where(m => m.Name.Value.Contains(_workSheetName)).Count() > 0)
                        {


                             // The name is made unique from the last sheet whose name contains
                             // this one: "Docs_2" gives "Docs_3", and plain "Docs" gives "Docs_1".
                             // A non-numeric part after the first underscore is treated like a
                             // plain name.
                             string[] sheetNameSplits = worksheets.Where(m => m.Name.Value.Contains(_workSheetName)).LastOrDefault().Name.Value.Split('_');
                             int s;
                             if (sheetNameSplits.Count() > 1 && int.TryParse(sheetNameSplits[1], out s))
                             {
                                 s++;


                                 _workSheetName = _workSheetName + "_" + s;
                             }
                             else
                             {
                                 _workSheetName = _workSheetName + "_" + 1;
                             }
                        }
                    }
                    else
                    {
                        // A workbook with no Sheets element gets one. In this branch sheetId is
                        // neither recalculated nor incremented, and _rowIndex is not reset.
                        sheets = _metadataExtractor._workBookPart.Workbook.AppendChild(new Sheets());
                    }
                    // The stylesheet is added only when missing, so later sheets in the same
                    // workbook reuse it.
                    if (_metadataExtractor._workBookPart.WorkbookStylesPart == null || _metadataExtractor._workBookPart.WorkbookStylesPart.Stylesheet == null)
                    {
                        var stylesPart = _metadataExtractor._workBookPart.AddNewPart<WorkbookStylesPart>();
                        stylesPart.Stylesheet = _metadataExtractor.CreateStylesheet();
                        stylesPart.Stylesheet.Save();
                    }
                    string validSheetName = GetValidWorkSheetName(_workSheetName);
                    // Excel limits sheet names to 31 characters. The cut happens after the "_n"
                    // suffix is added, so a long name can lose its suffix.
                    if (validSheetName.Length > 31)
                    {
                        validSheetName = validSheetName.Substring(0, 31);
                    }
                    Sheet sheet = new Sheet() { Id = _metadataExtractor._workBookPart.GetIdOfPart(worksheetPart), SheetId = _metadataExtractor.sheetId, Name = validSheetName };
                    sheets.Append(sheet);
                    // The writer streams XML straight into the part. Worksheet and, below,
                    // SheetData stay open so the row methods can write into them.
                    _writer = OpenXmlWriter.Create(worksheetPart);
                    _writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Worksheet());

                    // One Column element with min 1 and max 255 gives columns 1 to 255 the same
                    // width of about 13.86 characters.
                    _writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Columns());
                    List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();
                    attributes.Add(new OpenXmlAttribute("min", null, "1"));
                    attributes.Add(new OpenXmlAttribute("max", null, "255"));
                    attributes.Add(new OpenXmlAttribute("width", null, "13.85546875"));
                    attributes.Add(new OpenXmlAttribute("bestFit", null, "1"));
                    _writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Column(), attributes);
                    _writer.WriteEndElement();
                    _writer.WriteEndElement();
                    _writer.WriteStartElement(new SheetData());

                }
            }
            catch (Exception ex)
            {
                
            }
        }
        /// <summary>
        /// Closes and disposes the writer but keeps the reference, so _writer is not null
        /// afterwards.
        /// </summary>
        internal void CloseWriter()
        {
            if(_writer!=null)
            {
                _writer.Close();
                _writer.Dispose();

            }
        }
       
        /// <summary>
        /// Writes the header row at the current _rowIndex, which starts at 3, so rows 1 and 2 stay
        /// empty. Header cells use style index 1 and carry the row number in their cell reference.
        /// </summary>
        internal OpenXmlWriter  WriteColumnsInSheet()
        {
            try
            {

                // Column letters come from each name's index in _displayfields, so a blank name
                // leaves its column empty instead of shifting later headers left.
                Int32 fieldslength = _displayfields.Count;
                string[] cellReference = new string[fieldslength];
                

                for (int i = 0; i < fieldslength; i++)
                {
                    cellReference[i] = _metadataExtractor.GetExcelColumnName(i);


                }

                _writer.WriteStartElement(new Row { RowIndex = UInt32Value.FromUInt32(_rowIndex) });

                for (Int32 i = 0; i <= fieldslength - 1; i++)
                {
                    string fieldvalue = string.Empty;
                    string displayname = XmlConvert.DecodeName(_displayfields[i]);
                    if (displayname != "")
                    {
                        XlsxMetadataExtractor.AppendTextCell(cellReference[i] + _rowIndex.ToString(), displayname, _writer, 1);
                    }


                }
                _writer.WriteEndElement();
                // Moving past the header row puts the first data row of each sheet at row 4.
                _rowIndex++;
            }
            catch (Exception ex)
            {
               
            }
            return _writer;
        }

        /// <summary>
        /// Each entry with a non-null value becomes one row. Outer keys are ignored, and null
        /// entries use no row number. A cell reference is the column letter plus the row, e.g. the
        /// second field on row 10 is "B10".
        /// </summary>
        internal void WriteRowsInSheet(Dictionary<string, Dictionary<string, string>> data)
        {
            try
            {
                // Rollover is checked before the batch and before each row, so no row runs
                // past rowsPerIndex (1048576, Excel's row maximum).
                if (_rowIndex > rowsPerIndex)
                {
                    WriteIntoAnotherSheet();
                }
                Int32 fieldslength = _fields.Count;
                long test = 0;
                double testdouble = 0.0;
                DateTime testdate = DateTime.MinValue;
                string[] cellReference = new string[fieldslength];
                for (int i = 0; i < fieldslength; i++)
                {
                    cellReference[i] = _metadataExtractor.GetExcelColumnName(i);
                }
                foreach (KeyValuePair<string, Dictionary<string, string>> item in data)
                {
                    try
                    {
                        if (item.Value != null)
                        {
                            if (_rowIndex > rowsPerIndex)
                            {
                                WriteIntoAnotherSheet();
                            }
                            _writer.WriteStartElement(new Row { RowIndex = UInt32Value.FromUInt32(_rowIndex) });
                            


                            Dictionary<string, string> dict = item.Value;
                            for (Int32 j = 0; j <= fieldslength - 1; j++)
                            {
                                try
                                {
                                    string key = _fields[j];
                                    string fieldvalue = "";

                                    // A missing key leaves fieldvalue null. Both TryParse calls
                                    // fail on null, so it reaches AppendTextCell as null.
                                    dict.TryGetValue(key, out fieldvalue);


                                    fieldvalue = XmlConvert.DecodeName(fieldvalue);

                                    // long is tried before double, so "42" stays an integer, while
                                    // "3.0" fails as a long and becomes "3" through double.
                                    if (long.TryParse(fieldvalue, out test))
                                    {

                                        fieldvalue = test.ToString();
                                        XlsxMetadataExtractor.AppendNumericCell(cellReference[j] + _rowIndex.ToString(), fieldvalue, _writer, 0);
                                    }
                                    else if (double.TryParse(fieldvalue, out testdouble))
                                    {
                                        // Invariant output keeps '.' as the decimal point whatever
                                        // the parsing culture, so "1,5" parsed on a comma-decimal
                                        // system is written as "1.5".
                                        fieldvalue = testdouble.ToString(CultureInfo.InvariantCulture);
                                        XlsxMetadataExtractor.AppendNumericCell(cellReference[j] + _rowIndex.ToString(), fieldvalue, _writer, 0);
                                    }
                                    else
                                    {
                                        XlsxMetadataExtractor.AppendTextCell(cellReference[j] + _rowIndex.ToString(), fieldvalue, _writer, 0);
                                    }
                                }
                                catch(Exception ex)
                                {
                                    
                                }

                               
                            }
                            // The row number advances only after all cells are written, and the
                            // row element is closed even when some cells failed.
                            _rowIndex++;
                            _writer.WriteEndElement();
                        }
                    }
                    catch (Exception ex)
                    {
                        
                    }
                }
            }
            catch (Exception ex)
            {
                
            }
        }
        /// <summary>
        /// Does nothing unless _rowIndex has passed 1048576. After row 1048576 is written,
        /// _rowIndex is 1048577, so the next row triggers a new sheet.
        /// </summary>
        public void WriteIntoAnotherSheet()
        {
            if (_rowIndex > rowsPerIndex)
            {
                this._sheetIndex++;
                // Ends the full sheet's SheetData before its writer is closed.
                _writer.WriteEndElement();
                _writer.Close();
                _metadataExtractor.sheetId++;
                WorksheetPart worksheetPart = _metadataExtractor._workBookPart.AddNewPart<WorksheetPart>();
                Sheets sheets = _metadataExtractor._workBookPart.Workbook.GetFirstChild<Sheets>();
                // The name is the current base name plus the counter with no separator, e.g.
                // "Docs2", "Docs3". It is not passed through GetValidWorkSheetName or cut to 31
                // characters.
                Sheet sheet = new Sheet() { Id = _metadataExtractor._workBookPart.GetIdOfPart(worksheetPart), SheetId = _metadataExtractor.sheetId, Name = _workSheetName + this._sheetIndex };
                sheets.Append(sheet);
                                _writer = OpenXmlWriter.Create(worksheetPart);
                _writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Worksheet());

                _writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Columns());
                List<OpenXmlAttribute> attributes = new List<OpenXmlAttribute>();
                attributes.Add(new OpenXmlAttribute("min", null, "1"));
                attributes.Add(new OpenXmlAttribute("max", null, "255"));
                attributes.Add(new OpenXmlAttribute("width", null, "13.85546875"));
                attributes.Add(new OpenXmlAttribute("bestFit", null, "1"));
                _writer.WriteStartElement(new DocumentFormat.OpenXml.Spreadsheet.Column(), attributes);
                _writer.WriteEndElement();
                _writer.WriteEndElement();
                _writer.WriteStartElement(new SheetData());

                // Restarts numbering and repeats the header on row 3, so each continuation sheet
                // has its own header. startIndex records the row where this sheet's rows began.
                _rowIndex = 3;
                startIndex = _rowIndex;
                WriteColumnsInSheet();
            }
        }
        #endregion

    

    }
}
