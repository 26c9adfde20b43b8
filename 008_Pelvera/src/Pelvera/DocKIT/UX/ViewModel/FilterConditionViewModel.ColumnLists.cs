/*
 * Builds the pick-list entries for filter conditions: file and folder property names, operator
 * values and default export columns, each wrapped in a FilterConditionModel tagged with a category
 * label. Every method creates a new ObservableCollection and enumerates its source on a
 * thread-pool task. It passes each add to the WPF dispatcher and awaits it, so items arrive in
 * source order. Within one call, a shared counter gives only the first item built a visible
 * CategoryVisible, which lets a grouped list show one header. The methods share no fields apart
 * from MappingFileColumns, which only GetExportDefaultColumns reads.
 */
using Microsoft.Win32;
using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class FilterConditionViewModel : ViewModelBase
    {
        /// <summary>
        /// Returns the file properties labelled "File / Folder Properties", followed by the
        /// run-time properties labelled "Folder Properties". The collection is returned only after
        /// every add has run on the dispatcher.
        /// </summary>
        public async Task<ObservableCollection<FilterConditionModel>> GetFileColumn()
        {
            // Created on the caller's thread, but every add goes through
            // Application.Current.Dispatcher, so change notifications reach bound controls on the
            // UI thread.
            ObservableCollection<FilterConditionModel> columnCollection = new ObservableCollection<FilterConditionModel>();
            // Task.Run unwraps the async lambda's task, so this await lasts until the whole body
            // has finished, including each awaited dispatcher add.
            await Task.Run(async () =>
            {
                MetadataFileProperties fileproperties = new MetadataFileProperties();

                // The counter spans both loops. If FileProperties yields three names, it stands at
                // 3 when the second loop starts, so no "Folder Properties" entry is marked
                // visible.
                int counter = 0;
                foreach (var filepropertycolumn in fileproperties.FileProperties)
                {
                    FilterConditionModel fileproperty = new FilterConditionModel();
                    fileproperty.SharePointColumn = filepropertycolumn;
                    fileproperty.SourceColumn = filepropertycolumn;
                    fileproperty.Source = "File / Folder Properties";
                    fileproperty.TypeOfValue = "File / Folder Properties";
                    fileproperty.TargetColumn = filepropertycolumn;
                    fileproperty.Category = "File / Folder Properties";
                    fileproperty.TypeOfValue = "File / Folder Properties";
                    // Only the first item is given Visible here; every other item keeps whatever
                    // CategoryVisible FilterConditionModel starts with.
                    if (counter == 0)
                    {
                        fileproperty.CategoryVisible = Visibility.Visible;
                    }
                    counter = counter + 1;
                    // Awaiting the DispatcherOperation waits until the add has actually run, so
                    // the next item is not queued before this one is in the collection.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        columnCollection.Add(fileproperty);
                    }));
                }

                // This one label fills Source, TypeOfValue and Category for every run-time entry.
                string folder = "Folder Properties";
                foreach (var filepropertycolumn in fileproperties.RunTimeFileProperties)
                {
                    FilterConditionModel fileproperty = new FilterConditionModel();
                    fileproperty.SharePointColumn = filepropertycolumn;
                    fileproperty.SourceColumn = filepropertycolumn;
                    fileproperty.Source = folder;
                    fileproperty.TypeOfValue = folder;
                    fileproperty.TargetColumn = filepropertycolumn;
                    fileproperty.Category = folder;
                    fileproperty.TypeOfValue = folder;
                    // Because counter already includes the first loop, this is true only when
                    // FileProperties was empty.
                    if (counter == 0)
                    {
                        fileproperty.CategoryVisible = Visibility.Visible;
                    }
                    counter = counter + 1;
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        columnCollection.Add(fileproperty);
                    }));
                }
            });
            return columnCollection;
        }

        /// <summary>
        /// Same shape as GetFileColumn, but the first group is read from FolderProperties instead
        /// of FileProperties.
        /// </summary>
        public async Task<ObservableCollection<FilterConditionModel>> GetFolderColumn()
        {
            ObservableCollection<FilterConditionModel> columnCollection = new ObservableCollection<FilterConditionModel>();

            await Task.Run(async () =>
            {
                MetadataFileProperties fileproperties = new MetadataFileProperties();
                // As in GetFileColumn, one counter runs across both loops, so only the very first
                // item in the call gets a visible category header.
                int counter = 0;
                foreach (var filepropertycolumn in fileproperties.FolderProperties)
                {
                    FilterConditionModel fileproperty = new FilterConditionModel();
                    fileproperty.SharePointColumn = filepropertycolumn;
                    fileproperty.SourceColumn = filepropertycolumn;
                    fileproperty.Source = "File / Folder Properties";
                    fileproperty.TypeOfValue = "File / Folder Properties";
                    fileproperty.TargetColumn = filepropertycolumn;
                    fileproperty.Category = "File / Folder Properties";
                    fileproperty.TypeOfValue = "File / Folder Properties";
                    if (counter == 0)
                    {
                        fileproperty.CategoryVisible = Visibility.Visible;
                    }
                    counter = counter + 1;
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        columnCollection.Add(fileproperty);
                    }));
                }
                // The run-time entries use the same "Folder Properties" label as they do in
                // GetFileColumn.
                string Folder = "Folder Properties";
                foreach (var filepropertycolumn in fileproperties.RunTimeFileProperties)
                {
                    FilterConditionModel fileproperty = new FilterConditionModel();
                    fileproperty.SharePointColumn = filepropertycolumn;
                    fileproperty.SourceColumn = filepropertycolumn;
                    fileproperty.Source = Folder;
                    fileproperty.TypeOfValue = Folder;
                    fileproperty.TargetColumn = filepropertycolumn;
                    fileproperty.Category = Folder;
                    fileproperty.TypeOfValue = Folder;
                    if (counter == 0)
                    {
                        fileproperty.CategoryVisible = Visibility.Visible;
                    }
                    counter = counter + 1;
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        columnCollection.Add(fileproperty);
                    }));
                }
            });

            return columnCollection;
        }

        /// <summary>
        /// Produces one group, labelled "Operators". An empty OperatorValues yields an empty
        /// collection with no visible header.
        /// </summary>
        public async Task<ObservableCollection<FilterConditionModel>> GetOperators()
        {
            ObservableCollection<FilterConditionModel> columnCollection = new ObservableCollection<FilterConditionModel>();

            await Task.Run(async () =>
            {
                MetadataFileProperties fileproperties = new MetadataFileProperties();

                string Operator = "Operators";
                int counter = 0;
                // Each operator value is copied unchanged into SharePointColumn, SourceColumn and
                // TargetColumn.
                foreach (var filepropertycolumn in fileproperties.OperatorValues)
                {
                    FilterConditionModel fileproperty = new FilterConditionModel();
                    fileproperty.SharePointColumn = filepropertycolumn;
                    fileproperty.SourceColumn = filepropertycolumn;
                    fileproperty.Source = Operator;
                    fileproperty.TypeOfValue = Operator;
                    fileproperty.TargetColumn = filepropertycolumn;
                    fileproperty.Category = Operator;
                    fileproperty.TypeOfValue = Operator;
                    if (counter == 0)
                    {
                        fileproperty.CategoryVisible = Visibility.Visible;
                    }
                    counter = counter + 1;
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        columnCollection.Add(fileproperty);
                    }));
                }
            });

            return columnCollection;
        }

        /// <summary>
        /// Builds entries from the default columns of a new ColumnMappingSettings. Unlike the other
        /// methods, it leaves Category unset, gives each item an empty DefaultValue, and puts the
        /// label in AlternateValue.
        /// </summary>
        public async Task<ObservableCollection<FilterConditionModel>> GetExportDefaultColumns()
        {
            ObservableCollection<FilterConditionModel> columnCollection = new ObservableCollection<FilterConditionModel>();

            await Task.Run(async () =>
            {
                // The outer task finishes only when this inner task and all its dispatcher adds
                // have finished.
                await Task.Run(async () =>
                {
                    int counter = 0;
                    Core.Settings.ColumnMappingSettings columnMapping = new Core.Settings.ColumnMappingSettings();
                    foreach (var defalutColumns in columnMapping.DefaultColumnSettings.DefaultColumns)
                    {
                        // The try covers one column at a time, so a failure drops only that entry
                        // and the loop goes on. If the throw comes before counter is incremented,
                        // the next item can still become the visible header.
                        try
                        {
                            FilterConditionModel defalutColumn = new FilterConditionModel();
                            defalutColumn.SharePointColumn = defalutColumns;
                            defalutColumn.SourceColumn = defalutColumns;
                            defalutColumn.Source = "Default Columns";
                            defalutColumn.TypeOfValue = "Default Columns";
                            defalutColumn.TargetColumn = defalutColumns;
                            // Reads MappingFileColumns.Count as it stands when each item is built.
                            // This method never adds to MappingFileColumns, so within one call
                            // every item gets the same count unless other code changes it
                            // meanwhile.
                            defalutColumn.RowIndex = MappingFileColumns.Count;
                            defalutColumn.DefaultValue = string.Empty;
                            defalutColumn.AlternateValue = "Default Columns";

                            if (counter == 0)
                            {
                                defalutColumn.CategoryVisible = Visibility.Visible;
                            }
                            counter = counter + 1;

                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                columnCollection.Add(defalutColumn);
                            }));
                        }
                        catch (Exception ex)
                        {
                            // Only the exception message is logged, with Guid.Empty as the
                            // identifier. The failed column is left out of the result.
                            Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, "Error", "GetExportDefaultColumns", ex.Message);
                        }
                    }
                });
            });

            // If any items failed, this collection is missing them; if DefaultColumns was empty,
            // it is empty.
            return columnCollection;
        }
    }
}
