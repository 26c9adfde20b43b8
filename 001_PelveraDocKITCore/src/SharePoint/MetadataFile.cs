/*
 * Loads a metadata file into an in-memory DataTable so that rows can later be looked up by path;
 * the file is either an Excel workbook sheet or a delimited text file. MountAsync runs on a
 * thread-pool task and picks a reader by file extension. Excel sheets are read through
 * OpenXmlManager, either whole or one page at a time. Other files are parsed line by line into
 * string columns keyed on path and name. Excel failures are logged through LogService and returned
 * as false, but the delimited branch has no catch, so its exceptions fault the task. GetRowCount
 * fills TotalRowsCount for paging, and GetMetadataRow, Content and Columns read the table that a
 * successful mount leaves behind.
 */
using System;
using System.Threading.Tasks;
using System.Data;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Core.Logging;
using System.IO;
using Pelvera.DocKIT.Core.Azure;
using System.Linq;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Represents a file containing metadata for DOCKIT365.
    /// </summary>
    public class MetadataFile
    {
        #region Constants
        /// <summary>
        /// Header text is matched exactly against DataTable column names. File Path is required by
        /// both readers, while File Name is required only for delimited files.
        /// </summary>
        private const string FILE_PATH_COLUMN = "File Path";
        private const string FILE_NAME_COLUMN = "File Name";
        #endregion

        #region Member Fields
        /// <summary>
        /// If this is set before mounting, Excel extraction reads only the window given by RowIndex
        /// and NoOfRowsCount instead of the whole sheet.
        /// </summary>
        public bool IsPagination;
        private string path;
        private FileSystemInfoCache file;
        /// <summary>
        /// Holds the mounted rows. An Excel mount replaces this table with the one OpenXmlManager
        /// returns, while a delimited mount adds columns and rows to the table made in the
        /// constructor.
        /// </summary>
        private DataTable dtcontent;
        /// <summary>
        /// Only the delimited reader increments this, so RecordCount stays 0 after an Excel mount.
        /// </summary>
        private int rcount;
        private DelimitedTextFileParser parser;
        private CMPackageCloudImportMetaDataEntity currentEntity;
        #endregion

        #region Constructor
        /// <summary>
        /// Initializes an instance of the MetadataFile class.
        /// </summary>
        /// <param name="path">An absolute, rooted path of a local file.</param>
        public MetadataFile(string path)
        {
            this.path = path;
            file = new FileSystemInfoCache(path, FileAttributes.Normal);
            dtcontent = new DataTable();
            Format = DelimitedFileFormat.CommaSeparated;
        }

        public MetadataFile(string path, string sheetname)
        {
            this.path = path;
            file = new FileSystemInfoCache(path, FileAttributes.Normal);
            dtcontent = new DataTable();
            // A null sheet name is stored as "". The parameterless MountAsync and GetRowCount
            // overwrite this value whenever Product.Project is set.
            SheetName = string.IsNullOrEmpty(sheetname) ? "" : sheetname;
            Format = DelimitedFileFormat.CommaSeparated;
        }
        #endregion


        /// <summary>
        /// Reads and caches all records present in the metadata file via background thread.
        /// </summary>
        public Task<bool> MountAsync()
        {
            return Task.Run(() =>
            {
                if (file.Extension.Equals(Constants.EXCEL_FILE_EXTENSION, StringComparison.InvariantCultureIgnoreCase))
                {
                    // The project's sheet name takes precedence over the one passed to the
                    // constructor and is kept in SheetName for later calls.
                    if (Product.Project != null)
                    {
                        SheetName = Product.Project.MetadataFile.SheetName;
                    }

                    try
                    {
                        // Checking the workbook's sheet list first produces a specific
                        // sheet-not-found log entry instead of a generic extraction error.
                        if (!OpenXmlManager.GetSheets(path).Contains(SheetName))
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileContentStateInvalid, new string[] { string.Format(Strings.ErrorMsgSheetNotFound, SheetName, path) });
                            return false;
                        }

                        string errValue = string.Empty;

                        // With pagination on, RowIndex and NoOfRowsCount are passed through so
                        // that only that slice of the sheet is loaded.
                        if (!IsPagination)
                            dtcontent = OpenXmlManager.GetExtractedMetadataTable(path, SheetName, ref errValue);
                        else
                            dtcontent = OpenXmlManager.GetExtractedMetadataTable(path, SheetName, RowIndex, NoOfRowsCount, ref errValue);

                        // Extraction signals trouble either with a null table or with text in
                        // errValue, and either one counts as failure. In that case dtcontent may
                        // be left null for later readers.
                        if (dtcontent == null || !string.IsNullOrEmpty(errValue))
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileContentStateInvalid, new string[] { string.Format(Strings.ErrorMsgInvalidSheetData, SheetName, errValue) });
                            return false;
                        }
                        // Only the File Path header is required here, and no primary key is set on
                        // the returned table in this code.
                        if (dtcontent.Columns.IndexOf(FILE_PATH_COLUMN) == -1)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileContentStateInvalid, new string[] { string.Format(Strings.ErrorMsgInvalidSheetDataColHeader, SheetName) });
                            return false;
                        }

                        return true;
                    }
                    catch (Exception exc)
                    {
                        // After logging the path, sheet and exception message, control falls
                        // through to the final return false.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileMetadataDataInitError, new string[] { path, SheetName, exc.Message });
                    }
                }
                else
                {
                    using (DelimitedTextFileParser parser = new DelimitedTextFileParser(path))
                    {
                        parser.Open();
                        // Every header becomes a string column on the existing table. Mounting the
                        // same instance a second time would therefore add duplicate column names
                        // and throw, so mount a delimited file once per instance.
                        parser.Columns.ForEach(column => dtcontent.Columns.Add(column, typeof(string)));

                        DataColumn dcFilePath = dtcontent.Columns[FILE_PATH_COLUMN];
                        DataColumn dcFileName = dtcontent.Columns[FILE_NAME_COLUMN];
                        // If either key column is missing, the method logs the file name and
                        // returns false, and the columns already added stay in the table.
                        if (dcFilePath == null || dcFileName == null)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileContentStateInvalid, new string[] { string.Format(Strings.ErrorMsgInitialColumnHeader, FileName) });
                            return false;
                        }
                        // For example, a header of "File Path,File Name,Title" followed by two
                        // data lines gives three string columns, a key on the first two, and a
                        // RecordCount of 2. Two lines with the same path and name make Rows.Add
                        // throw a ConstraintException, which nothing here catches.
                        dtcontent.PrimaryKey = new DataColumn[] { dcFilePath, dcFileName };

                        while (parser.State == ParserState.Open)
                        {
                            DataRow currentRow = dtcontent.NewRow();
                            // The callback writes each parsed value into column c of the new row.
                            // The row is kept only when the call returns true and the parser has
                            // not faulted; otherwise it is dropped and the loop checks the state
                            // again.
                            if (parser.ReadAndParseLine((c, d) => currentRow[c] = d))
                            {
                                if (parser.State != ParserState.Faulted)
                                {
                                    dtcontent.Rows.Add(currentRow);
                                    // Accepting changes right away marks each row as Unchanged, so
                                    // the table carries no pending edits.
                                    dtcontent.AcceptChanges();
                                    rcount++;
                                }
                            }
                        }
                    }

                    return true;
                }

                // Reached only when the Excel branch caught an exception.
                return false;
            });
        }

        /// <summary>
        /// Reads and caches all records present in the metadata file via background thread.
        /// </summary>
        public Task<bool> MountAsync(string sheetName)
        {
            // Works like the parameterless overload, except that the sheet comes from the argument
            // and Product.Project is never consulted.
            return Task.Run(() =>
            {
                if (file.Extension.Equals(Constants.EXCEL_FILE_EXTENSION, StringComparison.InvariantCultureIgnoreCase))
                {
                    SheetName = sheetName;

                    try
                    {
                        if (!OpenXmlManager.GetSheets(path).Contains(SheetName))
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileContentStateInvalid, new string[] { string.Format(Strings.ErrorMsgSheetNotFound, SheetName, path) });
                            return false;
                        }

                        string errValue = string.Empty;

                        if (!IsPagination)
                            dtcontent = OpenXmlManager.GetExtractedMetadataTable(path, SheetName, ref errValue);
                        else
                            dtcontent = OpenXmlManager.GetExtractedMetadataTable(path, SheetName, RowIndex, NoOfRowsCount, ref errValue);

                        if (dtcontent == null || !string.IsNullOrEmpty(errValue))
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileContentStateInvalid, new string[] { string.Format(Strings.ErrorMsgInvalidSheetData, SheetName, errValue) });
                            return false;
                        }
                        if (dtcontent.Columns.IndexOf(FILE_PATH_COLUMN) == -1)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileContentStateInvalid, new string[] { string.Format(Strings.ErrorMsgInvalidSheetDataColHeader, SheetName) });
                            return false;
                        }

                        return true;
                    }
                    catch (Exception exc)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileMetadataDataInitError, new string[] { path, SheetName, exc.Message });
                    }
                }
                else
                {
                    using (DelimitedTextFileParser parser = new DelimitedTextFileParser(path))
                    {
                        parser.Open();
                        parser.Columns.ForEach(column => dtcontent.Columns.Add(column, typeof(string)));

                        DataColumn dcFilePath = dtcontent.Columns[FILE_PATH_COLUMN];
                        DataColumn dcFileName = dtcontent.Columns[FILE_NAME_COLUMN];
                        if (dcFilePath == null || dcFileName == null)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileContentStateInvalid, new string[] { string.Format(Strings.ErrorMsgInitialColumnHeader, FileName) });
                            return false;
                        }
                        dtcontent.PrimaryKey = new DataColumn[] { dcFilePath, dcFileName };

                        while (parser.State == ParserState.Open)
                        {
                            DataRow currentRow = dtcontent.NewRow();
                            if (parser.ReadAndParseLine((c, d) => currentRow[c] = d))
                            {
                                if (parser.State != ParserState.Faulted)
                                {
                                    dtcontent.Rows.Add(currentRow);
                                    dtcontent.AcceptChanges();
                                    rcount++;
                                }
                            }
                        }
                    }

                    return true;
                }

                return false;
            });
        }

        // Private
        void Dispose()
        {
            // Disposes the parser field and clears it. The parsers created in MountAsync are
            // locals that their using blocks dispose.
            if (parser != null)
            {
                parser.Dispose();
                parser = null;
            }
        }
        void AddColumn(string column)
        {
            dtcontent.Columns.Add(column, typeof(string));
        }

        public Task<long> GetRowCount()
        {
            // Sets and returns TotalRowsCount for Excel files only. For other extensions, or when
            // counting throws, the task returns whatever value TotalRowsCount already held.
            return Task.Run(() =>
            {
                if (file.Extension.Equals(Constants.EXCEL_FILE_EXTENSION, StringComparison.InvariantCultureIgnoreCase))
                {
                    if (Product.Project != null)
                    {
                        SheetName = Product.Project.MetadataFile.SheetName;
                    }
                    try
                    {
                        string errValue = string.Empty;

                        // errValue is not examined here, so whatever count comes back is stored as
                        // it is.
                        TotalRowsCount = OpenXmlManager.GetRowCount(path, SheetName, ref errValue);
                    }
                    catch (Exception exc)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileMetadataDataInitError, new string[] { path, SheetName, exc.Message });
                    }
                }

                return TotalRowsCount;
            });
        }

        public Task<long> GetRowCount(string sheetName)
        {
            return Task.Run(() =>
            {
                if (file.Extension.Equals(Constants.EXCEL_FILE_EXTENSION, StringComparison.InvariantCultureIgnoreCase))
                {
                    // The argument replaces SheetName without looking at Product.Project and stays
                    // in place for later mounts.
                    SheetName = sheetName;

                    try
                    {
                        string errValue = string.Empty;

                        TotalRowsCount = OpenXmlManager.GetRowCount(path, SheetName, ref errValue);
                    }
                    catch (Exception exc)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.MetadataFile, Strings.FileMetadataDataInitError, new string[] { path, SheetName, exc.Message });
                    }
                }

                return TotalRowsCount;
            });
        }

        public DataRow GetMetadataRow(string path)
        {
            // The filter is built from Strings.MetadataFileFilterCondition with the quoted path,
            // and the parameter shadows the path field. This needs a mounted, non-null table and
            // returns null when no row matches.
            return dtcontent.Select(string.Format(Strings.MetadataFileFilterCondition, path.Quoted())).FirstOrDefault();
        }

        // Properties

        public string FileName
        {
            get { return file.Name; }
        }
        public string FilePath
        {
            get { return path; }
        }
        /// <summary>
        /// Shared by the mount and count methods, each of which may overwrite it before reading the
        /// sheet.
        /// </summary>
        public string SheetName
        {
            set;
            get;
        }
        /// <summary>
        /// Used only by paged Excel extraction, together with NoOfRowsCount.
        /// </summary>
        public int RowIndex { get; set; }
        public int NoOfRowsCount { get; set; }
        /// <summary>
        /// Filled by GetRowCount and left unchanged by a failed count.
        /// </summary>
        public long TotalRowsCount { get; set; }
        public DelimitedFileFormat Format
        {
            get;
            private set;
        }
        /// <summary>
        /// Returns the live table that mounting fills, so changes made through this reference
        /// affect later lookups.
        /// </summary>
        public DataTable Content
        {
            get { return dtcontent; }
        }
        public int RecordCount
        {
            get { return rcount; }
        }
        public DataColumnCollection Columns
        {
            get { return dtcontent.Columns; }
        }
        public CMPackageCloudImportMetaDataEntity CurrentEntity
        {
            get { return currentEntity; }
        }
    }
}
