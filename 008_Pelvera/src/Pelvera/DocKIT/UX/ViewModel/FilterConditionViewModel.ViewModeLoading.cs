/*
 * Rebuilds the filter-condition rows of the view from the filters saved in _projectSettings, so
 * that saved conditions can be shown and edited again. Each public method walks either FileFilters
 * or FolderFilters and builds one FilterConditionModel per saved filter. It fills that model's
 * column and operator lists from getFilterColumnsDocModeFilderMode, GetFileColumn and
 * GetOperators, then picks the selected operator and connector. Each finished row is appended to
 * MappingFileColumns or FilterFolderColumns through the WPF dispatcher. The methods only append
 * and never clear the target collection, so whether old rows stay is up to the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.UX.Model;
using Application = System.Windows.Application;
using String = Pelvera.DocKIT.Core.Constants.String;
using Pelvera.DocKIT.Core.Logging;
using System.Windows;
using Pelvera.DocKIT.Core.Settings;
using SPUIManagement.Wizards.Views;


namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class FilterConditionViewModel : ViewModelBase
    {
        /// <summary>
        /// Load Filter List
        /// </summary>
        public async Task LoadFileFiltersInViewMode()
        {
            // The outer try logs, under a fresh Guid, any failure outside a single row, such as
            // enumerating FileFilters; the method then returns without throwing.
            try
            {
                // The instance is used only for its lookup lists (NumericFilterValues,
                // DateFilterValues, OperatorTextValues), which decide below whether a property is
                // treated as text, date or numeric.
                MetadataFileProperties temp = new MetadataFileProperties();
                foreach (var item in _projectSettings.FileFilters)
                {
                    // The per-row try means one bad saved filter is logged and skipped while the
                    // remaining filters still load.
                    try
                    {
                        FilterConditionModel defalutColumn = new FilterConditionModel();

                        // SharePointColumn and SourceColumn both get the saved property name, and
                        // TargetColumn keeps the saved comparison value as text.
                        defalutColumn.SharePointColumn = item.Property;
                        defalutColumn.SourceColumn = item.Property;
                        defalutColumn.TargetColumn = item.Value;
                        defalutColumn.OperatorValue = item.Operator;
                        defalutColumn.ConnectorValue = item.LogicalOperator;
                        // RowIndex is the collection's count at this moment. Each row is added and
                        // awaited before the next iteration, so indexes follow on from existing
                        // rows. For example, with 2 rows already present, three filters get
                        // indexes 2, 3 and 4.
                        defalutColumn.RowIndex = this.MappingFileColumns.Count;
                        // The three lists are fetched again for every filter, so each row owns its
                        // own list instances, which the loops below then modify.
                        defalutColumn.MetadataColumns = await getFilterColumnsDocModeFilderMode();
                        defalutColumn.FilePropertyColumns = await GetFileColumn();
                        defalutColumn.OperatorValues = await GetOperators();
                        // PropertyTypeValue is copied unchanged into Source, TypeOfValue and
                        // Category.
                        defalutColumn.Source = item.PropertyTypeValue;
                        defalutColumn.TypeOfValue = item.PropertyTypeValue;
                        defalutColumn.Category = item.PropertyTypeValue;
                        // A property counts as text when it is in neither list. The numeric lookup
                        // uses the name as stored, while the date lookup uses its lower-cased
                        // form.
                        if (!temp.NumericFilterValues.Contains(defalutColumn.SourceColumn) && !temp.DateFilterValues.Contains(defalutColumn.SourceColumn.ToLower()))
                        {
                            // Text properties get every entry of OperatorTextValues appended after
                            // the operators from GetOperators, each marked CategoryVisible, so
                            // text-only operators appear in this row's choices.
                            foreach (string operatorText in temp.OperatorTextValues)
                            {
                                FilterConditionModel textOperatorModel = new FilterConditionModel();
                                textOperatorModel.SharePointColumn = operatorText;
                                textOperatorModel.SourceColumn = operatorText;
                                textOperatorModel.CategoryVisible = Visibility.Visible;
                                defalutColumn.OperatorValues.Add(textOperatorModel);
                            }
                        }
                        else if (temp.DateFilterValues.Contains(defalutColumn.SourceColumn.ToLower()))
                        {
                            // For date properties the saved value is parsed with
                            // Convert.ToDateTime under the current culture. On success the date
                            // picker is shown with that value; on failure the exception is
                            // swallowed and the row keeps only the text value.
                            try
                            {
                                DateTime dt = Convert.ToDateTime(defalutColumn.TargetColumn);
                                defalutColumn.DateVisibility = Visibility.Visible;
                                defalutColumn.DateValue = dt;
                            }
                            catch (Exception) { }
                        }

                        // Each metadata column is appended to FilePropertyColumns on the UI
                        // thread, and each add is awaited before the next, so file columns come
                        // first and metadata columns follow in their original order.
                        foreach (var metadata in defalutColumn.MetadataColumns)
                        {
                            await System.Windows.Application.Current.Dispatcher.BeginInvoke(
                                new Action(() => { defalutColumn.FilePropertyColumns.Add(metadata); }));
                        }
                        // This runs after the text operators are appended, so a saved text-only
                        // operator can still be matched. The match compares SourceColumn
                        // case-insensitively and takes the first hit. If nothing matches, the
                        // selected item is null.
                        defalutColumn.OperatorSelectedItem = defalutColumn.OperatorValues.FirstOrDefault(a => string.Equals(a.SourceColumn, item.Operator, StringComparison.InvariantCultureIgnoreCase));

                        //Below condition added to handle logical - selected item
                        if (string.Equals(defalutColumn.ConnectorValue, Core.Constants.String.LogicalAnd, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // AND, compared case-insensitively, maps to index 0.
                            defalutColumn.ConnectorIndex = 0;
                        }
                        else
                        {
                            // Any other connector, including null or empty, maps to index 1; for
                            // example "Or" and "" both give 1.
                            defalutColumn.ConnectorIndex = 1;
                        }

                        // Adding on the dispatcher and awaiting it makes the row visible before
                        // the next filter reads the count for its RowIndex.
                        await Application.Current.Dispatcher.BeginInvoke(
                             new Action(() =>
                             {
                                 this.MappingFileColumns.Add(defalutColumn);
                             }));

                    }
                    catch (Exception ex)
                    {
                        // Row-level failures are logged with Guid.Empty and the exception message
                        // only, then the loop moves on.
                        LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Category.General, String.LogMessages.LoadingFilterConditionAsync, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Outer failures are logged with a new Guid, unlike row failures, so each outer
                // failure gets its own identifier.
                LogService.ActiveLogWriter.WriteError(System.Guid.NewGuid(), Category.General, String.LogMessages.LoadingFilterConditionAsync, ex.Message);
            }
        }
        /// <summary>
        /// Load Filter Where Condition List Async
        /// </summary>
        public async Task ReLoadFileFilters()
        {
            // Runs the same steps as LoadFileFiltersInViewMode over FileFilters into
            // MappingFileColumns, including the text-operator and date handling, so changes to one
            // usually need the same change in the other.
            try
            {
                MetadataFileProperties temp = new MetadataFileProperties();
                foreach (var item in _projectSettings.FileFilters)
                {
                    try
                    {
                        FilterConditionModel defalutColumn = new FilterConditionModel();

                        defalutColumn.SharePointColumn = item.Property;
                        defalutColumn.SourceColumn = item.Property;
                        defalutColumn.TargetColumn = item.Value;
                        defalutColumn.OperatorValue = item.Operator;
                        defalutColumn.ConnectorValue = item.LogicalOperator;
                        // Numbering continues from whatever MappingFileColumns already holds, so
                        // rows reloaded into a non-empty collection do not start at zero.
                        defalutColumn.RowIndex = this.MappingFileColumns.Count;
                        defalutColumn.MetadataColumns = await getFilterColumnsDocModeFilderMode();
                        defalutColumn.FilePropertyColumns = await GetFileColumn();
                        defalutColumn.OperatorValues = await GetOperators();
                        defalutColumn.Source = item.PropertyTypeValue;
                        defalutColumn.TypeOfValue = item.PropertyTypeValue;
                        defalutColumn.Category = item.PropertyTypeValue;
                        // Uses the same text/date split as the view-mode load: numeric lookup on
                        // the stored name, date lookup on the lower-cased name.
                        if (!temp.NumericFilterValues.Contains(defalutColumn.SourceColumn) && !temp.DateFilterValues.Contains(defalutColumn.SourceColumn.ToLower()))
                        {
                            foreach (string operatorText in temp.OperatorTextValues)
                            {
                                FilterConditionModel textOperatorModel = new FilterConditionModel();
                                textOperatorModel.SharePointColumn = operatorText;
                                textOperatorModel.SourceColumn = operatorText;
                                textOperatorModel.CategoryVisible = Visibility.Visible;
                                defalutColumn.OperatorValues.Add(textOperatorModel);
                            }
                        }
                        else if (temp.DateFilterValues.Contains(defalutColumn.SourceColumn.ToLower()))
                        {
                            try
                            {
                                // A value that does not parse leaves DateVisibility and DateValue
                                // untouched, and the row still loads.
                                DateTime dt = Convert.ToDateTime(defalutColumn.TargetColumn);
                                defalutColumn.DateVisibility = Visibility.Visible;
                                defalutColumn.DateValue = dt;
                            }
                            catch (Exception) { }
                        }
                        // Metadata columns are appended after the file columns, one awaited
                        // dispatcher call per column.
                        foreach (var metadata in defalutColumn.MetadataColumns)
                        {
                            await System.Windows.Application.Current.Dispatcher.BeginInvoke(
                           new Action(() => { defalutColumn.FilePropertyColumns.Add(metadata); }));

                        }
                        // Matching runs after the text operators are added, so saved text
                        // operators resolve here too.
                        defalutColumn.OperatorSelectedItem = defalutColumn.OperatorValues.FirstOrDefault(a => string.Equals(a.SourceColumn, item.Operator, StringComparison.InvariantCultureIgnoreCase));
                        //Below condition added to handle logical - selected item
                        if (string.Equals(defalutColumn.ConnectorValue, Core.Constants.String.LogicalAnd, StringComparison.InvariantCultureIgnoreCase))
                        {
                            defalutColumn.ConnectorIndex = 0;
                        }
                        else
                        {
                            defalutColumn.ConnectorIndex = 1;
                        }
                        // Awaiting the add keeps RowIndex for the next filter in step with the
                        // collection count.
                        await Application.Current.Dispatcher.BeginInvoke(
                             new Action(() =>
                             {
                                 this.MappingFileColumns.Add(defalutColumn);
                             }));
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Category.General, String.LogMessages.LoadingFilterConditionAsync, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.NewGuid(), Category.General, String.LogMessages.LoadingFilterConditionAsync, ex.Message);
            }
        }
        /// <summary>
        /// Load Folder Filter Where Condition List Async
        /// </summary>
        public async Task LoadFolderFiltersInViewMode()
        {
            // Loads FolderFilters into FilterFolderColumns using the same row-building steps, but
            // without the text-operator or date handling.
            try
            {
                foreach (var item in _projectSettings.FolderFilters)
                {
                    try
                    {
                        FilterConditionModel defalutColumn = new FilterConditionModel();

                        defalutColumn.SharePointColumn = item.Property;
                        defalutColumn.SourceColumn = item.Property;
                        defalutColumn.TargetColumn = item.Value;
                        defalutColumn.OperatorValue = item.Operator;
                        defalutColumn.ConnectorValue = item.LogicalOperator;
                        // Indexes continue from FilterFolderColumns, not from the file-filter
                        // collection.
                        defalutColumn.RowIndex = this.FilterFolderColumns.Count;
                        defalutColumn.MetadataColumns = await getFilterColumnsDocModeFilderMode();
                        defalutColumn.FilePropertyColumns = await GetFileColumn();
                        defalutColumn.OperatorValues = await GetOperators();
                        defalutColumn.Source = item.PropertyTypeValue;
                        defalutColumn.TypeOfValue = item.PropertyTypeValue;
                        defalutColumn.Category = item.PropertyTypeValue;
                        // With no text-operator step, OperatorValues holds only what GetOperators
                        // returned, so a saved operator outside that list leaves
                        // OperatorSelectedItem null.
                        foreach (var metadata in defalutColumn.MetadataColumns)
                        {
                            await System.Windows.Application.Current.Dispatcher.BeginInvoke(
                           new Action(() => { defalutColumn.FilePropertyColumns.Add(metadata); }));

                        }
                        // Same case-insensitive, first-match selection as for file filters.
                        defalutColumn.OperatorSelectedItem = defalutColumn.OperatorValues.FirstOrDefault(a => string.Equals(a.SourceColumn, item.Operator, System.StringComparison.InvariantCultureIgnoreCase));
                        //Below condition added to handle logical - selected item
                        if (string.Equals(defalutColumn.ConnectorValue, Core.Constants.String.LogicalAnd, StringComparison.InvariantCultureIgnoreCase))
                        {
                            defalutColumn.ConnectorIndex = 0;
                        }
                        else
                        {
                            defalutColumn.ConnectorIndex = 1;
                        }
                        // Rows go to FilterFolderColumns on the UI thread, one awaited add per
                        // filter.
                        await Application.Current.Dispatcher.BeginInvoke(
                             new Action(() =>
                             {
                                 this.FilterFolderColumns.Add(defalutColumn);
                             }));
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Category.General, String.LogMessages.LoadingFilterConditionAsync, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.NewGuid(), Category.General, String.LogMessages.LoadingFilterConditionAsync, ex.Message);
            }
        }

        /// <summary>
        /// Load Mapping File Where Condition List
        /// </summary>
        public async Task LoadMappingFileWhereConditionList()
        {

            // Reads FileFilters into MappingFileColumns like the file loaders, but with no
            // text-operator or date handling. It also merges the column lists the other way round.
            try
            {
                foreach (var item in _projectSettings.FileFilters)
                {
                    try
                    {
                        FilterConditionModel defalutColumn = new FilterConditionModel();
                        defalutColumn.SharePointColumn = item.Property;
                        defalutColumn.SourceColumn = item.Property;
                        defalutColumn.TargetColumn = item.Value;
                        defalutColumn.OperatorValue = item.Operator;
                        defalutColumn.ConnectorValue = item.LogicalOperator;
                        // Indexes continue from the current MappingFileColumns count, so running
                        // this after another file loader appends numbered rows after those already
                        // there.
                        defalutColumn.RowIndex = this.MappingFileColumns.Count;
                        defalutColumn.MetadataColumns = await getFilterColumnsDocModeFilderMode();
                        defalutColumn.FilePropertyColumns = await GetFileColumn();
                        defalutColumn.OperatorValues = await GetOperators();

                        defalutColumn.Source = item.PropertyTypeValue;
                        defalutColumn.TypeOfValue = item.PropertyTypeValue;
                        defalutColumn.Category = item.PropertyTypeValue;
                        // Here each entry of FilePropertyColumns is appended to MetadataColumns,
                        // the reverse of the other methods, so MetadataColumns ends up holding
                        // metadata columns followed by file columns.
                        foreach (var metadata in defalutColumn.FilePropertyColumns)
                        {
                            await System.Windows.Application.Current.Dispatcher.BeginInvoke(
                           new Action(() => { defalutColumn.MetadataColumns.Add(metadata); }));

                        }
                        // Only operators from GetOperators can be matched, since no text operators
                        // are added in this method.
                        defalutColumn.OperatorSelectedItem = defalutColumn.OperatorValues.FirstOrDefault(a => string.Equals(a.SourceColumn, item.Operator, System.StringComparison.InvariantCultureIgnoreCase));
                        //Below condition added to handle logical - selected item
                        if (string.Equals(defalutColumn.ConnectorValue, Core.Constants.String.LogicalAnd, StringComparison.InvariantCultureIgnoreCase))
                        {
                            defalutColumn.ConnectorIndex = 0;
                        }
                        else
                        {
                            defalutColumn.ConnectorIndex = 1;
                        }
                        // The row is added on the dispatcher and awaited before the next filter is
                        // processed.
                        await Application.Current.Dispatcher.BeginInvoke(
                             new Action(() =>
                             {
                                 this.MappingFileColumns.Add(defalutColumn);
                             }));
                    }
                    catch (Exception ex)
                    {
                        // A failing row is logged with Guid.Empty and skipped, and the rest still
                        // load.
                        LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Category.General, String.LogMessages.LoadingFilterConditionAsync, ex.Message);
                    }

                }
            }
            catch (Exception ex)
            {
                // Errors outside the loop body are logged under a new Guid and are not rethrown to
                // the caller.
                LogService.ActiveLogWriter.WriteError(System.Guid.NewGuid(), Category.General, String.LogMessages.LoadingFilterConditionAsync, ex.Message);
            }
        }
    }
}
