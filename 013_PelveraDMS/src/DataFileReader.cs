/*
 * Loads rows from a delimited text file or an .xlsx workbook into the ContentTable of an
 * IDataFileReadable or IDataFilePageable, either all at once (Fill) or one page at a time
 * (FillPage), and counts rows with COUNT(*) queries. For text files,
 * FileInfoFetcher.GenerateConnectionString builds an OLE DB text connection and replaces the
 * object's SheetName with the bare file name, so the query targets that file. Files ending in
 * .xlsx go to OpenXmlManager instead. FillPage keeps its connection and adapter on the pageable
 * object between calls, so the page at index 0 must be read first, and the column-based
 * GetRowCount relies on that same open connection.
 */
using System;
using System.Text;
using System.IO;
using System.Data;
using System.Windows.Forms;
using System.Data.OleDb;
using System.Security.Cryptography;
using Pelvera.DMS.Admin;
using Pelvera.Windows.Application;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Data;

namespace Pelvera.DMS
{
    public class DataFileReader
    {
        public static bool Fill(IDataFileReadable readableFile)
        {
            #region Full Code: Changes
            bool _isSucceed = false;
            string errorMessage = "";
            OleDbDataAdapter tempOleDBDataAdapter = null;

            // A missing file returns false without throwing and leaves ContentTable as it was,
            // unlike the other failures, which throw at the end of the method.
            if (!File.Exists(readableFile.FileName))
            {
                errorMessage = string.Format("{0} file not found.", readableFile.FileName);
                return false;
            }


            // The extension test ignores case, so .XLSX also goes to OpenXmlManager. Success there
            // is judged only by the error message staying empty, and the returned table replaces
            // ContentTable outright.
            if (readableFile.FileName.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                readableFile.ContentTable = OpenXmlManager.GetExtractedMetadataTable(readableFile.FileName,readableFile.SheetName, ref errorMessage);
                if (string.IsNullOrEmpty(errorMessage))
                {
                    _isSucceed = true;
                }
            }
            else
            {
                try
                {

                    // GenerateConnectionString points the connection at the file's folder and
                    // hands back the file name through the ref argument; writing it back to
                    // SheetName makes the bracketed table name in the query the file itself.
                    string tempSheetName = readableFile.SheetName;

                    StringBuilder connectionStringBuilder = new StringBuilder(FileInfoFetcher.GenerateConnectionString(readableFile.FileName, ref tempSheetName));

                    readableFile.SheetName = tempSheetName;

                    // Fields, SheetName and FilterString are pasted in as they stand: "*",
                    // "data.csv" and "WHERE Status='A'" give SELECT * FROM [data.csv] WHERE
                    // Status='A', and an empty filter simply ends the query after the table name.
                    tempOleDBDataAdapter = new OleDbDataAdapter(String.Format("SELECT {0} FROM [{1}] {2}", readableFile.Fields, readableFile.SheetName, readableFile.FilterString), connectionStringBuilder.ToString());
                    // An existing table is reused, so Fill appends to any rows it already holds
                    // rather than replacing them.
                    if (readableFile.ContentTable == null)
                        readableFile.ContentTable = new DataTable();

                    tempOleDBDataAdapter.Fill(readableFile.ContentTable);

                    // AcceptChanges leaves every loaded row Unchanged, so only later edits show up
                    // as pending changes.
                    readableFile.ContentTable.AcceptChanges();

                    _isSucceed = true;
                }
                catch (Exception ee)
                {
                    errorMessage = errorMessage + ee.Message;
                    ErrorLogWriter.ActiveErrorLogWriter.WriteToLog(Resources.Application.Name, "Data Filling Failed", ee.Message);
                }
                finally
                {
                    // Runs in finally so the adapter is disposed whether the fill succeeded or
                    // threw.
                    if (tempOleDBDataAdapter != null)
                    {
                        tempOleDBDataAdapter.Dispose();
                        tempOleDBDataAdapter = null;
                    }
                }
            }

            #endregion

            if (!_isSucceed)
            {
                // Any failure clears ContentTable before throwing, so after an exception callers
                // find null rather than a partly filled table.
                readableFile.ContentTable = null;
                throw new Exception(errorMessage);
            }
            return _isSucceed;
        }


        /// <summary>
        /// startIndex is a zero-based data row and count the page size. Only a call with startIndex
        /// 0 opens the file; later calls reuse the Connection and Adapter that the first call
        /// stored on pageableFile.
        /// </summary>
        public static bool FillPage(IDataFilePageable pageableFile, int startIndex, int count, bool closeConnection)
        {
            string errorMessage = "";
            bool excpetionOccured = false;

            if (startIndex == 0)
            {

                if (!File.Exists(pageableFile.FileName))
                {

                    errorMessage = string.Format("{0} file not found.", pageableFile.FileName);
                    excpetionOccured = true;

                }
                else if (pageableFile.FileName.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
                {
                    pageableFile.ContentTable = OpenXmlManager.GetExtractedMetadataTable(pageableFile.FileName, pageableFile.SheetName, ref errorMessage);
                    if (!string.IsNullOrEmpty(errorMessage))
                    {
                        excpetionOccured = true;
                    }
                }
                else
                {
                    string tempSheetName = pageableFile.SheetName;

                    try
                    {
                        StringBuilder connectionStringBuilder = new StringBuilder(FileInfoFetcher.GenerateConnectionString(pageableFile.FileName, ref tempSheetName));
                        pageableFile.SheetName = tempSheetName;
                        // The connection is opened and kept on the pageable object, not disposed
                        // here, because every later page and GetRowCount(pageable, column) run on
                        // it.
                        pageableFile.Connection = new OleDbConnection(connectionStringBuilder.ToString());
                        pageableFile.Connection.Open();


                        pageableFile.Adapter = new OleDbDataAdapter(String.Format("SELECT {0} FROM [{1}] {2}", pageableFile.Fields,
                                                                        pageableFile.SheetName, pageableFile.FilterString),
                                                                        pageableFile.Connection);
                        if (pageableFile.ContentTable == null)
                            pageableFile.ContentTable = new DataTable();
                    }
                    catch (Exception ee)
                    {
                        errorMessage += ee.Message;
                        excpetionOccured = true;
                    }
                }
            }
            // Paging needs a connection and an adapter, and only the text branch above creates
            // them; after an error nothing is filled.
            if (!excpetionOccured && pageableFile.Connection != null && pageableFile.Adapter != null && pageableFile.ContentTable != null)
            {
                // Rows are cleared first so the table holds just this page. The Fill(start, max,
                // table) overload skips startIndex records and adds at most count, so 50 and 25
                // load data rows 50 to 74, counting from zero.
                pageableFile.ContentTable.Rows.Clear();
                // Errors from this fill are not caught here; they reach the caller directly,
                // before CloseConnection runs.
                pageableFile.Adapter.Fill(startIndex, count, pageableFile.ContentTable);
            }

            // CloseConnection runs even when setup failed, before that error is thrown, so a
            // caller's request to close is honored on both paths.
            if (closeConnection)
            {
                pageableFile.CloseConnection();
            }

            if (excpetionOccured)
            {
                throw new Exception(errorMessage);
            }

            return (!excpetionOccured);

        }

        /// <summary>
        /// Opens a short-lived connection of its own and runs SELECT COUNT(*) over the file named
        /// by the rewritten SheetName. The connection is closed in finally, and a missing file or
        /// any query error is thrown as an Exception.
        /// </summary>
        public static Int64 GetRowCount(IDataFileReadable readableFile)
        {
            OleDbConnection tempOleDBConnection = null;
            string errorMessage = "";
            Int64 totalRows = 0;
            bool isExceptionOccured = false;

            if (!File.Exists(readableFile.FileName))
            {
                errorMessage = string.Format("{0} file not found.", readableFile.FileName);
                isExceptionOccured = true;
            }
            else
            {
                string tempSheetName = readableFile.SheetName;
                try
                {
                    StringBuilder connectionStringBuilder = new StringBuilder(FileInfoFetcher.GenerateConnectionString(readableFile.FileName, ref tempSheetName));
                    readableFile.SheetName = tempSheetName;
                    tempOleDBConnection = new OleDbConnection(connectionStringBuilder.ToString());
                    tempOleDBConnection.Open();

                    totalRows = 0;

                    OleDbCommand tempOleDBCommand = new OleDbCommand();
                    tempOleDBCommand.Connection = tempOleDBConnection;
                    tempOleDBCommand.CommandText = string.Format("SELECT COUNT(*) FROM [{0}]", readableFile.SheetName);
                    // Convert.ToInt64 accepts whichever numeric type the provider returns for
                    // COUNT(*).
                    totalRows = Convert.ToInt64(tempOleDBCommand.ExecuteScalar());
                    tempOleDBCommand.Dispose();

                }
                catch (Exception ee)
                {
                    errorMessage += ee.Message;
                    isExceptionOccured = true;
                }
                finally
                {
                    if (tempOleDBConnection != null)
                    {
                        tempOleDBConnection.Close();
                        tempOleDBConnection.Dispose();
                        tempOleDBConnection = null;
                    }
                }
            }

            if (isExceptionOccured)
            {
                throw new Exception(errorMessage);
            }
            return totalRows;
        }

        /// <summary>
        /// Runs on the connection already opened by FillPage, so it must follow a first-page
        /// FillPage call that has not closed it. The format puts the sheet in {1} and the column in
        /// {0}: column Name on data.csv gives SELECT COUNT(*) FROM [data.csv] WHERE
        /// [Name]&lt;&gt;''. Under SQL comparison rules, rows holding empty text or NULL in that
        /// column are not counted.
        /// </summary>
        public static Int64 GetRowCount(IDataFilePageable pageableFile, string columnName)
        {
            bool isExceptionOccured = false;
            string errorMessage = "";
            Int64 totalRows = 0;

            OleDbCommand tempOleDBCommand = null;

            try
            {

                tempOleDBCommand = new OleDbCommand();
                tempOleDBCommand.Connection = pageableFile.Connection;
                tempOleDBCommand.CommandText = string.Format("SELECT COUNT(*) FROM [{1}] WHERE [{0}]<>'' ", columnName, pageableFile.SheetName);
                totalRows = Convert.ToInt64(tempOleDBCommand.ExecuteScalar());
            }
            catch (Exception ee)
            {
                isExceptionOccured = true;
                errorMessage = ee.Message;
            }
            finally
            {
                if (tempOleDBCommand != null)
                {
                    tempOleDBCommand.Dispose();
                    tempOleDBCommand = null;
                }

            }

            if (isExceptionOccured)
                throw new Exception(errorMessage);

            return totalRows;
        }
    }
}
