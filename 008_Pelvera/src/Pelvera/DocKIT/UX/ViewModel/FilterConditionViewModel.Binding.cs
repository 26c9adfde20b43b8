/*
 * Applies selection state to the column rows of the stored filter row, _fileColumnMappingRow. Each
 * method walks a bound collection and acts only on the entry equal to that stored row. It sends
 * each change through Application.Current.Dispatcher and awaits every operation, so the updates
 * run on the UI thread in loop order. BindFilterConditionViewModel reads its column lists from the
 * stored row itself rather than from the loop entry.
 */
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;
using static HiddenStrings.awx;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class FilterConditionViewModel : ViewModelBase
    {
        #region Binding Properties

        /// <summary>
        /// Chooses between the stored row's MetadataColumns and FilePropertyColumns by comparing
        /// TypeOfValue with mdr(). The column whose TargetColumn equals the row's SharePointColumn
        /// gets jw(), and every other column gets kb(). If no entry in FilterFolderColumns equals
        /// the stored row, nothing is set.
        /// </summary>
        public async Task BindFilterConditionViewModel()
        {
            FilterConditionModel fileColumnMappingRow = _fileColumnMappingRow;
            foreach (var item in FilterFolderColumns)
            {
                if (item != _fileColumnMappingRow) continue;
                if (fileColumnMappingRow.TypeOfValue.Equals(mdr()))
                {
                    await Application.Current.Dispatcher.BeginInvoke(new System.Action(() =>
                    {
                    }));
                    foreach (var metadataColumn in _fileColumnMappingRow.MetadataColumns)
                    {
                        // Every column whose TargetColumn matches gets jw(), so two columns with
                        // the same target both get jw().
                        if (item.SharePointColumn == metadataColumn.TargetColumn)
                        {
                            await Application.Current.Dispatcher.BeginInvoke(new System.Action(() =>
                            {
                                metadataColumn.SelectedItemValue = jw();
                            }));
                        }
                        else
                        {
                            await Application.Current.Dispatcher.BeginInvoke(new System.Action(() =>
                            {
                                metadataColumn.SelectedItemValue = kb();
                            }));
                        }
                    }
                }
                else
                {
                    await Application.Current.Dispatcher.BeginInvoke(new System.Action(() =>
                    {
                    }));
                    // Same pass as the metadata branch, applied to the file property columns.
                    foreach (var fileProperty in _fileColumnMappingRow.FilePropertyColumns)
                    {
                        if (item.SharePointColumn == fileProperty.TargetColumn)
                        {
                            await Application.Current.Dispatcher.BeginInvoke(new System.Action(() =>
                            {
                                fileProperty.SelectedItemValue = jw();
                            }));
                        }
                        else
                        {
                            await Application.Current.Dispatcher.BeginInvoke(new System.Action(() =>
                            {
                                fileProperty.SelectedItemValue = kb();
                            }));
                        }
                    }
                }
            }
        }

        public async Task RefreshMappingFileColumnAsync()
        {
            foreach (var item in MappingFileColumns)
            {
                if (item == _fileColumnMappingRow)
                {
                    await Application.Current.Dispatcher.BeginInvoke(new System.Action(() =>
                    {
                    }));
                }
            }
        }

        /// <summary>
        /// Sets the operator of the matching MappingFileColumns entry to the first entry of
        /// FilterOperators; First() throws InvalidOperationException when FilterOperators is empty.
        /// </summary>
        public async Task ResetSelectedOperatorAsync()
        {
            foreach (var item in MappingFileColumns)
            {
                if (item == _fileColumnMappingRow)
                {
                    await Application.Current.Dispatcher.BeginInvoke(new System.Action(() =>
                    {
                        item.OperatorSelectedItem = FilterOperators.First();
                    }));
                }
            }
        }
        #endregion
    }
}
