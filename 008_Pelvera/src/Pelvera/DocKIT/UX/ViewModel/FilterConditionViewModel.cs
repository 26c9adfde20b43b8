/*
 * Fills the dropdown lists of filter-condition rows. For each mapping-file row and each
 * folder-filter row, it loads metadata columns, property columns and operator choices. It then
 * adds text operators to rows whose source column is neither numeric nor a date, and parses the
 * target value of date rows. The two row loaders run the same steps and differ only in the row
 * collection and in fetching file or folder property columns. A third method reloads only the
 * operator lists of mapping rows that have a real source.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class FilterConditionViewModel : ViewModelBase
    {
        private async Task LoadColumnsForMetadataAndOperator()
        {
            // One MetadataFileProperties instance supplies the numeric, date and text-operator
            // name lists for every row in the loop.
            MetadataFileProperties metdataProperties = new MetadataFileProperties();
            foreach (var item in MappingFileColumns)
            {
                try
                {
                    // The three lists are awaited one after another for each row; MetadataColumns
                    // must be set first because it is appended to FilePropertyColumns at the end.
                    item.MetadataColumns = await getFilterColumnsDocModeFilderMode();
                    item.FilePropertyColumns = await GetFileColumn();
                    item.OperatorValues = await GetOperators();
                    // The numeric check compares SourceColumn as it is, while the date check
                    // lowercases it first; a null SourceColumn throws at ToLower, which the outer
                    // catch logs before moving to the next row.
                    if (!metdataProperties.NumericFilterValues.Contains(item.SourceColumn) && !metdataProperties.DateFilterValues.Contains(item.SourceColumn.ToLower()))
                    {
                        foreach (var propertyText in metdataProperties.OperatorTextValues)
                        {
                            FilterConditionModel textOperatorConditions = new FilterConditionModel();

                            // Each text operator uses the same string as both SharePointColumn and
                            // SourceColumn, and CategoryVisible shows it in the list.
                            textOperatorConditions.SharePointColumn = propertyText;
                            textOperatorConditions.SourceColumn = propertyText;
                            textOperatorConditions.CategoryVisible = Visibility.Visible;

                            item.OperatorValues.Add(textOperatorConditions);
                        }
                    }
                    else if (metdataProperties.DateFilterValues.Contains(item.SourceColumn.ToLower()))
                    {
                        try
                        {
                            // If Convert.ToDateTime cannot parse TargetColumn, the empty catch
                            // leaves DateVisibility and DateValue unchanged and the row still gets
                            // its metadata columns below.
                            DateTime convertedDateTime = Convert.ToDateTime(item.TargetColumn);
                            item.DateVisibility = Visibility.Visible;
                            item.DateValue = convertedDateTime;

                        }
                        catch (Exception) { }
                    }
                    foreach (var metadata in item.MetadataColumns)
                    {
                        // Each append runs on the UI dispatcher and is awaited before the next
                        // one, so the added items keep the order of MetadataColumns.
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() => { item.FilePropertyColumns.Add(metadata); }));
                    }

                }
                catch (Exception ex)
                {
                    // Any failure in a row is logged with an empty Guid and only the exception
                    // message, and the loop continues with the next row.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, LogContextNames.MigratorFilterCondition, LogCategoryNames.Load, ex.Message);
                }
            }
        }

        /// <summary>
        /// Runs the same steps as LoadColumnsForMetadataAndOperator, but over FilterFolderColumns
        /// and with folder property columns from GetFolderColumn.
        /// </summary>
        private async Task LoadColumnsForFilterFoldersMetadataAndOperator()
        {
            MetadataFileProperties metdataProperties = new MetadataFileProperties();
            foreach (var item in FilterFolderColumns)
            {
                try
                {
                    item.MetadataColumns = await getFilterColumnsDocModeFilderMode();
                    item.FilePropertyColumns = await GetFolderColumn();
                    item.OperatorValues = await GetOperators();
                    if (!metdataProperties.NumericFilterValues.Contains(item.SourceColumn) && !metdataProperties.DateFilterValues.Contains(item.SourceColumn.ToLower()))
                    {
                        foreach (var propertyText in metdataProperties.OperatorTextValues)
                        {
                            FilterConditionModel textOperatorConditions = new FilterConditionModel();

                            textOperatorConditions.SharePointColumn = propertyText;
                            textOperatorConditions.SourceColumn = propertyText;
                            textOperatorConditions.CategoryVisible = Visibility.Visible;

                            item.OperatorValues.Add(textOperatorConditions);
                        }
                    }
                    else if (metdataProperties.DateFilterValues.Contains(item.SourceColumn.ToLower()))
                    {
                        try
                        {
                            DateTime convertedDateTime = Convert.ToDateTime(item.TargetColumn);
                            item.DateVisibility = Visibility.Visible;
                            item.DateValue = convertedDateTime;

                        }
                        catch (Exception) { }
                    }
                    foreach (var metadata in item.MetadataColumns)
                    {
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() => { item.FilePropertyColumns.Add(metadata); }));
                    }

                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, LogContextNames.MigratorFilterCondition, LogCategoryNames.Load, ex.Message);
                }
            }
        }

        private async Task LoadColumnsForWhereClauseOperatorValue()
        {
            // Rows whose Source equals MigratorConstants.UNUSED or is blank after trimming are
            // skipped; this loop has no catch, unlike the loaders.
            foreach (var filterCondition in MappingFileColumns.Where(a => a.Source != MigratorConstants.UNUSED && a.Source.Trim() != string.Empty))
            {
                // This reassigns OperatorValues from GetOperators only; it adds no text operators
                // the way the loaders do.
                filterCondition.OperatorValues = await GetOperators();
            }
        }
    }
}
