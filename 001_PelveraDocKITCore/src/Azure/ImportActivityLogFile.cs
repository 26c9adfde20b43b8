/*
 * Loads one container's delimited activity log into an in-memory DataTable keyed on a single
 * column, so one entry can be found by its id. The constructor only works out the file path: the
 * logs folder, a subfolder from formatting the storage information's JobIndex with ata.idi(), and
 * the file name from ata.jhb(). Nothing is read until Mount runs. Before a successful Mount the
 * table has no primary key, so GetActivity returns null.
 */
using System;
using System.Data;
using System.IO;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.Azure
{
    public class ImportActivityLogFile
    {
        private readonly string activityLogFilePath;
        private readonly string containerFolderPath;
        private readonly System.Data.DataTable dataTable;
        private readonly CMPackageCloudStorageInformation storageInfo;
        private readonly int storageVectorIndex;

        public ImportActivityLogFile(CMPackageCloudStorageInformation storageInformation, string logsFolderPath)
        {
            storageInfo = storageInformation;
            containerFolderPath = logsFolderPath;
            // The index is copied once, so a later change to JobIndex does not move the path.
            storageVectorIndex = storageInfo.JobIndex;
            activityLogFilePath = System.IO.Path.Combine(containerFolderPath, string.Format(Pelvera.DocKIT.UX.View.ata.idi(), (object)storageVectorIndex), Pelvera.DocKIT.UX.View.ata.jhb());
            dataTable = new DataTable();
        }

        public bool Exists => File.Exists(activityLogFilePath);

        public bool Mount()
        {
            // If the file is absent, Mount returns false and leaves the table empty.
            if (Exists)
            {
                try
                {
                    using (var parser = new DelimitedTextFileParser(activityLogFilePath))
                    {
                        parser.Open();
                        // Every column read from the header is typed as string, so all values are
                        // kept as text.
                        parser.Columns.ForEach((column) =>
                        {
                            dataTable.Columns.Add(column, typeof(string));
                        });

                        // The key column, named by ata.kkw(), must be one of the header columns
                        // parsed above.
                        var sourcePathColumn = dataTable.Columns[Pelvera.DocKIT.UX.View.ata.kkw()];
                        dataTable.PrimaryKey = new DataColumn[] { sourcePathColumn };

                        // Each pass reads one line and stops once the parser leaves the Open
                        // state.
                        while (parser.State == ParserState.Open)
                        {
                            var currentRow = dataTable.NewRow();
                            // The callback fills the new row by column name. The row is added only
                            // if the line parsed and the parser did not fault.
                            if (parser.ReadAndParseLine((colName, value) => { currentRow[colName] = value; }))
                            {
                                try
                                {
                                    if (parser.State != ParserState.Faulted)
                                    {
                                        dataTable.Rows.Add(currentRow);
                                        // AcceptChanges marks each row as unchanged once it is
                                        // added.
                                        dataTable.AcceptChanges();
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A row that cannot be added is logged and skipped, so later
                                    // rows still load. For example, a second line with the same
                                    // key value breaks the primary-key constraint and ends up
                                    // here.
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.lzj(), Pelvera.DocKIT.UX.View.ata.lzk(), Pelvera.DocKIT.UX.View.ata.lzl(), activityLogFilePath, ex.Message);
                                }
                            }
                        }
                    }
                    return true;
                }
                catch (Exception ex)
                {
                    // Any other failure returns false, but rows added before the failure stay in
                    // the table.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.UX.View.ata.lzj(), Pelvera.DocKIT.UX.View.ata.lzk(), activityLogFilePath, ex.Message);
                }
            }
            return false;
        }

        public System.Data.DataRow GetActivity(string uniqueID)
        {
            // Find needs a primary key; without one, because Mount never ran or failed early, null
            // is returned instead.
            return dataTable.PrimaryKey.Length == 0 ? null : dataTable.Rows.Find(uniqueID);
        }

        public System.Data.DataTable Content => dataTable;
        public int ContainerIndex => storageVectorIndex;
        public string Path => activityLogFilePath;
    }
}
