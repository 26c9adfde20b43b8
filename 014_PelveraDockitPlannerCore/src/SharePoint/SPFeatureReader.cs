/*
 * Loads one SharePoint version's feature catalog from a delimited text file into an in-memory
 * DataTable keyed by feature id, and answers lookups against it. The constructor picks the file
 * from the version family and settings folder. MountAsync must finish before lookups; until then
 * the table has no columns, so lookups only log and fall back. Both lookups filter by id and never
 * throw: on a miss or error they log and return the id itself, or a FeatureInfo holding only the
 * id.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.Utilities;
using System.Data;
using System.IO;
using DelimitedTextFileParser = Pelvera.DocKIT.Core.Utilities.DelimitedTextFileParser;
using ParserState = Pelvera.DocKIT.Core.Utilities.ParserState;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Result of TryGetDependentFeatures; Id starts empty and Dependencies is null until assigned.
    /// </summary>
    internal class FeatureInfo
    {
        public bool IsSite
        {
            get { return _isSite; }
            set { _isSite = value; }
        }
        public List<string> Dependencies
        {
            get { return _dependencies; }
            set { _dependencies = value; }
        }
        public string Id
        {
            get { return _Id; }
            set { _Id = value; }
        }
        public bool IsHiddenFeature
        {
            get { return _isHiddenFeature; }
            set { _isHiddenFeature = value; }
        }
        private string _Id = string.Empty;
        private bool _isSite;
        private bool _isHiddenFeature;
        private List<string> _dependencies;
    }

    internal class SPFeatureReader
    {
        private string _FeaturePath;
        private DataTable _table;
        private int _recordCount;

        private DataTable Content
        {
            get { return _table; }
        }

        private DataColumnCollection Columns
        {
            get { return _table.Columns; }
        }

        private int RecordCount
        {
            get { return _recordCount; }
        }
        private Pelvera.DocKIT.Utilities.SPVersionFamily SPFamilyInfo = Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2016;
        private string path = SharePointMigrationConstants.DefaultSettingsFolderPath();
        public SPFeatureReader(Pelvera.DocKIT.Utilities.SPVersionFamily SPfamily, string settingsFolderPath)
        {
            // Set before SetFamilyInfo because that method combines this folder with the family's
            // file name; the field initializer's default folder is replaced here.
            path = settingsFolderPath;
            SetFamilyInfo(SPfamily);
            _table = new DataTable();
        }

        /// <summary>
        /// Maps the four listed families to their feature file; any other value matches no case and
        /// leaves _FeaturePath null.
        /// </summary>
        private void SetFamilyInfo(Pelvera.DocKIT.Utilities.SPVersionFamily SPfamily)
        {
            try
            {
                switch (SPfamily)
                {
                    case Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2016:
                        _FeaturePath = Path.Combine(path, SharePointMigrationConstants.SharePoint2016FeaturesFile());
                        break;
                    case Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2013:
                        _FeaturePath = Path.Combine(path, SharePointMigrationConstants.SharePoint2013FeaturesFile());
                        break;
                    case Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2010:
                        _FeaturePath = Path.Combine(path, SharePointMigrationConstants.SharePoint2010FeaturesFile());
                        break;
                    case Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2007:
                        _FeaturePath = Path.Combine(path, SharePointMigrationConstants.SharePoint2007FeaturesFile());
                        break;
                }
            }
            catch (Exception x)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SharePointMigrationConstants.FeatureReaderLogSource(), SharePointMigrationConstants.SetFamilyInfoError(), SPFamilyInfo.ToString(), x.Message);
            }
        }

        /// <summary>
        /// Runs the load as a thread-pool task that returns true once the loop ends; only a file
        /// the parser cannot open faults it. Columns.Add throws on a name already present, so
        /// mounting the same instance twice fails at the column step.
        /// </summary>
        internal Task<bool> MountAsync()
        {
            return Task.Run<bool>(() =>
            {
                using (var csvReader = new DelimitedTextFileParser(_FeaturePath))
                {
                    // The parser tells of a file it cannot open by its result; the task faults then.
                    if (!csvReader.Open())
                        throw new FileNotFoundException(SharePointMigrationConstants.MountFeaturesError(), _FeaturePath);

                    csvReader.Columns.ForEach(column =>
                    {
                        _table.Columns.Add(column, typeof(string));
                    });

                    // With the id column as primary key, a row whose id is already loaded makes
                    // Rows.Add throw a ConstraintException; the catch below logs it and drops the
                    // row, so the first occurrence wins.
                    DataColumn keyColumn = _table.Columns[SharePointMigrationConstants.FeatureIdColumn()];
                    _table.PrimaryKey = new DataColumn[] { keyColumn };

                    // A row whose callback names a column not in the table throws on assignment,
                    // is logged, and the loop goes on with the next line.
                    while (csvReader.State != ParserState.EndOfFile)
                    {
                        try
                        {
                            var currentRow = _table.NewRow();

                            var isValid = csvReader.ReadAndParseLine((columnName, columnValue) =>
                            {
                                currentRow[columnName] = columnValue;
                            });

                            // Kept only when the parser calls the line valid and is not faulted;
                            // AcceptChanges marks each added row unchanged at once.
                            if (isValid && csvReader.State != ParserState.Faulted)
                            {
                                _table.Rows.Add(currentRow);
                                _table.AcceptChanges();
                                _recordCount++;
                            }
                        }
                        catch (Exception x)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, SharePointMigrationConstants.FeatureReaderLogSource(), SharePointMigrationConstants.MountFeaturesError(), x.Message);
                        }
                    }
                }
                return true;
            });
        }

        /// <summary>
        /// Returns the display name of the row matching the id. When the row is missing, its
        /// display name is DBNull, or the filter fails, the error is logged and the id itself is
        /// returned, e.g. an unknown id comes back unchanged.
        /// </summary>
        public string TryGeFeatureDisplayname(string FeatureId)
        {
            try
            {
                DataRow result = _table.Select(string.Format(SharePointMigrationConstants.FeatureIdFilterFormat(), FeatureId.Quoted())).FirstOrDefault();
                if (result != null && result[SharePointMigrationConstants.FeatureDisplayNameColumn()] != DBNull.Value)
                {
                    return result[SharePointMigrationConstants.FeatureDisplayNameColumn()].ToString();
                }
                else
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, SharePointMigrationConstants.FeatureReaderLogSource(), SharePointMigrationConstants.GetFeatureDisplayNameError(), FeatureId, SharePointMigrationConstants.FeatureNotFoundMessage());
                }
            }
            catch (Exception x)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SharePointMigrationConstants.FeatureReaderLogSource(), SharePointMigrationConstants.GetFeatureDisplayNameError(), FeatureId, x.Message);
            }
            return FeatureId;
        }

        /// <summary>
        /// The id and an empty dependency list are set first, so every path, including logged
        /// failures, returns a usable object.
        /// </summary>
        public FeatureInfo TryGetDependentFeatures(string FeatureId)
        {
            var fInfo = new FeatureInfo();
            fInfo.Id = FeatureId;
            fInfo.Dependencies = new List<string>();
            try
            {
                DataRow result = _table.Select(string.Format(SharePointMigrationConstants.FeatureIdFilterFormat(), FeatureId.Quoted())).FirstOrDefault();
                if (result != null)
                {
                    // DataTable string comparison is case-insensitive by default, so the stored id
                    // may differ in case from the argument; the stored form is kept.
                    fInfo.Id = result[SharePointMigrationConstants.FeatureIdColumn()].ToString();

                    // Exact, case-sensitive matches; any other text, including the empty text of
                    // DBNull, gives false.
                    fInfo.IsSite = result[SharePointMigrationConstants.FeatureScopeColumn()].ToString() == SharePointMigrationConstants.SiteScopeValue() ? true : false;
                    fInfo.IsHiddenFeature = result[SharePointMigrationConstants.FeatureHiddenColumn()].ToString() == SharePointMigrationConstants.HiddenTrueValue() ? true : false;

                    if (result[SharePointMigrationConstants.FeatureDependenciesColumn()] != DBNull.Value)
                    {
                        string dependencies = result[SharePointMigrationConstants.FeatureDependenciesColumn()].ToString();
                        // Whitespace-only text counts as no dependencies, but non-blank text is
                        // used untrimmed, so spaces around entries remain.
                        if (!string.IsNullOrEmpty(dependencies.Trim()))
                        {
                            // Contains tests the whole separator string while Split uses each of
                            // its characters. Two separators in a row give an empty entry, e.g.
                            // two ids with two separators between them yield three entries.
                            // Without a separator the whole text is the single dependency.
                            if (dependencies.Contains(SharePointMigrationConstants.DependencySeparator()))
                                fInfo.Dependencies = dependencies.Split(SharePointMigrationConstants.DependencySeparator().ToCharArray()).ToList();
                            else
                                fInfo.Dependencies.Add(dependencies);
                        }
                    }
                }
                return fInfo;
            }
            catch (Exception x)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SharePointMigrationConstants.FeatureReaderLogSource(), SharePointMigrationConstants.GetDependentFeaturesError(), FeatureId, x.Message);
            }
            return fInfo;
        }
    }
}
