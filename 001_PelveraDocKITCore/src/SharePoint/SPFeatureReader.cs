/*
 * Loads a delimited feature table for one SharePoint version family into an in-memory DataTable
 * and answers lookups by feature id from it. The constructor picks the file under the product
 * settings folder for the given family. MountAsync reads that file once into dtGlobal, with the
 * key column as primary key. TryGeFeatureDisplayname and TryGetDependentFeatures then query the
 * table with a filter built from the quoted id. MountAsync has to finish before any lookup; until
 * then the table has no columns, so the filter throws and both lookups log the error and fall back
 * to the id itself.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using Pelvera.DocKIT.Utilities;
using System.IO;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public class SPFeatureReader
    {
        SPVersionFamily spFamily = SPVersionFamily.Office365;
        /// <summary>
        /// Stays null when the family matches none of the four cases below; MountAsync opens
        /// whatever path is stored here.
        /// </summary>
        string spGlobalPath;
        DataTable dtGlobal;
        /// <summary>
        /// Counts only the rows actually added by MountAsync; skipped or faulted lines are not
        /// counted.
        /// </summary>
        int iRowCount;
        DataTable _spTable { get { return dtGlobal; } }
        DataColumnCollection _spColumns { get { return dtGlobal.Columns; } }
        int _spCount { get { return iRowCount; } }

        public SPFeatureReader(SPVersionFamily SPfamily)
        {
            SetFamilyGlobalPath(SPfamily);
            dtGlobal = new DataTable();
        }

        void SetFamilyGlobalPath(SPVersionFamily c)
        {
            try
            {
                switch (c)
                {
                    case SPVersionFamily.Office365:
                        spGlobalPath = System.IO.Path.Combine(Product.SettingsFolderPath, ata.mhz());
                        break;
                    case SPVersionFamily.SharePoint2019:
                        spGlobalPath = System.IO.Path.Combine(Product.SettingsFolderPath, ata.mia());
                        break;
                    case SPVersionFamily.SharePoint2016:
                        spGlobalPath = System.IO.Path.Combine(Product.SettingsFolderPath, ata.mib());
                        break;
                    case SPVersionFamily.SharePoint2013:
                        spGlobalPath = System.IO.Path.Combine(Product.SettingsFolderPath, ata.mic());
                        break;
                }
            }
            catch (Exception ex)
            {
                // Errors while building the path are logged rather than thrown, which leaves
                // spGlobalPath unset.
                LogService.ActiveLogWriter.WriteError(new Guid(), ata.mhv(), ata.mid(), spFamily.ToString(), ex.Message);
            }
        }

        /// <summary>
        /// Runs the whole load on a thread-pool task and completes with true whenever it finishes;
        /// an exception from opening the file or adding the columns faults the task instead. Call
        /// it once per instance, because a second call adds the same column names again and
        /// DataColumnCollection rejects duplicate names.
        /// </summary>
        public Task<bool> MountAsync()
        {
            return Task.Run(() =>
            {
                using (DelimitedTextFileParser tsv = new DelimitedTextFileParser(spGlobalPath))
                {
                    tsv.Open();

                    tsv.Columns.ForEach(column => dtGlobal.Columns.Add(column, typeof(string)));

                    DataColumn primaryKeyColumn = dtGlobal.Columns[ata.Қ()];
                    // Make the id column the primary key column.
                    dtGlobal.PrimaryKey = new DataColumn[] { primaryKeyColumn };
                    // Reads line by line until the parser leaves the Open state.
                    while (tsv.State == ParserState.Open)
                    {
                        try
                        {
                            // A fresh row is made for each line and filled column by column
                            // through the callback; it joins the table only if the parse succeeded
                            // and the parser is not faulted.
                            DataRow currentRow = dtGlobal.NewRow();
                            if (tsv.ReadAndParseLine((column, value) => currentRow[column] = value) && tsv.State != ParserState.Faulted)
                            {
                                dtGlobal.Rows.Add(currentRow);
                                dtGlobal.AcceptChanges();
                                iRowCount++;
                            }
                        }
                        catch (Exception)
                        {
                            // A bad line is dropped and reading goes on; this includes a line
                            // whose id repeats an earlier row and so breaks the primary-key
                            // constraint in Rows.Add.
                            continue;
                        }
                    }
                }
                return true;
            });
        }

        /// <summary>
        /// Returns the display-name column of the row whose key matches FeatureId. It returns
        /// FeatureId itself when no row matches, when the value is DBNull, or when the query
        /// throws, and each of these fallbacks is logged; for example, an id absent from the file
        /// comes back unchanged.
        /// </summary>
        public string TryGeFeatureDisplayname(string FeatureId)
        {
            try
            {
                DataRow GetRow = dtGlobal.Select(string.Format(ata.mht(), FeatureId.Quoted())).FirstOrDefault();
                if (GetRow != null && GetRow[ata.jbt()] != DBNull.Value)
                {
                    return GetRow[ata.jbt()].ToString();
                }
                else
                {
                    LogService.ActiveLogWriter.WriteError(new Guid(), ata.mhv(), ata.mhx(), FeatureId, ata.mhy());
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(new Guid(), ata.mhv(), ata.mhx(), FeatureId, ex.Message);
            }
            return FeatureId;
        }


        /// <summary>
        /// Starts from a result that echoes FeatureId as both id and display name with an empty
        /// dependency list, so a miss or an error still yields a usable object; a matching row
        /// overwrites these values.
        /// </summary>
        public FeatureInfo TryGetDependentFeatures(string FeatureId)
        {
            FeatureInfo result = new FeatureInfo();
            result.Id = FeatureId;
            result.DisplayName = FeatureId;
            result.Dependencies = new List<string>();
            try
            {
                DataRow GetRow = dtGlobal.Select(string.Format(ata.mht(), FeatureId.Quoted())).FirstOrDefault();
                if (GetRow != null)
                {
                    result.Id = GetRow[ata.Қ()].ToString();
                    // IsSite is a plain string comparison against the stored text, so any other
                    // value, including an empty cell, gives false.
                    result.IsSite = GetRow[ata.meo()].ToString() == ata.hnw();
                    // A DBNull display name becomes an empty string here, whereas
                    // TryGeFeatureDisplayname falls back to the id in that case.
                    result.DisplayName = GetRow[ata.jbt()].ToString();

                    if (GetRow[ata.mhu()] != DBNull.Value)
                    {
                        string dependecyText = GetRow[ata.mhu()].ToString();

                        if (!string.IsNullOrEmpty(dependecyText.Trim()))
                        {
                            if (dependecyText.Contains(ata.jaa()))
                            {
                                // Splits on every character of the separator and keeps empty
                                // pieces without trimming them, so two ids joined by the separator
                                // give two entries and a trailing separator adds an empty third
                                // one.
                                result.Dependencies = dependecyText.Split(ata.jaa().ToCharArray()).ToList();
                            }
                            else
                            {
                                result.Dependencies.Add(dependecyText);
                            }
                        }
                    }
                }
                return result;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(new Guid(), ata.mhv(), ata.mhw(), FeatureId, ex.Message);
            }

            // After a logged exception the result may already hold values copied from the row.
            return result;
        }
    }
}
