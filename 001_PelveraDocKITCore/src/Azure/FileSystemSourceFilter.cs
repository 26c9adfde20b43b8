/*
 * Decides whether one file-system item passes the project's file or folder filter conditions by
 * evaluating them as a DataTable expression. ExecuteImportCondition returns true at once when no
 * conditions of the requested kind exist. Otherwise ValidateFilterExpression prepares a file
 * helper, a metadata row and the columns of a static table, and a single empty row is inserted.
 * The file or folder path then fills that row with the item's values while appending one equation
 * per condition to an expression string. DataTable.Select runs the expression against the row, the
 * project's filter case decides whether a match means success, and the public FilterContionState
 * field records the outcome.
 */
using System;
using System.Data;
using System.Linq;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>
    /// Used to filter file based  source.
    /// </summary>
    public sealed class FileSystemSourceFilter
    {
        //Get system information of the file
        private FSFileHelper _fileHelper;
        /// <summary>
        /// The item being filtered, supplied by the constructor; its FullName, Name, Extension,
        /// Length and IsDirectory feed both the table values and the error log entries.
        /// </summary>
        private Pelvera.DocKIT.Core.Utilities.FileSystemInfoCache _fileInfo;
        /// <summary>
        /// Supplies the Project, whose FileFilters, FolderFilters and filter cases drive every
        /// decision below, and the GetMetadataRow lookup.
        /// </summary>
        private readonly CMPackageCloudStorageClient m_CloudStorageClient;
        /// <summary>
        /// Shared by every instance. Its columns are built from both the file and folder filters
        /// during validation, and a column is added whenever a filter property has none yet.
        /// </summary>
        private static DataTable _filterResultTable;
        /// <summary>
        /// Metadata row fetched for the current item during validation; only the MetadataFile case
        /// of AssignValueToTable reads it, and a null row means no value is taken from it.
        /// </summary>
        private DataRow _metaInfoRow;
        //Parses filter expression
        private string _filterExpression;
        /// <summary>
        /// Outcome of the last evaluation, set to NotAvailable, Success, Failed or
        /// TableCreationFailed by the methods below, so a caller can tell an absent filter from a
        /// failed one after ExecuteImportCondition.
        /// </summary>
        public FilterContionState FilterContionState;

        //Data Conversion
        private string[] _dataTypeIntCollection = new string[] { Data.lzw(), Data.maj(), Data.mak(), Data.mal(), Data.mam(), Data.man(),
        Data.mao(), Data.map(), Data.maq(), Data.mar() };
        /// <summary>
        /// Property names in this list get a DateTime column, names in the int list an int column,
        /// and any other name a string column, which decides how Select compares values; the int
        /// list is matched against the property as written, this list against its lowercase form.
        /// </summary>
        private string[] _dataTypeDateTimeCollection = new string[] { Data.myq(), Data.mas(), Data.mat(), Data.mau(), Data.mav(), Data.maw(), Data.max() };

        /// <summary>
        /// The instance is bound to one item, and ExecuteImportCondition can be called on it for
        /// either filter kind.
        /// </summary>
        public FileSystemSourceFilter(CMPackageCloudStorageClient StorageClient, Pelvera.DocKIT.Core.Utilities.FileSystemInfoCache itemCache)
        {
            m_CloudStorageClient = StorageClient;
            _fileInfo = itemCache;
        }

        /// <summary>
        /// Used to execute file/folder filter condition
        /// </summary>
        /// <param name="isFileFilter"></param>
        /// <returns></returns>
        public bool ExecuteImportCondition(bool isFileFilter)
        {
            // With no conditions of either kind the item passes outright and the shared table is
            // not touched.
            if (m_CloudStorageClient.Project.FolderFilters.Count == 0 && m_CloudStorageClient.Project.FileFilters.Count == 0)
            {
                FilterContionState = FilterContionState.NotAvailable;
                return true;
            }

            // Only the requested kind matters here, so a project with folder filters alone still
            // passes every file check, and the next test does the same for folder checks.
            if (isFileFilter && m_CloudStorageClient.Project.FileFilters.Count == 0)
            {
                FilterContionState = FilterContionState.NotAvailable;
                return true;
            }

            if (!isFileFilter && m_CloudStorageClient.Project.FolderFilters.Count == 0)
            {
                FilterContionState = FilterContionState.NotAvailable;
                return true;
            }

            // Stays false when validation fails, so a table setup error rejects the item.
            bool filterConditionSatisfied = false;
            if (ValidateFilterExpression())
            {
                // The static table may still hold a row from an earlier item; clearing it and
                // inserting one fresh row at index 0 gives the assign methods, which write to
                // Rows[0], a single blank row to fill.
                _filterResultTable.Rows.Clear();
                DataRow row = _filterResultTable.NewRow();
                _filterResultTable.Rows.InsertAt(row, 0);
                if (isFileFilter)
                {
                    filterConditionSatisfied = ExecuteFileItemFilter();
                }
                else
                {
                    filterConditionSatisfied = ExecuteFolderItemFilter();
                }
            }
            return filterConditionSatisfied;
        }

        /// <summary>
        /// Execute file filter condition
        /// </summary>
        /// <returns></returns>
        private bool ExecuteFileItemFilter()
        {
            bool filterConditionSatisfied = false;
            try
            {
                // The file path needs the helper mounted before its property reads; when Mount
                // returns false the method returns false without evaluating any condition.
                if (_fileHelper.Mount())
                {
                    // IsSatisfied selects what a match means: when true the item passes only if
                    // the row matches the expression, and when false the test is inverted so the
                    // item passes only if the row does not match.
                    bool applyAll = m_CloudStorageClient.Project.FileFilterCase.IsSatisfied;
                    if (!AssignFilterCriteriaValues())
                    {
                        FilterContionState = FilterContionState.Failed;
                        return false;
                    }

                    // The expression stays empty when every condition lacked a Property or
                    // Operator, because those conditions are skipped before any equation is
                    // appended.
                    if (string.IsNullOrWhiteSpace(_filterExpression))
                    {
                        //No Filter Found. Success 
                        return true;
                    }

                    // The joined expression can end with a connector left by the last condition; a
                    // trailing Data.maf() suffix loses its last three characters and a Data.mag()
                    // suffix its last two before the text reaches Select.
                    if (_filterExpression.EndsWith(Data.maf()))
                    {
                        _filterExpression = _filterExpression.Substring(0, _filterExpression.Length - 3);
                    }
                    else if (_filterExpression.EndsWith(Data.mag()))
                    {
                        _filterExpression = _filterExpression.Substring(0, _filterExpression.Length - 2);
                    }
                    //Create filter expression;
                    DataRow[] rowSet = _filterResultTable.Select(_filterExpression);

                    //Check for match
                    if (applyAll)
                    {
                        // The table holds one row, so rowSet has zero or one entries, and zero
                        // means the expression was false for this item.
                        if (rowSet == null || rowSet.Count() == 0)
                        {
                            FilterContionState = FilterContionState.Failed;
                        }
                        else
                        {
                            FilterContionState = FilterContionState.Success;
                        }
                        filterConditionSatisfied = FilterContionState == FilterContionState.Success ? true : false;
                    }
                    else
                    {
                        // Inverted case: for example, a condition that matches the item returns
                        // one row, which here sets Failed and rejects the item.
                        if (rowSet == null || rowSet.Count() == 0)
                        {
                            FilterContionState = FilterContionState.Success;
                        }
                        else
                        {
                            FilterContionState = FilterContionState.Failed;
                        }
                        filterConditionSatisfied = FilterContionState == FilterContionState.Success ? true : false;
                    }
                }
            }
            catch (Exception e)
            {
                // Any exception, including an invalid expression rejected by Select, is logged
                // against the item's path, and the method returns false while FilterContionState
                // keeps whatever value it had before the failure.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, _fileInfo.FullName, Data.mai(), e.Message);
            }
            return filterConditionSatisfied;
        }

        /// <summary>
        /// Execute folder filter condition
        /// </summary>
        /// <returns></returns>
        private bool ExecuteFolderItemFilter()
        {
            bool filterConditionSatisfied = false;
            try
            {
                // Mirrors the file path but reads FolderFilterCase and FolderFilters, and it does
                // not mount the file helper before reading values.
                bool applyAll = m_CloudStorageClient.Project.FolderFilterCase.IsSatisfied;
                if (!AssignFilterCriteriaFolderValues())
                {
                    FilterContionState = FilterContionState.Failed;
                    return false;
                }

                if (string.IsNullOrWhiteSpace(_filterExpression))
                {
                    //No Filter Found. Success 
                    return true;
                }

                if (_filterExpression.EndsWith(Data.maf()))
                {
                    _filterExpression = _filterExpression.Substring(0, _filterExpression.Length - 3);
                }
                else if (_filterExpression.EndsWith(Data.mag()))
                {
                    _filterExpression = _filterExpression.Substring(0, _filterExpression.Length - 2);
                }
                //Create filter expression;
                DataRow[] rowSet = _filterResultTable.Select(_filterExpression);

                //Check for match
                if (applyAll)
                {
                    // Same one-row test as the file path: a match passes the folder only when
                    // IsSatisfied is true.
                    if (rowSet == null || rowSet.Count() == 0)
                    {
                        FilterContionState = FilterContionState.Failed;
                    }
                    else
                    {
                        FilterContionState = FilterContionState.Success;
                    }
                    filterConditionSatisfied = FilterContionState == FilterContionState.Success ? true : false;
                }
                else
                {
                    if (rowSet == null || rowSet.Count() == 0)
                    {
                        FilterContionState = FilterContionState.Success;
                    }
                    else
                    {
                        FilterContionState = FilterContionState.Failed;
                    }
                    filterConditionSatisfied = FilterContionState == FilterContionState.Success ? true : false;
                }
            }
            catch (Exception e)
            {
                // Errors are logged against the item's path, and the method returns false.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, _fileInfo.FullName, Data.mah(), e.Message);
            }
            return filterConditionSatisfied;
        }


        /// <summary>
        /// Creates temp table to evaluate filter expression
        /// </summary>
        private bool ValidateFilterExpression()
        {
            bool result = true;
            try
            {
                // The helper and the metadata row are rebuilt for the current item on every call,
                // before the columns are checked, so the later assign steps read this item's data.
                _fileHelper = new FSFileHelper(_fileInfo.FullName);
                _metaInfoRow = m_CloudStorageClient.GetMetadataRow(_fileInfo, null);

                // The table is created on first use and then reused by every later instance; no
                // code here removes a column, so names added for earlier conditions stay in it.
                if (_filterResultTable == null)
                {
                    _filterResultTable = new DataTable();
                }
                // Columns are added while the shared table has none, or when a filter property
                // has no column yet.
                if (_filterResultTable.Columns.Count == 0
                    || m_CloudStorageClient.Project.FileFilters.Cast<FilterCondition>()
                        .Concat(m_CloudStorageClient.Project.FolderFilters.Cast<FilterCondition>())
                        .Any(c => !string.IsNullOrEmpty(c.Property) && !_filterResultTable.Columns.Contains(c.Property)))
                {
                    foreach (FilterCondition condition in m_CloudStorageClient.Project.FileFilters)
                    {
                        if (!_filterResultTable.Columns.Contains(condition.Property))
                        {
                            // The column type follows the property name; for example, a name in
                            // the int list gets typeof(int), so Select compares its values as
                            // numbers rather than as text.
                            if (_dataTypeIntCollection.Contains(condition.Property))
                            {
                                _filterResultTable.Columns.Add(new DataColumn(condition.Property, typeof(int)));
                            }
                            else if (_dataTypeDateTimeCollection.Contains(condition.Property.ToLower()))
                            {
                                _filterResultTable.Columns.Add(new DataColumn(condition.Property, typeof(DateTime)));
                            }
                            else
                            {
                                _filterResultTable.Columns.Add(new DataColumn(condition.Property, typeof(string)));
                            }
                        }
                    }

                    // Folder conditions share the same table, so a property used by both kinds
                    // gets one column and keeps the type the file loop gave it.
                    foreach (FilterCondition condition in m_CloudStorageClient.Project.FolderFilters)
                    {
                        if (!_filterResultTable.Columns.Contains(condition.Property))
                        {
                            if (_dataTypeIntCollection.Contains(condition.Property))
                            {
                                _filterResultTable.Columns.Add(new DataColumn(condition.Property, typeof(int)));
                            }
                            else if (_dataTypeDateTimeCollection.Contains(condition.Property.ToLower()))
                            {
                                _filterResultTable.Columns.Add(new DataColumn(condition.Property, typeof(DateTime)));
                            }
                            else
                            {
                                _filterResultTable.Columns.Add(new DataColumn(condition.Property, typeof(string)));
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                //Log invalid filter name occurred and stop the job process;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Data.mad(), Data.mae(), e.Message);
                //Update the same in filtercondition enum
                FilterContionState = FilterContionState.TableCreationFailed;
                // Returning false makes ExecuteImportCondition return false without inserting a
                // row or evaluating any condition.
                result = false;
            }
            return result;
        }

        /// <summary>
        /// Used to assign filter criteria values with row
        /// </summary>
        /// <returns></returns>
        private bool AssignFilterCriteriaValues()
        {
            bool result = true;
            try
            {
                // For each usable condition the equation is appended before the value is written,
                // so the expression and the row are built in the same pass.
                foreach (FilterCondition condition in m_CloudStorageClient.Project.FileFilters)
                {
                    //Skip for default conditions
                    if (string.IsNullOrEmpty(condition.Property) || string.IsNullOrEmpty(condition.Operator))
                    {
                        // A condition without a Property or Operator adds neither an equation nor
                        // a value; if every condition is like this the expression stays empty and
                        // the item passes.
                        continue;
                    }

                    //Create filter
                    CreateLogicalTable(condition);

                    //Handle value based on its type
                    AssignValueToTable(condition);
                }
            }
            catch (Exception e)
            {
                // A failure while building an equation or writing a value stops the remaining
                // conditions, and the caller then sets Failed.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, _fileInfo.FullName, Data.mac(), e.Message);
                result = false;
            }
            return result;
        }

               /// <summary>
        /// Used to assign filter criteria values with row
        /// </summary>
        /// <returns></returns>
        private bool AssignFilterCriteriaFolderValues()
        {
            bool result = true;
            try
            {
                // Same pass as the file version, but over the folder conditions.
                foreach (FilterCondition condition in m_CloudStorageClient.Project.FolderFilters)
                {
                    //Skip for default conditions
                    if (string.IsNullOrEmpty(condition.Property) || string.IsNullOrEmpty(condition.Operator))
                    {
                        continue;
                    }

                    //Create filter
                    CreateLogicalTable(condition);

                    //Handle value based on its type
                    AssignValueToTable(condition);
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, _fileInfo.FullName, Data.mab(), e.Message);
                result = false;
            }
            return result;
        }

        /// <summary>
        /// Assigns filter criteria value
        /// </summary>
        /// <param name="condition"></param>
        /// <returns></returns>
        private bool AssignValueToTable(FilterCondition condition)
        {
            bool result = true;
            // The source of the value depends on PropertyTypeValue, and whatever is read is
            // written into the column named by the condition's Property in the single row.
            MetadataSourceType propType = ConvertToMetadaSourceType(condition.PropertyTypeValue);
            string encodedPropValue = string.Empty;

            switch (propType)
            {
                case MetadataSourceType.DefaultValue:
                    // DefaultValue reads through the source handler's GetPropertyValue; the
                    // encoded value returned through the out parameter is not used.
                    _filterResultTable.Rows[0][condition.Property] = CMPackageCloudStorageClient.FileSystemSourceHandler.GetPropertyValue(_fileInfo, condition.Property, out encodedPropValue);
                    break;

                case MetadataSourceType.FileProperties:
                    // Directories read through the source handler, since the folder path never
                    // mounts the helper; files read through FSFileHelper.
                    string propValue = _fileInfo.IsDirectory ? CMPackageCloudStorageClient.FileSystemSourceHandler.GetPropertyValue(_fileInfo, condition.Property, out encodedPropValue) : _fileHelper.GetPropertyValue(condition.Property, out encodedPropValue);

                    // When no value was read for the Data.lzw() property, the item's Length is
                    // used in whole units of 1024 bytes: for example, 5000 bytes gives 5000/1024 =
                    // 4, the remainder dropped by integer division.
                    if (string.IsNullOrEmpty(propValue) && string.Equals(condition.Property, Data.lzw(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        long newValueSize = _fileInfo.Length/1024;
                        propValue = newValueSize.ToString();
                    }
                    else if (string.Equals(condition.Property, Data.lzx(), StringComparison.InvariantCultureIgnoreCase)
                        || string.Equals(condition.Property, Data.lzy(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        //_fileInfo.Name returns file name with ext.
                        //append value with file name without extension
                        string extnVal = _fileInfo.Name;
                        // The value becomes the name cut at the last Data.hyy() occurrence, or the
                        // whole name when there is none; for these two properties this replaces
                        // whatever the reader returned.
                        if (extnVal.Contains(Data.hyy()))
                        {
                            int dotIdx =0;
                            dotIdx = extnVal.LastIndexOf(Data.hyy());
                            extnVal = extnVal.Substring(0, dotIdx);                        
                            propValue = extnVal;
                        }
                        else
                        {
                            propValue = _fileInfo.Name;
                        }
                    }
                    else if (string.Equals(condition.Property, Data.lzz(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // The extension with its leading dot removed, for example ".pdf" becomes
                        // "pdf".
                        propValue = _fileInfo.Extension.TrimStart('.');
                    }

                    else if (string.Equals(condition.Property, Data.maa(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        propValue = _fileInfo.Name;
                    }


                    // For any other property, the value read above is written unchanged.
                    _filterResultTable.Rows[0][condition.Property] = propValue;
                    break;

                case MetadataSourceType.MetadataFile:
                    if (_metaInfoRow != null && _metaInfoRow.Table.Columns.IndexOf(condition.Property) != -1)
                    {
                        // The 'as string' cast yields null for a non-string metadata value, which
                        // is then written the same way as a missing column.
                        _filterResultTable.Rows[0][condition.Property] = _metaInfoRow[condition.Property] as string;
                    }
                    else
                    {
                        _filterResultTable.Rows[0][condition.Property] = null; //No match
                    }
                    break;

                case MetadataSourceType.RunTimeProperties:                   
                    // Every PropertyTypeValue that ConvertToMetadaSourceType does not recognise
                    // arrives here as a run-time property.
                    _filterResultTable.Rows[0][condition.Property] = CMPackageCloudStorageClient.FileSystemSourceHandler.GetRunTimePropertyValue(_fileInfo, condition.Property);
                    break;
            }
            return result;
        }

        /// <summary>
        /// Maps the condition's type text, ignoring case, to a value source; two different texts
        /// both map to MetadataFile.
        /// </summary>
        private MetadataSourceType ConvertToMetadaSourceType(string conditionPropType)
        {
            if (string.Equals(conditionPropType, Data.iaz(), StringComparison.InvariantCultureIgnoreCase))
            {
                return MetadataSourceType.DefaultValue;
            }
            if (string.Equals(conditionPropType, Data.lzu(), StringComparison.InvariantCultureIgnoreCase))
            {
                return MetadataSourceType.FileProperties;
            }
            if (string.Equals(conditionPropType, Data.lzv(), StringComparison.InvariantCultureIgnoreCase)
                || string.Equals(conditionPropType, Data.ibx(), StringComparison.InvariantCultureIgnoreCase))
            {
                return MetadataSourceType.MetadataFile;
            }
            // A null or unrecognised type text falls through to RunTimeProperties.
            return MetadataSourceType.RunTimeProperties;
        }

        /// <summary>
        /// Picks a format string by the first operator test that matches, fills it with the
        /// condition's Property, Value and LogicalOperator, and appends the result to
        /// _filterExpression; it returns true in every case.
        /// </summary>
        private bool CreateLogicalTable(FilterCondition filterCondition)
        {
            bool result = true;
            string filterEquation = string.Empty;

            //Generate query string based operator
            if (filterCondition.Operator.Contains(Data.myp()))
            {
                // Operators containing Data.myp(), Data.lzo() or Data.lzq() each use their own
                // format, which is not given the operator text; the tests run in that order, so an
                // operator containing more than one of them takes the first branch.
                filterEquation = string.Format(Data.lzn(), filterCondition.Property, filterCondition.Value, filterCondition.LogicalOperator);
            }
            else if (filterCondition.Operator.Contains(Data.lzo()))
            {
                filterEquation = string.Format(Data.lzp(), filterCondition.Property, filterCondition.Value, filterCondition.LogicalOperator);
            }
            else if (filterCondition.Operator.Contains(Data.lzq()))
            {
                filterEquation = string.Format(Data.lzr(), filterCondition.Property, filterCondition.Value, filterCondition.LogicalOperator);
            }
            else
            {
                // Any other operator text is passed to the format together with the property, the
                // value and the logical operator.
                filterEquation = string.Format(Data.lzs(), filterCondition.Property, filterCondition.Operator, filterCondition.Value, filterCondition.LogicalOperator);
            }

            // The first equation is wrapped with Data.hwr(), and later ones are joined to the
            // existing expression with Data.lzt().
            if (string.IsNullOrWhiteSpace(_filterExpression))
            {
                _filterExpression = string.Format(Data.hwr(), filterEquation);
            }
            else
            {
                _filterExpression = string.Format(Data.lzt(), _filterExpression, filterEquation);
            }
            return result;
        }
    }
}
