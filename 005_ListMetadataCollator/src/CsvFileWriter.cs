/*
 * Writes list metadata to a CSV file in three steps through IMetadataWriter. Open deletes any file
 * at the constructor's path, opens it for writing and writes a header line from the decoded
 * display names. WriteRows writes one line per row dictionary, looking up each field key in order,
 * and Close closes the writer. Cells are formatted by CsvMetadataExtractor's static helpers, which
 * quote each value and end it with a comma. All steps share the stream and writer fields, the
 * write methods reopen the file at that path when they find them null, and errors are logged
 * through LogService rather than rethrown.
 */
using System.Collections.Generic;
using System.Xml;
using System;
using System.IO;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.SharePoint.Core;

namespace ListMetadataCollator
{
    public class CsvFileWriter : IDisposable, IMetadataWriter
    {
        #region Private Variables
        
        /// <summary>
        /// Stored from the constructor; the write paths below call CsvMetadataExtractor's static
        /// helpers, not this instance.
        /// </summary>
        internal CsvMetadataExtractor _csvMetadataExtractor;
        internal System.IO.StreamWriter _writer;
        /// <summary>
        /// Field keys in column order; each row is looked up by these, so their count sets the
        /// number of cells on every data line. CreateDocument replaces the constructor's list.
        /// </summary>
        internal List<string> _fields;
        /// <summary>
        /// Header captions, decoded with XmlConvert.DecodeName before writing, e.g. an encoded
        /// _x0020_ becomes a space.
        /// </summary>
        private List<string> _displayfields;
        internal uint startIndex = 3;
        /// <summary>
        /// Counts rows written, starting at 3, and rises once for each non-null row.
        /// </summary>
        private uint _rowIndex = 3;
        private string _filename = string.Empty;
        private const long rowsPerIndex = 1048576;
        private string _path = string.Empty;
        internal FileStream _stream;
        #endregion

        #region Constructors
        /// <summary>
        /// Only stores its arguments; no file is touched until CreateDocument or a write method
        /// runs.
        /// </summary>
        internal CsvFileWriter(string FileName, CsvMetadataExtractor csvMetadataExtractor, List<string> fields, List<string> displayfields,string path)
        {
            _filename = FileName;
            _csvMetadataExtractor = csvMetadataExtractor;
            _fields = fields;
            _displayfields = displayfields;
            _path = path;
        }
        #endregion
        
        #region Methods

        /// <summary>
        /// With StreamWriter, Close also closes the FileStream beneath it; nothing happens if no
        /// writer was made.
        /// </summary>
        internal void Closewriter()
        {
            if (_writer != null)
            {
                _writer.Close();
                _writer.Dispose();
            }
        }
        /// <summary>
        /// Closes the writer if present but leaves the field set.
        /// </summary>
        public void Dispose()
        {
            if (_writer != null)
            {
                _writer.Close();
            }
        }
        /// <summary>The legacy export's calls: the file and its header, rows, then the file closed.</summary>
        void IMetadataWriter.Open(string sheetName, List<string> fields, List<string> displayFields)
        {
            CreateDocument(_path, fields, displayFields);
            WriteColumnsInSheet();
        }

        void IMetadataWriter.WriteRows(Dictionary<string, Dictionary<string, string>> rows)
        {
            WriteRowsInSheet(rows);
        }

        void IMetadataWriter.Close()
        {
            Closewriter();
        }

        #region InternalMethods

        /// <summary>
        /// Must run before the header and rows. Deleting first matters because
        /// FileMode.OpenOrCreate alone would keep the tail of an older, longer file after the new
        /// text. On any failure the message is logged, and the stream and writer stay as they were.
        /// </summary>
        internal void CreateDocument(string path, List<string> fields, List<string> displayfields)
        {
            try
            {
                if(File.Exists(path))
                {
                    File.Delete(path);
                }

                _fields = fields;
                _displayfields = displayfields;
                //Create these filestream and writer only once when required.
                _stream = new FileStream(path, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read);
                _writer = new StreamWriter(_stream);
            }
            catch (Exception exp)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "CreateDocument", Strings.CreateDocumentException, exp.Message);    
            }
        }

       

        #endregion

        /// <summary>
        /// Writes one header line: each non-empty decoded name becomes a quoted cell plus a comma,
        /// e.g. Title and Due Date give "Title","Due Date", and then a line break. Returns the
        /// shared writer, which is null if no file could be opened.
        /// </summary>
        internal StreamWriter WriteColumnsInSheet()
        {
            try
            {
                //Save the unnecessary open and closes.
                if (_writer == null || _stream == null)
                {
                    _stream = new FileStream(_path, FileMode.Open);
                    _writer = new StreamWriter(_stream);
                }
                int fieldCount = _displayfields.Count;
                for (int i = 0; i <= fieldCount - 1; i++)
                {
                    string FieldName;
                    FieldName = _displayfields[i];
                    FieldName = XmlConvert.DecodeName(FieldName);
                    // Names that decode to empty add no header cell.
                    if (FieldName != "")
                    {
                        ListMetadataCollator.CsvMetadataExtractor.AppendTextCell(FieldName, _writer);
                    }
                }
                _writer.WriteLine();
            }
            catch (Exception exp)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "WriteColumnsInSheet", Strings.WriteColumnsInSheetException, exp.Message);
            }

            return _writer;
        }

        /// <summary>
        /// Writes one line per entry of data, in the dictionary's enumeration order. The outer keys
        /// are not written, and an entry whose inner dictionary is null adds no line.
        /// </summary>
        internal void WriteRowsInSheet(Dictionary<string, Dictionary<string, string>> data)
        {
            try
            {
                if (_stream==null || _writer == null)
                {
                    _stream = new FileStream(_path, FileMode.Open);
                    _writer = new StreamWriter(_stream);
                }
                int fieldCount = this._fields.Count;
                long longValue = 0;
                double doubleValue = 0;

                // Three nested catches: a failing cell is logged and the row goes on with the next
                // field, a failing row is logged and the next row follows, and only an error
                // outside the loop ends the batch.
                foreach (var row in data)
                {
                    try
                    {
                        System.Collections.Generic.Dictionary<string, string> rowValues = row.Value;
                        if (rowValues != null)
                        {
                            for (int i = 0; i <= fieldCount - 1; i++)
                            {
                                try
                                {
                                    string key = _fields[i];
                                    string value = "";
                                    // A missing key sets value to null, which the check below
                                    // turns into an empty text cell.
                                    rowValues.TryGetValue(key, out value);
                                    // Values are XML-name-decoded just as the header names are.
                                    value=XmlConvert.DecodeName(value);
                                    if (value == null)
                                    {
                                        value = "";
                                    }
                                    // Digits with leading zeros stay as they are, e.g. "007".
                                    // Other integers are tried before doubles. Doubles are
                                    // reformatted with the current culture, e.g. "1.50" becomes
                                    // "1.5".
                                    if (value.Length > 1 && value[0] == '0' && long.TryParse(value, out longValue))
                                    {
                                        CsvMetadataExtractor.AppendTextCell(value, _writer);
                                    }
                                    else if (long.TryParse(value, out longValue))
                                    {
                                        value = longValue.ToString();
                                        CsvMetadataExtractor.AppendNumericCell(value, _writer);
                                    }
                                    else if (double.TryParse(value, out doubleValue))
                                    {
                                        value = doubleValue.ToString();
                                        CsvMetadataExtractor.AppendNumericCell(value, _writer);
                                    }
                                    else
                                    {
                                        CsvMetadataExtractor.AppendTextCell(value, _writer);
                                    }
                                }
                                catch (Exception exception1)
                                {
                                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "WriteRowsInSheet", Strings.WriteRowsInSheet, exception1.Message);
                                }
                            }
                            _rowIndex++;
                            _writer.WriteLine();
                        }
                    }
                    catch (Exception exception2)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Strings.WriteRowsInSheet, Strings.ExceptionWriting, exception2.Message,exception2.StackTrace);
                    }
                }
            }
            catch (Exception exception3)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Strings.WriteRowsInSheet, exception3.Message);
            }
        }

        
        #endregion
    }
}
