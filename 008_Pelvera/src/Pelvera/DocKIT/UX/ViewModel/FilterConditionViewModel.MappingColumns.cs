/*
 * Fills and edits the file and folder filter grids of the filter-condition view model.
 * AddFiltersToMappingColumns either reloads stored filters or builds one filter row per visible
 * metadata column, then migrates Tika metadata columns and checks for duplicates. UpdateEditValues
 * swaps both grids for given lists, and the two remove methods take the selected hidden row out of
 * a grid and out of MetadataFileTableColumns before raising the matching removed callback. Every
 * collection change is queued through the WPF dispatcher so it runs on the UI thread.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Xml.Linq;
using Path = System.IO.Path;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using System.CodeDom;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class FilterConditionViewModel : ViewModelBase
    {
        /// <summary>
        /// Being async void, callers cannot await this; any exception is caught and logged below
        /// instead of reaching the caller.
        /// </summary>
        public async void AddFiltersToMappingColumns()
        {
            try
            {
                // Stored filters take priority: only when working from a file with at least one
                // saved file or folder filter does it reload instead of building new rows.
                if (isFromFile && _projectSettings.FileFilters != null &&
                    (_projectSettings.FileFilters.Count > 0 || _projectSettings.FolderFilters.Count > 0))
                {
                    await ReloadFilters();
                    IsRefreshEnabled = true;
                }
                else
                {
                    if (MetadataFileTableColumns != null && MetadataFileTableColumns.Count > 0)
                    {
                        foreach (var item in MetadataFileTableColumns)
                        {
                            // Hidden columns get no filter row.
                            if (item.IsVisible)
                            {
                                var itemColumn = new FilterConditionModel
                                {
                                    SourceColumn = item.SourceColumn,
                                    Source = item.Source,
                                    AlternateValue = item.AlternateValue,
                                    IsVisible = true,
                                    IsDeleted = false
                                };
                                itemColumn.SharePointColumn = item.SharePointColumn;
                                // Default columns, operators and file-property columns are fetched
                                // again for every visible row, so each row holds its own lists.
                                itemColumn.DefaultColumns = await GetExportDefaultColumns();
                                itemColumn.OperatorValues = await GetOperators();
                                var metaDatas = await getFilterColumnsDocModeFilderMode();
                                itemColumn.FilePropertyColumns = await GetFileColumn();
                                // Each metadata entry is appended to this row's file-property list
                                // on the UI thread, one dispatcher call per entry.
                                foreach (var metadata in metaDatas)
                                    await Application.Current.Dispatcher.BeginInvoke(() =>
                                        itemColumn.FilePropertyColumns.Add(metadata));
                                await Application.Current.Dispatcher.BeginInvoke(() =>
                                    MappingFileColumns.Add(itemColumn));
                            }
                        }
                    }

                    // Runs even when no metadata columns exist, and before the duplicate check so
                    // migrated rows are included in it.
                    await MigrateTikaMetadataColumns();

                    CheckDuplicates();
                    IsRefreshEnabled = true;
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, under an empty Guid.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, errorModel.GetActualMethodNew(), errorCode,
                    new[] { ex.Message });
            }
        }

        public async Task UpdateEditValues(List<FilterConditionModel> fileFilters,
            List<FilterConditionModel> folderFilters)
        {
            try
            {
                // Refresh is disabled and both grids are emptied before any new item is queued, so
                // old and new rows never mix; refresh is not turned back on in this method.
                await Application.Current.Dispatcher.BeginInvoke(() =>
                {
                    IsRefreshEnabled = false;
                    MappingFileColumns.Clear();
                    FilterFolderColumns.Clear();
                });
                // Items are added in list order, one dispatcher call each, file filters before
                // folder filters.
                foreach (var item in fileFilters)
                    await Application.Current.Dispatcher.BeginInvoke(() => { MappingFileColumns.Add(item); });
                foreach (var item in folderFilters)
                    await Application.Current.Dispatcher.BeginInvoke(() => { FilterFolderColumns.Add(item); });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, errorModel.GetActualMethodNew(), errorCode,
                    new[] { ex.Message });
            }
        }

        public async Task RemoveFilterColumnThumb()
        {
            // Match is on SourceColumn with both sides trimmed, so " Title" and "Title" are equal,
            // and only among hidden rows; the first such row is taken.
            var isNew = MappingFileColumns
                .Where(a => a.SourceColumn.Trim() ==
                            SelectedColumnMappingItem.SourceColumn.Trim() &&
                            a.IsVisible == false)
                .FirstOrDefault();
            await Application.Current.Dispatcher.BeginInvoke(() => { MappingFileColumns.Remove(isNew); });
            if (MetadataFileTableColumns != null)
            {
                var isNewMetadataFileTableColumns = MetadataFileTableColumns
                    .Where(a =>
                        a.SourceColumn.Trim() ==
                        SelectedColumnMappingItem.SourceColumn.Trim() &&
                        a.IsVisible == false)
                    .FirstOrDefault();

                // The metadata table entry is removed only when a hidden match exists there.
                if (isNewMetadataFileTableColumns != null)
                    await Application.Current.Dispatcher.BeginInvoke(() =>
                    {
                        MetadataFileTableColumns.Remove(isNewMetadataFileTableColumns);
                    });
            }

            // The removal callback is raised after both removals have been queued and awaited.
            await Application.Current.Dispatcher.BeginInvoke(() => { OnFilterFileColumnRemoved(); });
        }

        /// <summary>
        /// Same steps as RemoveFilterColumnThumb, but on the folder filter grid and ending with the
        /// folder removal callback.
        /// </summary>
        public async Task RemoveFilterFolderNameColumn()
        {
            var isNew = FilterFolderColumns
                .Where(a =>
                    a.SourceColumn.Trim() ==
                    SelectedColumnMappingItem.SourceColumn.Trim() && a.IsVisible == false)
                .FirstOrDefault();
            await Application.Current.Dispatcher.BeginInvoke(() => { FilterFolderColumns.Remove(isNew); });
            if (MetadataFileTableColumns != null)
            {
                var isNewMetadataFileTableColumns = MetadataFileTableColumns
                    .Where(a =>
                        a.SourceColumn.Trim() ==
                        SelectedColumnMappingItem.SourceColumn.Trim() &&
                        a.IsVisible == false)
                    .FirstOrDefault();

                if (isNewMetadataFileTableColumns != null)
                    await Application.Current.Dispatcher.BeginInvoke(() =>
                    {
                        MetadataFileTableColumns.Remove(isNewMetadataFileTableColumns);
                    });
            }

            await Application.Current.Dispatcher.BeginInvoke(() => { OnFilterFolderColumnRemoved(); });
        }
    }
}
