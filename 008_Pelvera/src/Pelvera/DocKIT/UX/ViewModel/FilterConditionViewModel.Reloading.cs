/*
 * Rebuilds filter rows from saved project settings and refills the operator list of the current
 * file-column mapping row. ReLoadFolderFilters turns each saved folder filter into a
 * FilterConditionModel: it copies the saved fields, loads the column and operator lists, adds text
 * operators or a parsed date depending on the property, merges in metadata columns, and picks the
 * saved operator and connector. ReloadFilters runs the file reload before the folder reload. Each
 * change to a bound collection goes through Application.Current.Dispatcher and is awaited, so
 * changes happen on the UI thread in the order issued.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;
namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class FilterConditionViewModel : ViewModelBase
    {
        /// <summary>
        /// Appends one row per entry of _projectSettings.FolderFilters, in saved order, to
        /// FilterFolderColumns without clearing it first.
        /// </summary>
        public async Task ReLoadFolderFilters()
        {
            MetadataFileProperties fileProperties = new MetadataFileProperties();
            foreach (FilterCondition fol in _projectSettings.FolderFilters)
            {
                // A failure while building one row is logged and the loop moves on, so the
                // remaining saved filters still load.
                try
                {
                    FilterConditionModel defalutColumn = new FilterConditionModel();
                    defalutColumn.SharePointColumn = fol.Property;
                    defalutColumn.SourceColumn = fol.Property;
                    defalutColumn.TargetColumn = fol.Value;
                    defalutColumn.OperatorValue = fol.Operator;
                    defalutColumn.ConnectorValue = fol.LogicalOperator;
                    // The count before this row is added becomes its index; with two rows already
                    // loaded, the new row gets RowIndex 2.
                    defalutColumn.RowIndex = FilterFolderColumns.Count;
                    // The three lists are fetched again for every saved filter, one after another.
                    defalutColumn.MetadataColumns = await getFilterColumnsDocModeFilderMode();
                    defalutColumn.FilePropertyColumns = await GetFileColumn();
                    defalutColumn.OperatorValues = await GetOperators();
                    defalutColumn.Source = fol.PropertyTypeValue;
                    defalutColumn.TypeOfValue = fol.PropertyTypeValue;
                    defalutColumn.Category = fol.PropertyTypeValue;
                    // The numeric lookup uses SourceColumn as saved, while the date lookup
                    // lowercases it. A null Property reaches ToLower on either path, throws, and
                    // is caught below. Numeric properties get neither text operators nor a date.
                    if (!fileProperties.NumericFilterValues.Contains(defalutColumn.SourceColumn) &&
                        !fileProperties.DateFilterValues.Contains(defalutColumn.SourceColumn.ToLower()))
                    {
                        // Each text operator becomes a new model whose SharePointColumn and
                        // SourceColumn both hold the operator name, with its category shown.
                        foreach (string filesProperty in fileProperties.OperatorTextValues)
                        {
                            var item = new FilterConditionModel();
                            item.SharePointColumn = filesProperty;
                            item.SourceColumn = filesProperty;
                            item.CategoryVisible = Visibility.Visible;
                            defalutColumn.OperatorValues.Add(item);
                        }
                    }
                    else if (fileProperties.DateFilterValues.Contains(defalutColumn.SourceColumn.ToLower()))
                    {
                        try {
                            // If the saved value does not parse, the exception is swallowed and
                            // the row keeps its date picker hidden with no DateValue.
                            DateTime dValue = Convert.ToDateTime(defalutColumn.TargetColumn);
                            defalutColumn.DateVisibility = Visibility.Visible; defalutColumn.DateValue = dValue;
                        }
                        catch (Exception) { }
                    }
                    // Metadata columns are merged after the text operators, skipping any whose
                    // SourceColumn is already present, so a name in both lists appears once. Each
                    // check-and-add runs on the UI thread.
                    foreach (var metadata in defalutColumn.MetadataColumns)
                    {
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            var isExist = defalutColumn.OperatorValues.FirstOrDefault(f => f.SourceColumn == metadata.SourceColumn);
                            if (isExist == null) defalutColumn.OperatorValues.Add(metadata);
                        }));
                    }
                    // When no entry has the saved operator as its SourceColumn the selection stays null.
                    defalutColumn.OperatorSelectedItem = defalutColumn.OperatorValues.FirstOrDefault(o => o.SourceColumn == fol.Operator);
                    // Any other connector maps to index 1, including null. The match with
                    // LogicalAnd ignores letter case.
                    if (String.Equals(defalutColumn.ConnectorValue, Core.Constants.String.LogicalAnd, StringComparison.InvariantCultureIgnoreCase))
                    {
                        defalutColumn.ConnectorIndex = 0;
                    }
                    else
                    {
                        defalutColumn.ConnectorIndex = 1;
                    }
                    // The row joins the bound FilterFolderColumns collection on the UI thread and
                    // only after its operator values are complete, so the view never shows a
                    // half-built row.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        FilterFolderColumns.Add(defalutColumn);
                    }));
                }
                catch (Exception ex)
                {
                    // Only ex.Message is written to the log, under the Open source name.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "FilterConditionViewModel.Open", "Error at open dialog", ex.Message);
                }
            }
        }

        private async Task OnRefreshFilters()
        {
            await RefreshFiltersAsync();
        }

        /// <summary>
        /// File filters are reloaded fully before folder filters start.
        /// </summary>
        private async Task ReloadFilters()
        {
            await ReLoadFileFilters();
            await ReLoadFolderFilters();
        }

        private async Task RefreshRowsOnDispatcher()
        {
            // Awaiting the operation waits until RefreshRows has run on the UI thread.
            await Application.Current.Dispatcher.BeginInvoke(new Action(RefreshRows));
        }

        private async Task ResetRowsOnDispatcher()
        {
            await Application.Current.Dispatcher.BeginInvoke(new Action(ResetRows));
        }

        /// <summary>
        /// Works on the _fileColumnMappingRow instance only when that same reference is found in
        /// MappingFileColumns, and runs once per occurrence found.
        /// </summary>
        private async Task UpdateOperatorValues()
        {
            var defalutColumn = _fileColumnMappingRow;
            foreach (FilterConditionModel item in MappingFileColumns)
            {
                if (!ReferenceEquals(item, _fileColumnMappingRow))
                {
                    continue;
                }

                // TypeOfValue must not be null, since Equals is called on it. DateTime rows draw
                // from metadata columns, others from file property columns.
                if (defalutColumn.TypeOfValue.Equals(Constants.DateTime))
                {
                    // The clear is awaited before any add is queued, so old entries never mix with
                    // new ones.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        defalutColumn.OperatorValues.Clear();
                    }));
                    foreach (FilterConditionModel metadataColumn in _fileColumnMappingRow.MetadataColumns)
                    {
                        // Both branches add the column, so every metadata column is added, in
                        // source order.
                        if (item.SharePointColumn == metadataColumn.TargetColumn)
                        {
                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                defalutColumn.OperatorValues.Add(metadataColumn);
                            }));
                        }
                        else
                        {
                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                defalutColumn.OperatorValues.Add(metadataColumn);
                            }));
                        }
                    }
                }
                else
                {
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        defalutColumn.OperatorValues.Clear();
                    }));

                    foreach (FilterConditionModel fileProperty in _fileColumnMappingRow.FilePropertyColumns)
                    {
                        // As above, every file property column is added whether or not its
                        // TargetColumn matches.
                        if (item.SharePointColumn == fileProperty.TargetColumn)
                        {
                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                defalutColumn.OperatorValues.Add(fileProperty);
                            }));
                        }
                        else
                        {
                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                defalutColumn.OperatorValues.Add(fileProperty);
                            }));
                        }
                    }

                }
            }
        }
    }
}
