/*
 * Builds and resets the filter column lists used in folder mode. Work runs on a thread-pool task,
 * and every change to a bound collection or row is sent to the WPF dispatcher and awaited. One
 * method makes a filter row for each visible metadata column. The other, given the mapping picked
 * for the current row, marks that mapping as chosen and blanks every other metadata and
 * file-property choice on the row, so the row ends up with one selection.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using System.Threading.Tasks;
using Pelvera.DocKIT.UX.View;
using System.Windows;
using System.Windows.Threading;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class FilterConditionViewModel : ViewModelBase
    {
        #region getFilterColumnsDocModeFilderMode
        /// <summary>
        /// getting filter columns for Document processing mode
        /// </summary>
        private async Task<ObservableCollection<FilterConditionModel>> getFilterColumnsDocModeFilderMode()
        {
            // Created here and returned filled, or empty if the metadata table or its columns are
            // null.
            var columnCollection = new ObservableCollection<FilterConditionModel>();

            await Task.Run(async () =>
            {
                if (MetadataTableColumns == null || MetadataTableColumns.Columns == null)
                {
                    return;
                }

                // Counts only the rows actually added, so skipped columns do not shift which row
                // is first.
                int columnIndex = 0;
                foreach (var columnName in MetadataTableColumns.Columns)
                {
                    try
                    {
                        // The target path column is never offered as a filter.
                        if (columnName.ToString() != Constants.TargetPathColumn)
                        {
                            // A column is kept only if a visible entry in MetadataFileTableColumns
                            // has the same trimmed SourceColumn and a non-null TypeOfValue. For
                            // example, " Title " matches a visible "Title" entry.
                            if (
                                MetadataFileTableColumns.Where(a => a.SourceColumn.Trim() == columnName.ToString().Trim() && a.IsVisible)
                                    .Select(a => a.TypeOfValue)
                                    .FirstOrDefault() != null)
                            {
                                var columnMappingFiles = new FilterConditionModel
                                {
                                    SharePointColumn = columnName.ToString(),
                                    Source = Dockit365Common.ComboBoxContentColumn,
                                    TypeOfValue = Dockit365Common.ComboBoxContentColumn,
                                    SourceColumn = columnName.ToString(),
                                    TargetColumn = columnName.ToString(),
                                    Category = Dockit365Common.ComboBoxContentMetadataPreview,
                                    AlternateValue = Dockit365Common.ComboBoxContentColumn
                                };

                                // Only the first added row shows its category header, so the
                                // metadata preview category label appears once above the group.
                                if (columnIndex == 0)
                                {
                                    columnMappingFiles.CategoryVisible = Visibility.Visible;
                                }
                                columnIndex++;

                                // The collection is added to on the dispatcher thread, and each
                                // add is awaited before the next column is read.
                                await Application.Current.Dispatcher.BeginInvoke(new Action(() => columnCollection.Add(columnMappingFiles)));
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure on one column is logged and the loop moves on, so the other
                        // columns are still added.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Dockit365Constants.COMPONENT, CLASS_NAME, ex.Message);
                    }
                }
            });
            return columnCollection;
        }
        #endregion

        #region ReontrolItemsSourceFilderMode
        /// <summary>
        /// The argument is read as a FilterConditionModel. Its TypeOfValue chooses which list on
        /// the current row gets the selection.
        /// </summary>
        public async Task ReontrolItemsSourceFilderMode(object fileColumnMapping)
        {
            await Task.Run(async () =>
            {
                FilterConditionModel ColumnMapping = fileColumnMapping as FilterConditionModel;
                int index = 0;
                // index tracks the position of item so the dispatcher lambdas can reach the same
                // row through FilterFolderColumns[index].
                foreach (FilterConditionModel item in this.FilterFolderColumns)
                {
                    // Only the row held in _fileColumnMappingRow is changed.
                    if (item == this._fileColumnMappingRow)
                    {
                        // For a content-column mapping, the matching metadata column gets the
                        // default value and every other choice is blanked. For example, with
                        // metadata columns [A, B, C] and mapping B, the result is A "", B default,
                        // C "", and all file properties "".
                        if (ColumnMapping.TypeOfValue.Equals(Dockit365Common.ComboBoxContentColumn))
                        {
                            int j = 0;
                            int n = 0;
                            foreach (FilterConditionModel metadataColumn in item.MetadataColumns)
                            {
                                if (ColumnMapping.SharePointColumn == metadataColumn.SharePointColumn)
                                {
                                    // The lambda uses the shared counter j. Awaiting the
                                    // dispatcher call before j++ makes it run with the current
                                    // position.
                                    await Application.Current.Dispatcher.BeginInvoke(new Action(() => this.FilterFolderColumns[index].MetadataColumns[j].SelectedItemValue = Dockit365Common.ComboBoxDefaultValues));
                                }
                                else
                                {
                                    await Application.Current.Dispatcher.BeginInvoke(new Action(() => this.FilterFolderColumns[index].MetadataColumns[j].SelectedItemValue = string.Empty));
                                }

                                j++;
                            }

                            // File-property choices are all cleared when a metadata column is
                            // selected.
                            foreach (FilterConditionModel filePropertyColumn in item.FilePropertyColumns)
                            {
                                await Application.Current.Dispatcher.BeginInvoke(new Action(() => this.FilterFolderColumns[index].FilePropertyColumns[n].SelectedItemValue = string.Empty));
                                n++;
                            }
                        }
                        else
                        {
                            // This branch mirrors the one above with the two lists swapped: the
                            // matching file-property column is selected and all metadata choices
                            // are cleared.
                            int i = 0;
                            int m = 0;
                            foreach (FilterConditionModel filePropertyColumn in item.FilePropertyColumns)
                            {
                                if (ColumnMapping.SharePointColumn == filePropertyColumn.SharePointColumn)
                                {
                                    await Application.Current.Dispatcher.BeginInvoke(new Action(() => this.FilterFolderColumns[index].FilePropertyColumns[i].SelectedItemValue = Dockit365Common.ComboBoxDefaultValues));
                                }
                                else
                                {
                                    await Application.Current.Dispatcher.BeginInvoke(new Action(() => this.FilterFolderColumns[index].FilePropertyColumns[i].SelectedItemValue = string.Empty));
                                }
                                i++;
                            }

                            foreach (FilterConditionModel metadataColumn in item.MetadataColumns)
                            {
                                await Application.Current.Dispatcher.BeginInvoke(new Action(() => this.FilterFolderColumns[index].MetadataColumns[m].SelectedItemValue = string.Empty));
                                m++;
                            }
                        }
                    }
                    index++;
                }
                // A second pass, run after the row's lists are reset, sets the shared column
                // selector back to the content-column option when the current row is in
                // FilterFolderColumns.
                foreach (FilterConditionModel item in this.FilterFolderColumns)
                {
                    if (item == this._fileColumnMappingRow)
                    {
                         await Application.Current.Dispatcher.BeginInvoke(new Action(() => this.fileColumnSeleted.SelectedValue = Dockit365Common.ComboBoxContentColumn));
                    }
                }
            });
        }
        #endregion
    }
}
