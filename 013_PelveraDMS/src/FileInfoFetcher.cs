/*
 * Holds one shared, static metadata state (file path, sheet name, loaded table and record count)
 * and the helpers that fill it from a delimited text file or an .xlsx workbook. A caller sets
 * MetadataFile and MetaddataSheetName, or passes them to the three-argument IsValidMetadataTable,
 * which builds the table's columns from the header and records the data row count.
 * ReadMetadataFileAsPage then loads one page of rows at a time into that same table. Text lines
 * are split by GetEntityValues using the ProductSettings delimiter or a comma. The class also
 * builds OLE DB connection strings and checks a file's registry association.
 */
#region Using

using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;
using Microsoft.Win32;
using ErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.DocKIT.Core.Utilities;

#endregion

namespace Pelvera.DMS
{
    public static class FileInfoFetcher
    {       
        #region Properties

        /// <summary>
        /// Reassigned with a new ProductSettings each time a method needs the delimiter.
        /// </summary>
        private static ProductSettings _productSettings;

        /// <summary>
        /// The one table shared by all loads. The .xlsx paths replace this reference with the table
        /// OpenXmlManager returns, so a caller holding an earlier result of
        /// ExtractedMetadataTable() can end up with a stale table.
        /// </summary>
        private static DataTable m_ExtractedMetadataTable = new DataTable();

        /// <summary>
        /// Returns the loaded metadata table
        /// </summary>
        public static DataTable ExtractedMetadataTable()
        {
            return m_ExtractedMetadataTable;
        }

        /// <summary>
        /// Set only when an IsValidMetadataTable call succeeds; a failed load leaves the previous
        /// count in place.
        /// </summary>
        private static long _totalRecordCount = 0;

        /// <summary>
        /// TotalReordCount gets/sets the value of total records in metadata file
        /// </summary>
        public static long TotalReordCount
        {
            get
            {
                return _totalRecordCount;
            }
            set
            {
                _totalRecordCount = value;
            }
        }

        private static string _metadataFile;

        /// <summary>
        /// MetadataFile gets/sets the value of metadata file to be loaded
        /// </summary>
        public static string MetadataFile
        {
            get
            {
                return _metadataFile;
            }
            set
            {
                _metadataFile = value;
            }
        }

        private static string _metadataSheetName;

        /// <summary>
        /// MetaddataSheetName gets/sets the value of metadata sheetname
        /// </summary>
        public static string MetaddataSheetName
        {
            get
            {
                return _metadataSheetName;
            }
            set
            {
                _metadataSheetName = value;
            }
        }

        #endregion

        #region General Functions
        public static List<string> GetSheetNames(string FilePath)
        {
            return OpenXmlManager.GetSheets(FilePath);
        }

        /// <summary>
        /// Returns a string array of cell values separated by commas
        /// </summary>
        /// <param name="line">This string represents the contents of a cell delimited by commas</param>
        /// <returns>string[]</returns>
        public static string[] GetEntityValues(string line)
        {
            // Any exception, for example from a null line, is logged and leaves the result null,
            // so callers get null rather than an exception.
            string[] entityValues = null; string[] separator = new string[1];

            try
            {
                string _line = line.Trim();
                _productSettings = new ProductSettings();

                // The delimiter comes from ProductSettings.JetTextDelimiter, with a comma when
                // that setting is empty.
                var delimiter = _productSettings.JetTextDelimiter;
                if (delimiter == string.Empty) delimiter = ",";

                separator[0] = delimiter;

                //lets check if it is a quoted text values
                if (_line.Contains('\"'))
                {
                    // Walks the line one character at a time. startQuote tracks whether the scan
                    // is inside quotes, a delimiter outside quotes ends the current value, and the
                    // quote characters themselves are dropped: a,"b,c",d gives a, b,c and d.
                    // Values from this branch are not trimmed, unlike the split branch below.
                    bool startQuote = false;
                    bool addValue = false;

                    List<string> _tempValues = new List<string>();

                    string _entityValue = string.Empty;

                    int totalLen = _line.Length;
                    // entityLength counts characters consumed, including the second of a doubled
                    // quote, so it reaches totalLen exactly on the last character and flushes the
                    // final value there.
                    int entityLength = 0;

                    for (int i = 0; i < totalLen; i++)
                    {
                        entityLength++;

                        char eleChar = _line[i];

                        if (eleChar == '\"')
                        {
                            // Inside quotes a doubled quote adds one literal quote and both are
                            // consumed, so "a""b" gives a"b and "say ""hi""" still closes.
                            if (startQuote && i < totalLen - 1 && _line[i + 1] == eleChar)
                            {
                                _entityValue += eleChar.ToString();
                                i++; entityLength++;
                            }
                            else
                                startQuote = !startQuote;
                        }
                        else if (eleChar.ToString() == delimiter)
                        {
                            if (!startQuote)
                            {
                                addValue = true;
                            }
                            else
                            {
                                if (string.IsNullOrEmpty(_entityValue))
                                    _entityValue = eleChar.ToString();
                                else
                                    _entityValue += eleChar.ToString();
                            }
                        }
                        else
                        {
                            if (string.IsNullOrEmpty(_entityValue))
                                _entityValue = eleChar.ToString();
                            else
                                _entityValue += eleChar.ToString();
                        }

                        // A value is stored when an unquoted delimiter was seen or the end of the
                        // line is reached; the end check keeps the last field, which has no
                        // delimiter after it.
                        if (addValue || entityLength == totalLen)
                        {
                            _tempValues.Add(_entityValue);
                            _entityValue = string.Empty;
                            addValue = false;
                        }
                    }

                    entityValues = _tempValues.ToArray();
                }
                else //No quotes
                {
                    // Without quotes a plain split is enough. StringSplitOptions.None keeps empty
                    // fields, so a,,b gives three values with an empty middle one, and each value
                    // is trimmed.
                    entityValues = _line.Trim().Split(separator, StringSplitOptions.None).Select<string, string>(entity => entity.Trim()).ToArray();
                }
            }
            catch (Exception ee)
            {
                ErrorLogWriter.ActiveErrorLogWriter.WriteToLog(Resources.ModuleName, "Get Entity Values Failed", ee.Message);
            }

            return entityValues;
        }

        /// <summary>
        /// identifies the encoding type for the metadata file 
        /// </summary>
        /// <param name="filePath">metadata file path</param>
        /// <returns>identified encoding type</returns>
        public static Encoding DetectEncoding(string filePath)
        {
            // ASCII is returned only when opening or reading the file fails. With byte-order-mark
            // detection on, the reader knows its encoding only after the first Read, and a file
            // with no mark reports the reader's UTF-8 default.
            Encoding _encoding = Encoding.ASCII;

            try
            {
                using (FileStream _fs = new FileStream(filePath, FileMode.Open))
                {
                    using (StreamReader _reader = new StreamReader(_fs, true))
                    {
                        _reader.Read();
                        _encoding = _reader.CurrentEncoding;
                        _reader.Close();
                    }
                    _fs.Close();
                }
            }
            catch (Exception ee)
            {
                ErrorLogWriter.ActiveErrorLogWriter.WriteToLog(Resources.ModuleName, "Get Encoding Failed.", ee.Message);
            }

            return _encoding;
        }

        /// <summary>
        /// Picks the ACE provider for .xlsx and the Jet provider for any other name; both set HDR
        /// so the first row is read as column names.
        /// </summary>
        public static string GetConnectionStringForExcel(string absoluteFilePath)
        {
            if (absoluteFilePath.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                return @"Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + absoluteFilePath + ";Extended Properties='Excel 8.0;IMEX=1;HDR=YES'";
            }
            else
            {
                return @"Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + absoluteFilePath + @";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""";
            }
        }

        /// <summary>
        /// Builds a Jet text-driver connection whose Data Source is the file's folder and returns
        /// the bare file name through sheetName, since the text driver treats each file in that
        /// folder as a table: C:\in\data.csv gives Data Source=C:\in and sheetName data.csv. The
        /// path must contain a backslash; with none, LastIndexOf gives -1 and Substring(0, -1)
        /// throws.
        /// </summary>
        public static string GenerateConnectionString(string filePath, ref string sheetName)
        {
            StringBuilder _connectionBuilder = new StringBuilder(@"Provider=Microsoft.Jet.OLEDB.4.0;Data Source=");

            // Only a UTF-16 result (UnicodeEncoding) adds the CharacterSet property; UTF-8, UTF-32
            // and unmarked files take the plain branch. Both branches declare HDR=YES and
            // FMT=Delimited(,).
            if (DetectEncoding(filePath) is UnicodeEncoding)
            {
                _connectionBuilder.Append(filePath.Substring(0, filePath.LastIndexOf("\\")));
                _connectionBuilder.Append(@";Extended Properties=""text;CharacterSet=65001;HDR=YES;FMT=Delimited(,)""");
                sheetName = filePath.Substring(filePath.LastIndexOf("\\") + 1);
            }
            else
            {
                _connectionBuilder.Append(filePath.Substring(0, filePath.LastIndexOf("\\")));
                _connectionBuilder.Append(@";Extended Properties=""text;HDR=YES;FMT=Delimited(,)""");
                sheetName = filePath.Substring(filePath.LastIndexOf("\\") + 1);
            }

            return _connectionBuilder.ToString();
        }

        /// <summary>
        /// Returns true only when the file exists and the open command registered for its extension
        /// under HKEY_CLASSES_ROOT contains one of five program names, matched without regard to
        /// case. A missing extension or ProgID key makes GetValue be called on null; the resulting
        /// exception becomes false in the catch, and both keys are closed in finally.
        /// </summary>
        public static bool EnsureRegisteredOfficeDocument(string filePath)
        {
            string _actualFilePath = string.Empty;
            string _fileExtension = string.Empty;
            string _fileType = string.Empty;
            RegistryKey _extKey = null;
            RegistryKey _progKey = null;
            bool _result = false;
            try
            {
                FileInfo _fi = new FileInfo(filePath);
                if (_fi.Exists)
                {
                    _fileExtension = _fi.Extension;

                    _extKey = Registry.ClassesRoot.OpenSubKey(_fileExtension);
                    // The default value of the extension key holds the ProgID, and that ProgID's
                    // open command is then looked up to find the associated program.
                    _fileType = _extKey.GetValue("").ToString();

                    _progKey = Registry.ClassesRoot.OpenSubKey(_fileType + @"\shell\open\command");
                    _actualFilePath = _progKey.GetValue("").ToString();

                    ErrorLogWriter.ActiveErrorLogWriter.WriteToLog(Resources.ClassName, "File Associated for", _actualFilePath);

                    if (_actualFilePath.IndexOf("WINWORD.EXE", StringComparison.InvariantCultureIgnoreCase) >= 0)
                        _result = true;
                    else if (_actualFilePath.IndexOf("EXCEL.EXE", StringComparison.InvariantCultureIgnoreCase) >= 0)
                        _result = true;
                    else if (_actualFilePath.IndexOf("POWERPNT.EXE", StringComparison.InvariantCultureIgnoreCase) >= 0)
                        _result = true;
                    else if (_actualFilePath.IndexOf("NOTEPAD.EXE", StringComparison.InvariantCultureIgnoreCase) >= 0)
                        _result = true;
                    else if (_actualFilePath.IndexOf("WORDPAD.EXE", StringComparison.InvariantCultureIgnoreCase) >= 0)
                        _result = true;
                    else
                        _result = false;
                }
            }
            catch (Exception ee)
            {
                _result = false;
                ErrorLogWriter.ActiveErrorLogWriter.WriteToLog(Resources.ClassName, "File Associated for", ee.Message);
            }
            finally
            {
                if (_extKey != null)
                {
                    _extKey.Close();
                    _extKey = null;
                }

                if (_progKey != null)
                {
                    _progKey.Close();
                    _progKey = null;
                }
            }

            return _result;
        }

        #region Load External Excel file
        /// <summary>
        /// Loads only the header into the shared table and counts the data rows of MetadataFile. It
        /// throws with a user-facing message on failure and returns true otherwise. The table is
        /// cleared first so columns from an earlier file do not carry over.
        /// </summary>
        public static bool IsValidMetadataTable()
        {
            bool _isExceptionOccured = false;
            long totalRecordCount = 0;
            string entityValues = string.Empty;
            string errorMessage = string.Empty;

            m_ExtractedMetadataTable.Columns.Clear();
            m_ExtractedMetadataTable.Rows.Clear();

            if (!File.Exists(MetadataFile))
            {
                _isExceptionOccured = true;
                errorMessage = "File not found.";
            }
            else if (MetadataFile.EndsWith(".mdb", StringComparison.InvariantCultureIgnoreCase))
            {
                _isExceptionOccured = true;
                errorMessage = "Unsupported file format. Please select a valid metadata file.";
            }
            else if (MetadataFile.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // Row 1 with a count of 1 asks OpenXmlManager for the header only; the row
                    // count comes from a separate call.
                    m_ExtractedMetadataTable = OpenXmlManager.GetExtractedMetadataTable(_metadataFile, _metadataSheetName, 1, 1, ref errorMessage);
                    totalRecordCount = OpenXmlManager.GetRowCount(_metadataFile, _metadataSheetName, ref errorMessage);
                }
                catch (Exception ee)
                {
                    _isExceptionOccured = true;
                    errorMessage = ee.Message; ;
                }
            }
            else
            {
                try
                {
                    _productSettings = new ProductSettings();

                    string delimiter = _productSettings.JetTextDelimiter;
                    if (delimiter == string.Empty) delimiter = ",";

                    entityValues = GetFileLine(MetadataFile, 0);

                    if (!string.IsNullOrEmpty(entityValues))
                    {
                        foreach (string column in GetEntityValues(entityValues))
                        {
                            m_ExtractedMetadataTable.Columns.Add(column);
                        }
                    }
                    else
                    {
                        _isExceptionOccured = true;
                        errorMessage = "Metadata file is empty. Please select a valid metadata file.";
                    }

                    // The count skips the header line, so a file with only a header gives 0
                    // records.
                    totalRecordCount = GetFileLinesCount(MetadataFile);
                }
                catch (Exception ee)
                {
                    _isExceptionOccured = true;
                    errorMessage = ee.Message;
                }
            }

            if (!_isExceptionOccured && m_ExtractedMetadataTable != null && !_isExceptionOccured)
            {
                #region Display all fields that are Exist in Metadata file as columns

                //Make the displayed field names in clean format if they are encoded
                foreach (DataColumn extractedDataColumn in m_ExtractedMetadataTable.Columns)
                {
                    // Names are decoded in place, for example Size &amp; Type becomes Size & Type.
                    extractedDataColumn.ColumnName = HttpUtility.HtmlDecode(extractedDataColumn.ColumnName);
                }

                // A header that produced no columns is reported the same way as an empty file.
                if (m_ExtractedMetadataTable.Columns.Count == 0)
                {
                    _isExceptionOccured = true;
                    errorMessage = "Metadata file is empty. Please select a valid metadata file.";
                }

                #endregion
            }

            if (_isExceptionOccured)
            {
                throw new Exception(errorMessage);
            }
            else
            {
                _totalRecordCount = totalRecordCount;
                return true;
            }
        }


        /// <summary>
        /// Same load as the parameterless overload, but it first stores metadataFile and
        /// metadataSheetName in the shared fields for later ReadMetadataFileAsPage calls. An empty
        /// text file gives a null first line; GetEntityValues then returns null and the foreach
        /// throws, which the catch reports with the exception's own message.
        /// </summary>
        public static bool IsValidMetadataTable(string metadataFile, string metadataSheetName, bool isMetadata)
        {
            bool _isExceptionOccured = false;
            long totalRecordCount = 0;
            string entityValues = string.Empty;
            string errorMessage = string.Empty;

            m_ExtractedMetadataTable.Columns.Clear();
            m_ExtractedMetadataTable.Rows.Clear();

            // Stored before any check, so they stay set even when the load then fails.
            _metadataFile = metadataFile;
            _metadataSheetName = metadataSheetName;

            if (!File.Exists(_metadataFile))
            {
                _isExceptionOccured = true;
                errorMessage = "File not found.";
            }
            else if (_metadataFile.EndsWith(".mdb", StringComparison.InvariantCultureIgnoreCase))
            {
                _isExceptionOccured = true;
                errorMessage = "Unsupported file format. Please select a valid metadata file.";
            }
            else if (_metadataFile.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    m_ExtractedMetadataTable = OpenXmlManager.GetExtractedMetadataTable(_metadataFile, _metadataSheetName, 1, 1, ref errorMessage);
                    totalRecordCount = OpenXmlManager.GetRowCount(_metadataFile, _metadataSheetName, ref errorMessage);
                }
                catch (Exception ee)
                {
                    _isExceptionOccured = true;
                    errorMessage = ee.Message; ;
                }
            }
            else
            {
                try
                {
                    _productSettings = new ProductSettings();

                    string delimiter = _productSettings.JetTextDelimiter;
                    if (delimiter == string.Empty) delimiter = ",";

                    entityValues = GetFileLine(MetadataFile, 0);
                    foreach (string column in GetEntityValues(entityValues))
                    {
                        m_ExtractedMetadataTable.Columns.Add(column);
                    }
                    totalRecordCount = GetFileLinesCount(MetadataFile);
                }
                catch (Exception ee)
                {
                    _isExceptionOccured = true;
                    errorMessage = ee.Message;
                }
            }

            if (!_isExceptionOccured && m_ExtractedMetadataTable != null && !_isExceptionOccured)
            {
                #region Display all fields that are Exist in Metadata file as columns

                //Make the displayed field names in clean format if they are encoded
                foreach (DataColumn extractedDataColumn in m_ExtractedMetadataTable.Columns)
                {
                    extractedDataColumn.ColumnName = HttpUtility.HtmlDecode(extractedDataColumn.ColumnName);
                }
                #endregion


            }

            if (_isExceptionOccured)
            {
                throw new Exception(errorMessage);
            }
            else
            {
                _totalRecordCount = totalRecordCount;
                return true;
            }
        }




        /// <summary>
        /// Reads the selected page of metadatafile
        /// </summary>
        public static void ReadMetadataFileAsPage(int startIndex, int count)
        {
            // startIndex is a zero-based data row and count the page size; the file and sheet come
            // from the shared fields set by an earlier load. Each call replaces the table's rows,
            // so the shared table holds only the current page.
            string errorMessage = "";
            bool _isExceptionOccured = false;

            string _fileToLoad = _metadataFile;

            string sheetName = _metadataSheetName;

            if (!File.Exists(_fileToLoad))
            {
                errorMessage = string.Format("{0} file not found.", _fileToLoad);
                _isExceptionOccured = true;
            }
            else if (_fileToLoad.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                m_ExtractedMetadataTable.Rows.Clear();
                // Spreadsheet row 1 holds the headers, so data line n is sheet row n + 1. The first
                // page reloads the header.
                if (startIndex == 0)
                {
                    m_ExtractedMetadataTable.Columns.Clear();
                    m_ExtractedMetadataTable = OpenXmlManager.GetExtractedMetadataTable(_fileToLoad, sheetName, 1, 1, ref errorMessage);
                }
                // The returned table replaces the header-only one, so its columns come from
                // OpenXmlManager. For example, startIndex 0 with count 50 asks for sheet rows 2 to
                // 51.
                m_ExtractedMetadataTable = OpenXmlManager.GetExtractedMetadataTable(_fileToLoad, sheetName, startIndex + 2, count, ref errorMessage);
            }
            else
            {
                if (m_ExtractedMetadataTable != null)
                {
                    m_ExtractedMetadataTable.Rows.Clear();
                    // Columns are rebuilt from the header on every page, with any quote characters
                    // left at either end of a name stripped off.
                    m_ExtractedMetadataTable.Columns.Clear();

                    string[] entityValues = GetEntityValues(GetFileLine(_fileToLoad, 0));

                    _productSettings = new ProductSettings();

                    string delimiter = _productSettings.JetTextDelimiter;

                    if (delimiter == string.Empty) delimiter = ",";

                    foreach (string entity in entityValues)
                    {
                        m_ExtractedMetadataTable.Columns.Add(entity.Trim("\"".ToCharArray()));
                    }

                    var lineIndices = Enumerable.Range(startIndex + 1, count);

                    // Each page reads the file from its start and tests every line index against
                    // the requested range.
                    foreach (string line in GetFileLines(_fileToLoad, lineIndices))
                    {
                        try
                        {
                            string[] values = GetEntityValues(line);
                            if (values != null)
                            {
                                // A row with more values than columns gets extra columns named by
                                // position, so three headers and a five-value row add Column3 and
                                // Column4. A row with fewer values leaves the remaining columns at
                                // their default. Any row that Rows.Add still rejects is logged by
                                // the catch and skipped.
                                if (values.Count() > m_ExtractedMetadataTable.Columns.Count)
                                {
                                    for (int columnIndex = m_ExtractedMetadataTable.Columns.Count; columnIndex < values.Count(); columnIndex++)
                                    {
                                        string newColumnName = "Column" + columnIndex;

                                        if (!m_ExtractedMetadataTable.Columns.Contains(newColumnName))
                                        {
                                            m_ExtractedMetadataTable.Columns.Add(new DataColumn(newColumnName));
                                        }
                                    }
                                }
                                m_ExtractedMetadataTable.Rows.Add(values);
                            }
                        }
                        catch (Exception ee)
                        {
                            ErrorLogWriter.ActiveErrorLogWriter.WriteToLog(Resources.ModuleName, Resources.ExceptionOccurredWhenRetrievingEntity, new object[]
                                {
                                    "line",
                                    line,
                                    ee.Message
                                });
                        }
                    }
                }
            }

            // Only the missing-file case sets the flag; per-line problems were logged above
            // instead.
            if (_isExceptionOccured)
            {
                throw new Exception(errorMessage);
            }
        }

        #endregion

        public static int GetFileLinesCount(string path)
        {
            // Counts the lines after the first, streaming the file rather than loading it whole;
            // an empty file gives 0.
            return (from line in File.ReadLines(path).Skip(1) select line).Count();
        }

        internal static string GetFileLine(string path, int indexOfLine)
        {
            return File.ReadLines(path).ElementAtOrDefault<string>(indexOfLine);
        }

        public static IEnumerable<string> GetFileLines(string fileName, IEnumerable<int> lineIndices)
        {
            // Indices are zero-based over every line, header included. The result is lazy, so the
            // file is opened and read only when the caller enumerates it.
            return File.ReadLines(fileName).Where((l, i) => lineIndices.Contains(i));
        }

        #region Internal function

        internal static IEnumerable<string> GetFileLines(string fileName)
        {
            // All lines after the header, read lazily on enumeration.
            return File.ReadLines(fileName).Skip(1);
        }

        #endregion

        #endregion

    }
}
