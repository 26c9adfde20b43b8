/*
 * Runs the panel commands of the filter-condition view: loading mapped files, putting a chosen
 * column on the selected mapping row and rebuilding its operators, checking metadata, deleting or
 * clearing criteria, and opening the project configuration page. The mapping commands loop over
 * MappingFileColumns inside Task.Run, off the UI thread. They send each change to a bound property
 * back through Application.Current.Dispatcher.BeginInvoke and await it, so the row edits run one
 * at a time in loop order. Both mapping commands find their row by comparing against the shared
 * field _fileColumnMappingRow. That field must point at a row of MappingFileColumns before either
 * command runs, or no row matches and nothing changes. Deleting and clearing work on
 * _mainViewModel.Configurer.Items and renumber the rows with RefreshRows.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Forms;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;
using Application = System.Windows.Application;
using MessageBox = System.Windows.MessageBox;
using OpenFileDialog = Microsoft.Win32.OpenFileDialog;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class FilterConditionViewModel : ViewModelBase
    {
        #region Commendcation voids.

        /// <summary>
        /// The parameter is cast to string and trimmed, so a null or non-string parameter throws
        /// NullReferenceException before any loading starts. A value equal to
        /// HiddenStrings.awx.nsy() runs the SharePoint loader, and any other value runs the local
        /// one, in both cases on a worker thread.
        /// </summary>
        private async void ProjectSetting(object panel)
        {
            // Both loaders are awaited inside an async void method, so an exception from them is
            // not returned to the command's caller.
            if ((panel as string).Trim().Equals(HiddenStrings.awx.nsy())) await Task.Run(() => GetMappedFilesSharePoint());
            else await Task.Run(() => GetMappedFilesLocal());
        }

        #region Mapping

        /// <summary>
        /// The parameter is the chosen column, and it must be a FilterConditionModel carrying
        /// TypeOfValue, SharePointColumn, SourceColumn and Source. The first pass marks the entry
        /// that matches it with HiddenStrings.awx.mds() in the selected row's list of that type,
        /// blanks the other entries of that list, and blanks every entry of the other list. The
        /// second pass copies the source onto the row and rebuilds its operator list.
        /// </summary>
        async void AddFileColumns(object fileColumnMapping)
        {
            await Task.Run(async () =>
            {
                FilterConditionModel ColumnMapping = fileColumnMapping as FilterConditionModel;
                // index counts every row, matched or not, so the dispatcher lambdas can reach the
                // same row by its position in MappingFileColumns.
                int index = 0;
                foreach (FilterConditionModel mappingRow in MappingFileColumns)
                {
                    if (mappingRow == _fileColumnMappingRow)
                    {
                        // TypeOfValue picks which list receives the match: HiddenStrings.awx.mdr()
                        // selects MetadataColumns, and any other value selects
                        // FilePropertyColumns.
                        if (ColumnMapping.TypeOfValue.Equals(HiddenStrings.awx.mdr()))
                        {
                            // Each BeginInvoke is awaited before j is incremented, so the captured
                            // counter still holds this entry's position when the lambda runs; the
                            // third entry, for example, is written through MetadataColumns[2].
                            int j = 0;
                            foreach (var item in mappingRow.MetadataColumns)
                            {
                                if (ColumnMapping.SharePointColumn == item.SharePointColumn)
                                {
                                    await Application.Current.Dispatcher.BeginInvoke(new Action(() => { this.MappingFileColumns[index].MetadataColumns[j].SelectedItemValue = HiddenStrings.awx.mds(); }));
                                }
                                else
                                {
                                    await Application.Current.Dispatcher.BeginInvoke(new Action(() => { this.MappingFileColumns[index].MetadataColumns[j].SelectedItemValue = string.Empty; }));
                                }
                                j++;
                            }
                            //AddFilePropertiesForMetadata
                            int n = 0;
                            // Every file-property entry is blanked here, so only the one metadata
                            // entry chosen above stays marked on the row.
                            foreach (var item in mappingRow.FilePropertyColumns)
                            {
                                await Application.Current.Dispatcher.BeginInvoke(new Action(() => { this.MappingFileColumns[index].FilePropertyColumns[n].SelectedItemValue = string.Empty; }));
                                n++;
                            }

                        }
                        else
                        {
                            // This branch mirrors the metadata branch: the match is marked in
                            // FilePropertyColumns, and the whole metadata list is blanked
                            // afterwards.
                            int i = 0;
                            foreach (var item in mappingRow.FilePropertyColumns)
                            {

                                if (ColumnMapping.SharePointColumn == item.SharePointColumn)
                                {
                                    await Application.Current.Dispatcher.BeginInvoke(new Action(() => { this.MappingFileColumns[index].FilePropertyColumns[i].SelectedItemValue = HiddenStrings.awx.mds(); }));
                                }
                                else
                                {
                                    await Application.Current.Dispatcher.BeginInvoke(new Action(() => { this.MappingFileColumns[index].FilePropertyColumns[i].SelectedItemValue = string.Empty; }));
                                }
                                i++;
                            }

                            int m = 0;
                            foreach (var item in mappingRow.MetadataColumns)
                            {

                                await Application.Current.Dispatcher.BeginInvoke(new Action(() => { this.MappingFileColumns[index].MetadataColumns[m].SelectedItemValue = string.Empty; }));
                                m++;
                            }
                        }
                    }
                    index++;
                }
                // The second pass finds the selected row again and rewrites its operator set on
                // the UI thread, after all the marks above are in place.
                foreach (FilterConditionModel item in MappingFileColumns)
                {
                    if (item == _fileColumnMappingRow)
                    {
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            item.SourceColumn = ColumnMapping.SourceColumn;
                            item.Source = ColumnMapping.Source;
                            // A new collection replaces the old one, so no operators from the
                            // previous column remain. Each operator is a FilterConditionModel
                            // whose SharePointColumn and SourceColumn both hold the operator text.
                            item.OperatorValues = new ObservableCollection<FilterConditionModel>();
                            MetadataFileProperties filterProperties = new MetadataFileProperties();
                            foreach (string st in filterProperties.OperatorValues)
                            {
                                FilterConditionModel sourceTest = new FilterConditionModel();
                                sourceTest.SharePointColumn = st;
                                sourceTest.SourceColumn = st;
                                sourceTest.CategoryVisible = Visibility.Visible;
                                item.OperatorValues.Add(sourceTest);
                            }
                            // The three outcomes: a column found in DateFilterValues gets only the
                            // base OperatorValues and a visible date picker. A column found in
                            // NumericFilterValues gets only the base operators, with dates
                            // collapsed. Any other column gets the base operators plus
                            // OperatorTextValues. The numeric lookup uses SourceColumn as it is,
                            // while the date lookup lowercases it.
                            item.DateVisibility = Visibility.Collapsed;
                            if (!filterProperties.NumericFilterValues.Contains(item.SourceColumn) && !filterProperties.DateFilterValues.Contains(item.SourceColumn.ToLower()))
                            {
                                foreach (string st in filterProperties.OperatorTextValues)
                                {
                                    FilterConditionModel sourceTest = new FilterConditionModel();
                                    sourceTest.SharePointColumn = st;
                                    sourceTest.SourceColumn = st;
                                    sourceTest.CategoryVisible = Visibility.Visible;
                                    item.OperatorValues.Add(sourceTest);
                                }
                            }
                            else if (filterProperties.DateFilterValues.Contains(item.SourceColumn.ToLower()))
                            {
                                item.DateVisibility = Visibility.Visible;
                            }
                            // The expander is collapsed, and the edited row becomes
                            // SelectedColumnMappingItem.
                            item.IsExpanderExpanded = false;
                            SelectedColumnMappingItem = item;
                        }));

                    }
                }
            });
        }

        /// <summary>
        /// Has the same two-pass shape as AddFileColumns, with different marking. When TypeOfValue
        /// is HiddenStrings.awx.mdr(), matching metadata entries are blanked and every
        /// file-property entry is marked with mds(). Otherwise the matching file-property entry is
        /// marked, the others are blanked, and the metadata list is left as it is. The row ends up
        /// as _mainViewModel.Configurer.SelectedFolderItem.
        /// </summary>
        async void AddFileProperties(object fileColumnMapping)
        {
            await Task.Run(async () =>
            {
                int index = 0;
                foreach (FilterConditionModel ColumnMapping in MappingFileColumns)
                {
                    // Because && short-circuits, the parameter is cast and read only for the
                    // matching row. A non-FilterConditionModel parameter therefore throws only
                    // once that row is reached.
                    if (ColumnMapping == _fileColumnMappingRow && (fileColumnMapping as FilterConditionModel).TypeOfValue.Equals(HiddenStrings.awx.mdr()))
                    {
                        foreach (var item in ColumnMapping.MetadataColumns)
                        {
                            if ((fileColumnMapping as FilterConditionModel).SharePointColumn == item.SharePointColumn)
                            {
                                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    // Here the entry's position is found with IndexOf inside the
                                    // lambda instead of from a running counter.
                                    this.MappingFileColumns[index].MetadataColumns[ColumnMapping.MetadataColumns.IndexOf(item)].SelectedItemValue = string.Empty;
                                }));
                            }
                        }
                        //AddFilePropertiesForMetadata
                        int j = 0;
                        foreach (var item in ColumnMapping.FilePropertyColumns)
                        {
                            await Application.Current.Dispatcher.BeginInvoke(new Action(() => { this.MappingFileColumns[index].FilePropertyColumns[ColumnMapping.FilePropertyColumns.IndexOf(item)].SelectedItemValue = HiddenStrings.awx.mds(); }));
                            j++;
                        }
                    }
                    else if (ColumnMapping == _fileColumnMappingRow)
                    {
                        int i = 0;
                        foreach (var item in ColumnMapping.FilePropertyColumns)
                        {
                            if ((fileColumnMapping as FilterConditionModel).SharePointColumn == item.SharePointColumn)
                            {
                                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this.MappingFileColumns[index].FilePropertyColumns[ColumnMapping.FilePropertyColumns.IndexOf(item)].SelectedItemValue = HiddenStrings.awx.mds();
                                }));
                            }
                            else
                            {
                                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this.MappingFileColumns[index].FilePropertyColumns[ColumnMapping.FilePropertyColumns.IndexOf(item)].SelectedItemValue = string.Empty;
                                }));
                            }
                            i++;
                        }
                    }
                    index++;
                }
                foreach (FilterConditionModel item in MappingFileColumns)
                {
                    if (item == _fileColumnMappingRow)
                    {
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            item.SourceColumn = (fileColumnMapping as FilterConditionModel).SourceColumn;
                            item.Source = (fileColumnMapping as FilterConditionModel).Source;
                            item.OperatorValues = new ObservableCollection<FilterConditionModel>();
                            MetadataFileProperties filterProperties = new MetadataFileProperties();
                            foreach (string st in filterProperties.OperatorValues)
                            {
                                FilterConditionModel sourceTest = new FilterConditionModel();
                                sourceTest.SharePointColumn = st;
                                sourceTest.SourceColumn = st;
                                sourceTest.CategoryVisible = Visibility.Visible;
                                item.OperatorValues.Add(sourceTest);
                            }
                            item.DateVisibility = Visibility.Collapsed;
                            if (!filterProperties.NumericFilterValues.Contains(item.SourceColumn) && !filterProperties.DateFilterValues.Contains(item.SourceColumn.ToLower()))
                            {
                                foreach (string st in filterProperties.OperatorTextValues)
                                {
                                    FilterConditionModel sourceTest = new FilterConditionModel();
                                    sourceTest.SharePointColumn = st;
                                    sourceTest.SourceColumn = st;
                                    sourceTest.CategoryVisible = Visibility.Visible;
                                    item.OperatorValues.Add(sourceTest);
                                }
                            }
                            else if (filterProperties.DateFilterValues.Contains(item.SourceColumn.ToLower()))
                            {
                                item.DateVisibility = Visibility.Visible;
                            }
                            item.IsExpanderExpanded = false;
                            // Unlike AddFileColumns, the result is published to the configurer's
                            // SelectedFolderItem rather than to SelectedColumnMappingItem.
                            _mainViewModel.Configurer.SelectedFolderItem = item;
                        }));
                    }
                }
            });
        }

        #endregion Mapping

        /// <summary>
        /// The property resets on every row are queued with BeginInvoke and not awaited. All the
        /// IsFileProperty updates are queued before the IsMetadataFile ones, and the check task can
        /// start before either group has run. The panel string then picks the SharePoint or the
        /// local check, as in ProjectSetting.
        /// </summary>
        public async void CheckMetadataFile(object panel)
        {
            foreach (FilterConditionModel item in MappingFileColumns)
            {
                Application.Current.Dispatcher.BeginInvoke(new Action(() => item.IsFileProperty = HiddenStrings.awx.Β()));
            }
            foreach (FilterConditionModel item in MappingFileColumns)
            {
                Application.Current.Dispatcher.BeginInvoke(new Action(() => item.IsMetadataFile = HiddenStrings.awx.Β()));
            }
            if ((panel as string).Trim().Equals(HiddenStrings.awx.nsy())) await Task.Run(() => CheckMetadataSharePoint());
            else await Task.Run(() => CheckMetadataLocal());
        }
        #region Delete

        /// <summary>
        /// Logs the row's source, operator and target, joined with HiddenStrings.awx.vau(), and
        /// hides the info message. Only a Yes answer to the confirmation deletes the row and clears
        /// the selection.
        /// </summary>
        void DeleteItem(object obj)
        {
            FilterConditionModel item = obj as FilterConditionModel;
            LogService.ActiveLogWriter.WriteInfo(Guid.Empty, CLASS_NAME, nameof(DeleteItem), string.Format(Constants.DeleteItem, string.Join(HiddenStrings.awx.vau(), item.SourceColumn, item.OperatorValue, item.TargetColumn)));
            mainWindoW.InfoMessageTextBlock.Visibility = Visibility.Collapsed;

            string information = string.Empty;
            // If the operator is, say, "Equals", it goes into General_Delete, followed by two line
            // breaks and General_ConfirmationDelete. A null or whitespace operator uses
            // General_Deletefilter instead.
            if (!string.IsNullOrWhiteSpace(item.OperatorValue))
            {
                information = string.Format(Constants.General_Delete, item.OperatorValue) + Environment.NewLine + Environment.NewLine + Constants.General_ConfirmationDelete;
            }
            else
                information = Constants.General_Deletefilter;
            if (MessageBox.Show(information, Dockit365Constants.COMPONENT, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
            {
                DeleteCommon(item);
                SelectedColumnMappingItem = null;
            }
        }

        /// <summary>
        /// First() throws InvalidOperationException when no item in Configurer.Items equals the
        /// given one under ==. The found instance is marked deleted and hidden before it is
        /// removed, so any other holder of that instance sees it as deleted.
        /// </summary>
        void DeleteCommon(FilterConditionModel selectedCollectionItem)
        {
            FilterConditionModel item = selectedCollectionItem;
            FilterConditionModel configurerItem = _mainViewModel.Configurer.Items.Where(value => value == item).First();
            configurerItem.IsDeleted = true;
            configurerItem.IsVisible = false;
            _mainViewModel.Configurer.Items.Remove(item);
            //If no criteria is available , Preview folder delete option removing
            if (_mainViewModel.Configurer.Items.Count == 0)
            {
                // Removing the last criterion enables the action button on the threshold settings
                // view again, but only if that view model has been created.
                if (_mainViewModel.ThresholdSettingsViewModel != null) _mainViewModel.ThresholdSettingsViewModel.allowToSelectActionBtn.IsEnabled = true;
            }
            // The rows are numbered again after the removal, so each RowIndex matches its place.
            RefreshRows();
        }
        #endregion delete
        /// <summary>
        /// Hands straight back to the UI thread, because building and showing a page must happen
        /// there. An existing ThresholdSettingsViewModel is reused; otherwise one is built from
        /// _settings and stored on the main view model, where DeleteCommon and
        /// ExecuteClearAllButton later reach it. The page is then shown through
        /// mainWindoW.cmv.Navigate.
        /// </summary>
        async void ExecuteProjectSettings(object obj)
        {
            await Task.Run(async () =>
            {
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    ProjectConfiguration threshold = new ProjectConfiguration();
                    threshold.DataContext = null;
                    if (mainWindoW._mainViewModel.ThresholdSettingsViewModel != null)
                    {
                        threshold.DataContext = mainWindoW._mainViewModel.ThresholdSettingsViewModel;
                    }
                    else
                    {
                        threshold.DataContext = mainWindoW._mainViewModel.ThresholdSettingsViewModel = new ThresholdSettingsViewModel(mainWindoW._mainViewModel._settings);
                    }
                    mainWindoW.cmv.Navigate(threshold);
                }));
            });
        }

        /// <summary>
        /// Hides the information message and numbers the rows again. It asks for confirmation
        /// only when there are items to clear.
        /// </summary>
        private void ExecuteClearAllButton(object obj)
        {
            mainWindoW.InfoMessageTextBlock.Visibility = Visibility.Collapsed;
            RefreshRows();
            // RefreshRows has already run at this point, whatever the user answers. An empty list
            // shows no prompt at all.
            if (Configurer.Items.Count > 0)
            {
                // On Yes, all criteria are cleared and the action button is enabled through
                // ThresholdSettingsViewModel, which this path reads without checking it for null.
                // On No, nothing changes beyond the hidden message and the renumbering.
                if (MessageBox.Show(Constants.General_ClearAllMessageBox, Dockit365Constants.COMPONENT, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
                {
                    Configurer.ClearMappingCriteriaItems();
                    _mainViewModel.ThresholdSettingsViewModel.allowToSelectActionBtn.IsEnabled = true;
                }
            }
        }

        #endregion Commendcation voids.
    }
}
