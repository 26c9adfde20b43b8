/*
 * Writes exported list data to a CSV file: a header line of decoded field names, then one line per
 * item, with each field's value looked up by field name. CsvFileWriter owns a StreamWriter and the
 * FileStream under it. Each write method opens a stream on _path when it finds either field null,
 * so callers can skip CreateDocument and OpenDocument. Closewriter nulls both fields, so the next
 * header or row call opens _path again. Each value is decoded with XmlConvert.DecodeName, sorted
 * into text or number, and written through CsvMetadataExtractor's static helpers, which trim each
 * cell, wrap it and end it with a comma.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Policy;
using System.IO.Compression;
using System.IO;
using System.Xml;
using MVVMSample;


namespace Pelvera.SPArchiver.Core.Export
{ 
    /// <summary>
    /// Holds one writer over the CSV file. FileName and the extractor are only stored; cells are
    /// written by CsvMetadataExtractor's static helpers.
    /// </summary>
    public class CsvFileWriter : IDisposable 
    {
        internal CsvMetadataExtractor _csvMetadataExtractor;
        #region Private variables

        private List<string> _displayfields;
        /// <summary>
        /// _writer and _stream are set together and checked together. If either is null, the write
        /// methods open a new stream on _path.
        /// </summary>
        internal StreamWriter _writer;
        internal List<string> _fields;
        private const long rowsPerIndex = 1048576L;
        private UInt32 _rowIndex = 3;
        private string _path = string.Empty;
        public string _filename = string.Empty;
        #endregion

        #region internal variables

        internal FileStream _stream;
        internal UInt32 startIndex = 3;

        #endregion


        /// <summary>
        /// Only stores its arguments. No file is opened until CreateDocument, OpenDocument or a
        /// write method runs.
        /// </summary>
        internal CsvFileWriter(string FileName, CsvMetadataExtractor csvMetadataExtractor ,List<string> fields,string path)
        {
            _filename = FileName;
            _csvMetadataExtractor = csvMetadataExtractor;
            _fields = fields;
            _path = path;
        }
        /// <summary>
        /// Nulls both fields after closing, so a later AppendWriteColumnsInSheet,
        /// WriteColumnsInSheet or WriteRowsInSheet opens _path again instead of using a closed
        /// stream. Closing the StreamWriter also closes the FileStream under it.
        /// </summary>
        internal void Closewriter()
        {
            if (_writer != null)
            {
                _writer.Close();
                _writer.Dispose();
                _writer = null;
                _stream = null;
            }
        }
        /// <summary>
        /// Closes the writer but leaves _writer and _stream set, so the write methods will not
        /// reopen _path after this call, unlike after Closewriter.
        /// </summary>
        public void Dispose()
        {
            if (_writer != null)
            {
                _writer.Close();
            }
        }



        /// <summary>
        /// Replaces the current writer with one on the given path, which need not be the _path used
        /// by the lazy reopen in the write methods. Other processes may read the file while it is
        /// open.
        /// </summary>
        internal bool CreateDocument(string path, List<string> fields)
        {
            bool flag = true;

            try
            {
                _fields = fields;

                // Create truncates an existing file, so no old tail bytes remain after the new content.
                _stream = new FileStream(path, FileMode.Create, FileAccess.Write, FileShare.Read);
                _writer = new StreamWriter(_stream);
                flag = true;
               
            }
            catch (Exception ex)
            {

                // Returns false whenever opening fails, whatever the path.
                flag = false;
                if (path.StartsWith("\\\\") || path.StartsWith(StringTable.в()))

                {
                    flag = false;
                    return flag;
                }
            }
            return flag;
        }
        /// <summary>
        /// Opens an existing file positioned at its start. A failure such as a missing file is
        /// swallowed and leaves _stream and _writer as they were.
        /// </summary>
        internal void OpenDocument(string path)
        {
            try
            {
                _stream = new FileStream(path, FileMode.Open);
                _writer = new StreamWriter(_stream);
            }
            catch (Exception ex)
            {

            }
        }
        /// <summary>
        /// When no writer is open, appends the header line to the end of _path. Names are decoded
        /// with XmlConvert.DecodeName, so "Due_x0020_Date" is written as "Due Date". A name that
        /// decodes to empty gets no cell at all. Exceptions are not caught here.
        /// </summary>
        internal void AppendWriteColumnsInSheet()
        {
            if(_writer == null ||_stream== null)
            {
                _stream = new FileStream(_path, FileMode.Append, FileAccess.Write);
                _writer = new StreamWriter(_stream);
            }
            
          
            
            Int32 fieldslength = _fields.Count;
            string[] cellReference = new string[fieldslength];

            

            for (Int32 i = 0; i <= fieldslength - 1; i++)
            {
                string fieldvalue = string.Empty;
                string displayname = XmlConvert.DecodeName(_fields[i]);
                if (displayname != "")
                {
                    CsvMetadataExtractor.AppendTextCell(displayname, _writer);
                }
            }
            _writer.WriteLine();
        }
        /// <summary>
        /// Writes the same header as AppendWriteColumnsInSheet. A stream opened here uses
        /// FileMode.Open, which starts at offset 0 and overwrites existing bytes instead of
        /// appending. Any exception is swallowed, and the current writer, which may be null, is
        /// returned.
        /// </summary>
        internal StreamWriter WriteColumnsInSheet()
        {
            try
            {
                if (_writer == null || _stream == null)
                {
                    _stream = new FileStream(_path, FileMode.Open);
                    _writer = new StreamWriter(_stream);
                }
              




                Int32 fieldslength = _fields.Count;
                string[] cellReference = new string[fieldslength];
               

                for (Int32 i = 0; i <= fieldslength - 1; i++)
                {
                    string fieldvalue = string.Empty;
                    string displayname = XmlConvert.DecodeName(_fields[i]);
                    if (displayname != "")
                    {
                        CsvMetadataExtractor.AppendTextCell(displayname, _writer);
                    }
                }
                _rowIndex++;
                _writer.WriteLine();
            }
            catch (Exception ex)
            {
                
            }
            return _writer;
        }
        /// <summary>
        /// Writes one line per entry whose value dictionary is not null. The outer keys are
        /// ignored, and lines follow the dictionary's enumeration order. Within a line, cells
        /// follow _fields order and are looked up by field name.
        /// </summary>
        internal void WriteRowsInSheet(Dictionary<string, Dictionary<string, string>> data)
        {
            try
            {
               
               if(_stream==null||_writer==null)
                {
                    _stream = new FileStream(_path, FileMode.Append, FileAccess.Write);
                    _writer = new StreamWriter(_stream);
                }
                Int32 fieldslength = _fields.Count;
                long test = 0;
                double testdouble = 0.0;
                string[] cellReference = new string[fieldslength];
                
                foreach (KeyValuePair<string, Dictionary<string, string>> item in data)
                {
                    try
                    {
                        if (item.Value != null)
                        {
                            


                            Dictionary<string, string> dict = item.Value;
                            for (Int32 j = 0; j <= fieldslength - 1; j++)
                            {
                                try
                                {
                                    string key = _fields[j];
                                    string fieldvalue = "";

                                    // A missing key sets fieldvalue to null. The null check after
                                    // DecodeName turns it into an empty cell, so a missing field
                                    // still yields a cell.
                                    dict.TryGetValue(key, out fieldvalue);


                                    fieldvalue = XmlConvert.DecodeName(fieldvalue);
                                    if (fieldvalue == null)
                                    {
                                        fieldvalue = "";
                                    }

                                    // All-digit values with a leading zero stay text so the zeros
                                    // survive: "00123" is written as it is, while "123" goes
                                    // through long parsing. A single "0" fails the length test and
                                    // is written as a number.
                                    if (fieldvalue.Length > 1 && fieldvalue[0] == '0' && fieldvalue.All(char.IsDigit))
                                    {
                                        CsvMetadataExtractor.AppendTextCell(fieldvalue, _writer);
                                    }
                                    else if (long.TryParse(fieldvalue, out test))
                                    {

                                        // Parsing and reprinting normalizes the text, e.g. "+42"
                                        // becomes "42".
                                        fieldvalue = test.ToString();
                                        CsvMetadataExtractor.AppendNumericCell(fieldvalue, _writer);
                                    }
                                    else if (double.TryParse(fieldvalue, out testdouble))
                                    {
                                       
                                        // double.ToString() uses the current culture, so the
                                        // decimal separator in the file follows the machine's
                                        // settings.
                                        fieldvalue = testdouble.ToString();
                                        CsvMetadataExtractor.AppendNumericCell(fieldvalue, _writer);
                                    }

                                    else
                                    {
                                      

                                        CsvMetadataExtractor.AppendTextCell(fieldvalue, _writer);
                                    }
                                }
                                catch(Exception ex)
                                {
                                    
                                }

                               
                            }
                            _rowIndex++;
                            _writer.WriteLine();
                        }
                    }
                    catch (Exception ex)
                    {
                        
                    }
                }
            }
            catch (Exception ex)
            {
                // Only failures outside the per-entry try reach here, such as opening _path, and
                // they are rethrown. An error inside a cell drops just that cell.
                throw;
                
            }
        }
    }

    /// <summary>
    /// Holds the static cell writers used by CsvFileWriter and a column-letter helper.
    /// </summary>
    internal class CsvMetadataExtractor
    {
        internal List<string> _fields;
        #region Private variables

        private string _filename = string.Empty;
     

        #endregion
       private const long rowsPerIndex = 1048576L;
        #region used variables
        internal UInt32 startIndex = 3;
        #endregion

        /// <summary>
        /// Trims the value, applies the DoubleQuoted extension and appends a comma, so every line
        /// ends with a trailing comma. A null value throws in Trim, and the swallowed exception
        /// means nothing is written.
        /// </summary>
        internal static void AppendTextCell(string cellStringValue, StreamWriter writer)
        {
            try
            {

                
               
                writer.Write(cellStringValue.Trim().DoubleQuoted() + ",");

            }
            catch (Exception ex)
            {


            }
        }
        /// <summary>
        /// Writes exactly like AppendTextCell. Numbers differ from text only in the normalization
        /// the caller does before this call.
        /// </summary>
        internal static void AppendNumericCell(string cellStringValue, StreamWriter writer)
        {
            try
            {

                writer.Write(cellStringValue.Trim().DoubleQuoted() + ",");

            }
            catch (Exception ex)
            {


            }
        }
        /// <summary>
        /// Maps a zero-based index to letters: 0 → "A", 25 → "Z", 26 → "AA" (26/26−1 = 0 gives 'A',
        /// 26%26 = 0 gives 'A'), 701 → "ZZ". At most two letters are built, so the mapping covers
        /// indexes 0 through 701.
        /// </summary>
        internal string GetExcelColumnName(int columnIndex)
        {
            string ret = "";

            try
            {
                char first, second;

                if (columnIndex < 26)
                {
                    char c = (char)('A' + columnIndex);
                    return c.ToString();
                }
                
               

                    first = (char)('A' + columnIndex / 26 - 1);
                second = (char)('A' + columnIndex % 26);
                ret = string.Format("{0}{1}", first, second);
               
            }
            catch (Exception ex)
            {


            }
            return ret;
        }
        internal string _fileName = "";
    }
}
