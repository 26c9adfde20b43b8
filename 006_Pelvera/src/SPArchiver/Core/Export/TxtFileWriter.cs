/*
 * Writes field names and row values to a delimited text file at a stored path, one decoded value
 * at a time. The constructor only stores the file name, path, field list and extractor.
 * CreateDocument or the lazy reopen inside each write method sets the shared stream and writer.
 * The column methods write a header from _fields, and WriteRowsInSheet writes one line per
 * dictionary entry in _fields order. Closewriter releases both handles, so the next write call
 * reopens the file at _path.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using System.Xml;

#endregion Using Directives

namespace Pelvera.SPArchiver.Core.Export
{
    /// <summary>
    /// Class to write data to a delimited text file
    /// </summary>
    public class TxtFileWriter
    {
        #region !! Variables !!

        internal CsvMetadataExtractor _csvMetadataExtractor;
        internal FileStream _stream;
        internal StreamWriter _writer;
        internal List<string> _fields;
        private string _path = string.Empty;
        /// <summary>
        /// Starts at 3 and grows by one for each header or data row written.
        /// </summary>
        private uint _rowIndex = 3;

        public string _filename = string.Empty;

        #endregion

        #region !! Events / Properties / Functions !!

       
        /// <summary>
        /// Only stores its arguments and opens no file, so a write method or CreateDocument must
        /// create the stream before text reaches disk.
        /// </summary>
        internal TxtFileWriter(string FileName, CsvMetadataExtractor csvMetadataExtractor, List<string> fields, string path)
            : base()
        {
            _filename = FileName;
            _csvMetadataExtractor = csvMetadataExtractor;
            _fields = fields;
            _path = path;


        }

        /// <summary>
        /// Creates a new document at the given path
        /// </summary>
        /// <param name="path"></param>
        /// <param name="fields"></param>
        internal bool CreateDocument(string path, List<string> fields)
        {
            bool returnValue = true;
            try
            {
                // Deleting first means the OpenOrCreate below always starts from an empty file. It
                // uses the path argument, not _path, which the reopen branches later use.
                if (System.IO.File.Exists(path))
                {
                    System.IO.File.Delete(path);
                }
                _fields = fields;
                _stream = new FileStream(path, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read);
                _writer = new StreamWriter(_stream);
            }
            catch (Exception)
            {
                // Any failure, such as an unwritable path, is reported only through the false
                // result, and the stream and writer stay as they were.
                returnValue = false;
                return returnValue;
            }
            return returnValue;
        }

        internal static void AppendTextCell(string cellStringValue, TextWriter writer)
        {
            try
            {

                // Ends a line after each value, unlike AppendNumericCell, which keeps writing on
                // the same line. Any exception, such as a null value, is swallowed and nothing is
                // written.
                writer.WriteLine(cellStringValue.Trim().DoubleQuoted() + MVVMSample.StringTable.StringAt1684Len2());


            }
            catch (Exception)
            {
            }
        }
        internal static void AppendNumericCell(string cellStringValue, TextWriter writer)
        {


            try
            {


                writer.Write(cellStringValue.Trim().DoubleQuoted() + MVVMSample.StringTable.StringAt1684Len2());


            }
            catch (Exception)
            {
            }


        }

        internal void OpenDocument()
        {
            // Reopens at _path with FileMode.Open, which positions at the start of the file, so
            // later writes begin at the start of the existing content.
            if (_writer == null || _stream == null)
            {
                _stream = new FileStream(_path, FileMode.Open);
                _writer = new StreamWriter(_stream);
            }
        }

        internal void AppendWriteColumnsInSheet()
        {
           
            if (_writer == null || _stream == null)
            {
                // FileMode.Append creates the file if needed and positions at its end, so this
                // header goes after any existing text.
                _stream = new FileStream(_path, FileMode.Append,FileAccess.Write);
                _writer = new StreamWriter(_stream);
            }
             
            int numHeaders = _fields.Count;
            for (int i = 0; i < numHeaders; ++i)
            {
                
                // Decodes XML name escapes, e.g. "First_x0020_Name" becomes "First Name". Fields
                // that decode to an empty string get no cell.
                string data = XmlConvert.DecodeName(_fields[i]);
                if (data != "")
                {
                    // Calls the static helper on CsvMetadataExtractor, not this class's
                    // AppendTextCell.
                    CsvMetadataExtractor.AppendTextCell(data, _writer);
                }
            }
            // Ends the header record after all field cells.
            _writer.WriteLine();
        }


        /// <summary>
        /// write columns in the file
        /// </summary>
        internal StreamWriter WriteColumnsInSheet()
        {
            try
            {
                
                // Same lazy reopen as OpenDocument: the start position means a reopened file is
                // written from its beginning.
                if (_writer == null || _stream == null)
                {
                    _stream = new FileStream(_path, FileMode.Open);
                    _writer = new StreamWriter(_stream);
                }
               
                int numHeaders = _fields.Count;
                for (int i = 0; i < numHeaders; ++i)
                {
                    
                    string data = XmlConvert.DecodeName(_fields[i]);
                    if (data != "")
                    {
                        CsvMetadataExtractor.AppendTextCell(data, _writer);
                    }
                }
                _rowIndex++;
                _writer.WriteLine();
            }
            catch (Exception)
            {
            }
            // Returns the shared writer even after a swallowed error, so callers may get a null or
            // partly written writer.
            return _writer;
        }

        internal void Closewriter()
        {
            if (_writer != null)
            {
                _writer.Close();
                _writer.Dispose();
                _writer = null;
                // Clearing both handles makes every write method's null check reopen from _path on
                // its next call.
                _stream = null;
            }
        }
        /// <summary>
        /// To write the rows in report
        /// </summary>
        /// <param name="data"></param>
        internal void WriteRowsInSheet(Dictionary<string, Dictionary<string, string>> data)
        {
            try
            {
                
                if (_stream == null || _writer == null)
                {
                    _stream = new FileStream(_path, FileMode.Open);
                    // Moving to the end keeps rows after content already written, such as the
                    // header.
                    _stream.Seek(0, SeekOrigin.End);
                    _writer = new StreamWriter(_stream);
                }
                 
                int numHeaders = _fields.Count;
                long longValue;
                double doubleValue;
                foreach (KeyValuePair<string, Dictionary<string, string>> row in data)
                {
                    try
                    {
                        if (row.Value != null)
                        {

                            Dictionary<string, string> data2 = row.Value;

                            // Walks _fields in order so every row lines up with the header
                            // columns, whatever order the row dictionary holds.
                            for (int i = 0; i <= numHeaders - 1; i++)
                            {
                                try
                                {
                                    string fieldname = _fields[i];
                                    string FieldValue = "";
                                    // A missing key leaves null, which DecodeName passes through
                                    // and the check below turns into an empty string, so absent
                                    // fields still take a cell.
                                    data2.TryGetValue(fieldname, out FieldValue);
                                    FieldValue = XmlConvert.DecodeName(FieldValue);                                    
                                    if (FieldValue==null) 
                                    {
                                        FieldValue="";
                                    }
                                    // All three branches pass the same decoded value to
                                    // CsvMetadataExtractor.AppendTextCell. The parse results only
                                    // choose the branch.
                                    if (long.TryParse(FieldValue, out longValue))
                                    {
                                        CsvMetadataExtractor.AppendTextCell(FieldValue, _writer);
                                    }
                                    else if (double.TryParse(FieldValue, out doubleValue))
                                    {
                                        CsvMetadataExtractor.AppendTextCell(FieldValue, _writer);
                                    }
                                    else
                                    {

                                        CsvMetadataExtractor.AppendTextCell(FieldValue, _writer);


                                    }
                                }
                                catch (Exception)
                                {

                                }

                            }

                            _rowIndex++;
                            // Closes the record for this dictionary entry. Entries with a null
                            // value dictionary are skipped entirely and write no line.
                            _writer.WriteLine();

                        }
                    }
                    catch (Exception)
                    {
                    }
                }

             
            }
            catch (Exception)
            {
            }
        }

        #endregion
    }
}
