/*
 * Keeps the editable list of column-mapping rows that bind source values to destination columns,
 * and fills it either from a saved mapping template or from the configured default columns. Each
 * row carries child lists of selectable sources: file properties, run-time file properties, and
 * columns of the metadata file mounted into a DataTable. Most loading and marking work runs on
 * thread-pool tasks, while changes to bound collections and row properties are queued to the WPF
 * dispatcher through InvokeOnDispatcherAsync and awaited so they stay in order. A blank row
 * flagged IsNewValue is kept at the end; ResetNewRowAsync swaps it for a fresh one, and
 * CommitNewRow turns it into a real row before adding another. The row last passed to
 * OnSelectedItem is held in _fileColumnMappingRow, and the marking and panel methods act only on
 * that row.
 */
namespace Pelvera.DocKIT.UX.ViewModel
{
    using System;
    using System.Collections.ObjectModel;
    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Threading.Tasks;
    using System.Windows;
    using System.Windows.Input;
    using Pelvera.DocKIT.Core;
    using Pelvera.DocKIT.Core.Logging;
    using Pelvera.DocKIT.Core.Settings;
    using Pelvera.DocKIT.Core.SharePoint;
    using Pelvera.DocKIT.UX.Model;
    using Pelvera.DocKIT.UX.View;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.XPlica;
    using Pelvera.DMS.Controls;
    using MappingSettings = Pelvera.XPlica.MappingSettings;
using SPUIManagement.Wizards.Views;

    public partial class ColumnMappingViewModel : ViewModelBase
    {
        #region Variables

        /// <summary>
        /// Settings from the second constructor. GetMetadataFileColumns reads the metadata sheet
        /// name from it, and CheckAvailabiltyMetadataFileColumns reads the project name to build
        /// the saved-mapping path. The parameterless constructor leaves it null, and both of those
        /// methods then throw.
        /// </summary>
        public ProjectSettings _projectSettings;
        /// <summary>
        /// Row most recently passed to OnSelectedItem. MarkSelectedColumn, ChangeMetadataRow,
        /// ShowFilePropertiesAsync and ShowMetadataFileAsync find their target by reference
        /// comparison against it, so a row that is an equal copy but a different instance is not
        /// matched.
        /// </summary>
        public ColumnMappingModel _fileColumnMappingRow;

        private const string FilePropertiesText = "File Properties";
        private const string UseFunctionText = "Use Function";
        private const string CustomPropertiesText = "Custom Properties";
        private const string MetadataFileText = "Metadata File";
        private const string SharePointDefaultText = "SharePoint Default";
        private const string DestinationDefaultText = "Destination Default";
        private const string MetadataFileSourceText = "Metadata File";
        private const string SpecificValueText = "Specific Value";
        private const string FromSourceSharePointText = "From source SharePoint";
        private const string FunctionBuilderText = "Function Builder";
        private const string CoreFilePropertiesText = "Core File Properties";

        /// <summary>
        /// Content of the mounted metadata file, set by GetMetadataFileColumns. Only its Columns
        /// collection is read, in LoadMetadataTableColumnsAsync. While it is null, rows get no
        /// metadata-file choices.
        /// </summary>
        private DataTable _metadataTableColumns;
        private RelayCommand _removeColumnCommand;
        private RelayCommand _getSelectedItemCommand;
        private RelayCommand _changeMetadataRowCommand;
        private RelayCommand _changeColumnMappingPanelCommand;
        private RelayCommand _loadAsMetadataColumnsCommand;
        private string _sa;
        private RelayCommand _projectConfigurationCommand;
        private ColumnMappingModel _selectedColumnMappingItem;
        private RelayCommand _deleteItemCommand;
        private RelayCommand _escItemCommand;
        private RelayCommand _enterKeyCommand;
        /// <summary>
        /// Rows shown in the grid. The background methods add to and remove from this instance
        /// through the dispatcher, because the collection is bound to the UI and raises change
        /// events on every mutation.
        /// </summary>
        private ObservableCollection<ColumnMappingModel> _mappingFileColumns = new ObservableCollection<ColumnMappingModel>();
        /// <summary>
        /// Starts true. LoadAsMetadatacolumnsCommand sets it false, and
        /// CheckAvailabiltyMetadataFileColumns sets it back to true once its background load ends,
        /// on either branch.
        /// </summary>
        private bool _isRefreshEnabled = true;
        /// <summary>
        /// Acts as a filter in LoadMetadataTableColumnsAsync: a metadata-file column is offered
        /// only when this list holds a visible entry with the same trimmed SourceColumn.
        /// ResetNewRowAsync also removes any IsNewValue entry from it.
        /// </summary>
        private ObservableCollection<ColumnMappingModel> _metadataFileTableColumns = new ObservableCollection<ColumnMappingModel>();

        #endregion

        #region Constructors

        /// <summary>
        /// Leaves _projectSettings null, so only members that do not read project settings can be
        /// used on this instance.
        /// </summary>
        public ColumnMappingViewModel()
        {
        }

        public ColumnMappingViewModel(ProjectSettings settings)
        {
            _projectSettings = settings;
        }

        #endregion

        #region Properties

        /// <summary>
        /// The setter replaces the whole collection and raises a change notification. Code in this
        /// class otherwise mutates the existing instance in place.
        /// </summary>
        public ObservableCollection<ColumnMappingModel> MappingFileColumns
        {
            get { return _mappingFileColumns; }
            set
            {
                _mappingFileColumns = value;
                OnPropertyChanged(StringTable.MappingFileColumnsPropertyName());
            }
        }

        public bool IsRefreshEnabled
        {
            get { return _isRefreshEnabled; }
            set
            {
                _isRefreshEnabled = value;
                OnPropertyChanged(StringTable.IsRefreshEnabledPropertyName());
            }
        }

        public DataTable MetadataTableColumns
        {
            get { return _metadataTableColumns; }
            set
            {
                _metadataTableColumns = value;
                OnPropertyChanged(StringTable.MetadataTableColumnsPropertyName());
            }
        }

        public ObservableCollection<ColumnMappingModel> MetadataFileTableColumns
        {
            get { return _metadataFileTableColumns; }
            set
            {
                _metadataFileTableColumns = value;
                OnPropertyChanged(StringTable.MetadataFileTableColumnsPropertyName());
            }
        }

        public string Sa
        {
            get { return _sa; }
            set
            {
                _sa = value;
                OnPropertyChanged(StringTable.SaPropertyName());
            }
        }

        /// <summary>
        /// Set by OnSelectedItem, SelectNextItem, AppendNewRow and ChangeMetadataRow. On its own it
        /// does not change _fileColumnMappingRow.
        /// </summary>
        public ColumnMappingModel SelectedColumnMappingItem
        {
            get { return _selectedColumnMappingItem; }
            set
            {
                _selectedColumnMappingItem = value;
                OnPropertyChanged(StringTable.SelectedColumnMappingItemPropertyName());
            }
        }

        #endregion

        #region Commands

        /// <summary>
        /// The parameter is expected to be a ColumnMappingModel, because the result of the as-cast
        /// is dereferenced without a check. The dirty flag on SharePointOnlineItemsViewModel is set
        /// before anything else. An existing row is soft-deleted. The trailing blank row is never
        /// deleted: it goes through CommitNewRow instead, which validates it and appends a new
        /// blank row.
        /// </summary>
        public ICommand RemoveColumn
        {
            get
            {
                return _removeColumnCommand ?? (_removeColumnCommand = new RelayCommand(obj =>
                {
                    if (obj == null)
                    {
                        return;
                    }
                    var column = obj as ColumnMappingModel;
                    SharePointOnlineItemsViewModel._isDirty = true;
                    if (!column.IsNewValue)
                    {
                        DeleteItem(column);
                        return;
                    }
                    CommitNewRow();
                }));
            }
        }

        public ICommand GetSelectedItemCommand
        {
            get
            {
                // The RelayCommand is created on first access and then reused, like the other
                // command properties here.
                return _getSelectedItemCommand ?? (_getSelectedItemCommand = new RelayCommand(OnSelectedItem));
            }
        }

        public ICommand ChangeMetadataRowCommand
        {
            get
            {
                // The parameter is the child entry that was picked. The dirty flag is set and the
                // row update runs on a pool thread, so the command returns before any marking is
                // done.
                return _changeMetadataRowCommand ?? (_changeMetadataRowCommand = new RelayCommand(obj =>
                {
                    if (obj == null)
                    {
                        return;
                    }
                    Task.Run(() =>
                    {
                        SharePointOnlineItemsViewModel._isDirty = true;
                        ChangeMetadataRow(obj);
                    });
                }));
            }
        }

        public ICommand ChangeColumnMappingPanelCommand
        {
            get
            {
                // The parameter is the panel name string that ChangeColumnMappingPanel compares.
                // The panel switch runs on a pool thread.
                return _changeColumnMappingPanelCommand ?? (_changeColumnMappingPanelCommand = new RelayCommand(obj =>
                {
                    if (obj == null)
                    {
                        return;
                    }
                    Task.Run(() => ChangeColumnMappingPanel(obj));
                }));
            }
        }

        public ICommand LoadAsMetadatacolumnsCommand
        {
            get
            {
                // Disables refresh, marks the project dirty and clears the rows, then rebuilds
                // them from the default columns, because isFromFile is false. With
                // isFromNavigation false, CheckAvailabiltyMetadataFileColumns clears the rows a
                // second time before its background load starts.
                return _loadAsMetadataColumnsCommand ?? (_loadAsMetadataColumnsCommand = new RelayCommand(obj =>
                {
                    IsRefreshEnabled = false;
                    SharePointOnlineItemsViewModel._isDirty = true;
                    MappingFileColumns.Clear();
                    CheckAvailabiltyMetadataFileColumns(false, false);
                }));
            }
        }

        public ICommand ProjectConfigurationCommand
        {
            get
            {
                return _projectConfigurationCommand ?? (_projectConfigurationCommand = new RelayCommand(OnProjectConfiguration));
            }
        }

        public ICommand DeleteItemCommand
        {
            get
            {
                // Same as RemoveColumn for existing rows. For the trailing blank row it does
                // nothing beyond setting the dirty flag, and it never commits that row.
                return _deleteItemCommand ?? (_deleteItemCommand = new RelayCommand(obj =>
                {
                    if (obj == null)
                    {
                        return;
                    }
                    var column = obj as ColumnMappingModel;
                    SharePointOnlineItemsViewModel._isDirty = true;
                    if (!column.IsNewValue)
                    {
                        DeleteItem(column);
                    }
                }));
            }
        }

        public ICommand ESCItemCommand
        {
            get
            {
                // Collapses the row's expander and moves the selection to the next row. Unlike the
                // Enter command it does not set the dirty flag.
                return _escItemCommand ?? (_escItemCommand = new RelayCommand(obj =>
                {
                    if (obj == null)
                    {
                        return;
                    }
                    var column = obj as ColumnMappingModel;
                    column.IsExpanderExpanded = false;
                    SelectNextItem(column);
                }));
            }
        }

        public ICommand EnterKeyCommand
        {
            get
            {
                // For the trailing blank row, Enter commits it (with validation) and a new blank
                // row follows. For any other row it only collapses the expander and moves the
                // selection down.
                return _enterKeyCommand ?? (_enterKeyCommand = new RelayCommand(obj =>
                {
                    if (obj == null)
                    {
                        return;
                    }
                    var column = obj as ColumnMappingModel;
                    column.IsExpanderExpanded = false;
                    SharePointOnlineItemsViewModel._isDirty = true;
                    if (column.IsNewValue)
                    {
                        CommitNewRow();
                        return;
                    }
                    SelectNextItem(column);
                }));
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Queues the action on the application's dispatcher with BeginInvoke and returns the
        /// DispatcherOperation task, which completes after the action has run. Awaiting this from a
        /// pool thread keeps UI changes in the order they were issued. Called on the UI thread, it
        /// queues the action instead of running it inline.
        /// </summary>
        private static Task InvokeOnDispatcherAsync(Action action)
        {
            return Application.Current.Dispatcher.BeginInvoke(action).Task;
        }

        /// <summary>
        /// Starts the template load on a pool thread and returns at once. Errors are handled by the
        /// catch inside LoadColumnMappingFilesValuesAsync.
        /// </summary>
        private void LoadColumnMappingFile(string filePath)
        {
            Task.Run(async () => await LoadColumnMappingFilesValuesAsync(filePath));
        }

        /// <summary>
        /// Appends one row per configured default column. Each row gets its own freshly built
        /// default-metadata list and file-property list, because both builders are called once per
        /// row. Exceptions stop the loop, so the columns already added stay, and the error is
        /// logged.
        /// </summary>
        private async Task LoadDefaultColumnsAsync()
        {
            try
            {
                var settings = new ColumnMappingSettings();
                int index = 0;
                // Without default settings no rows are added. The callers still go on to add the
                // blank row.
                if (settings.DefaultColumnSettings == null)
                {
                    return;
                }

                foreach (string column in settings.DefaultColumnSettings.DefaultColumns)
                {
                    var defaultColumn = new ColumnMappingModel
                    {
                        SharePointColumn = column,
                        SourceColumn = column,
                        Source = StringTable.DefaultColumnValueType(),
                        TypeOfValue = StringTable.DefaultColumnValueType(),
                        TargetColumn = column,
                        RowIndex = MappingFileColumns.Count,
                        DefaultValue = string.Empty,
                        AlternateValue = StringTable.DefaultColumnValueType()
                    };
                    // Both builders return new collections, so default rows do not share child
                    // lists with each other.
                    defaultColumn.DefaultColumns = await AddDefaultMetadataColumns();
                    defaultColumn.FilePropertyColumns = await AddDefaultFileProperties();

                    // When a metadata file has been mounted, its matching columns are appended to
                    // the file-property list, so a single list offers both kinds of source.
                    if (MetadataTableColumns != null)
                    {
                        var metadataColumns = await LoadMetadataTableColumnsAsync();
                        foreach (var metadata in metadataColumns)
                        {
                            await InvokeOnDispatcherAsync(() => defaultColumn.FilePropertyColumns.Add(metadata));
                        }
                    }

                    // The zero-based position in the default list, as text. For example, the third
                    // default column gets "2". RowIndex, by contrast, is the row count at the time
                    // the model was built.
                    defaultColumn.SelectedItemValue = index.ToString();
                    index++;
                    await InvokeOnDispatcherAsync(() =>
                    {
                        // The Contains check and the Add run together on the dispatcher, so no
                        // other dispatched add can slip in between them.
                        if (!MappingFileColumns.Contains(defaultColumn))
                        {
                            MappingFileColumns.Add(defaultColumn);
                        }
                    });
                }
            }
            catch (Exception ex)
            {
                // Errors are logged under Guid.Empty with the module log name. The method does not
                // rethrow.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringTable.ModuleLogName(), StringTable.LoadDefaultColumnsLogName(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Returns immediately. On a pool thread it mounts the metadata file, publishes its content
        /// as MetadataTableColumns, optionally loads a mapping template, and finally refreshes the
        /// blank row. _projectSettings and its MetadataFile must be set, and columnMappingFilePath
        /// must not be null, because it is trimmed.
        /// </summary>
        public void GetMetadataFileColumns(string columnMappingFilePath, string metadataFilePath)
        {
            Task.Run(async () =>
            {
                var metadataFile = new MetadataFile(metadataFilePath);
                // A missing sheet name becomes an empty string on the MetadataFile instance.
                if (_projectSettings.MetadataFile.SheetName != null)
                {
                    metadataFile.SheetName = _projectSettings.MetadataFile.SheetName;
                }
                else
                {
                    metadataFile.SheetName = string.Empty;
                }

                // WhenAll over a single mount task yields a one-element array holding its result.
                // ConfigureAwait(false) keeps the rest of the work on the pool, so UI changes
                // after this point go through the dispatcher.
                bool[] mounted = await Task.WhenAll(new Task<bool>[] { metadataFile.MountAsync(_projectSettings.MetadataFile.SheetName) }).ConfigureAwait(false);
                if (mounted != null)
                {
                    MetadataTableColumns = metadataFile.Content;
                }

                // A blank or whitespace-only path skips template loading. The blank row is still
                // reset below.
                if (columnMappingFilePath.Trim() != string.Empty)
                {
                    await LoadColumnMappingFilesValuesAsync(columnMappingFilePath);
                }

                // For a non-default template, LoadColumnMappingFilesValuesAsync has already reset
                // the blank row. Because ResetNewRowAsync removes the first flagged row before
                // adding one, running it again still leaves a single blank row.
                await ResetNewRowAsync();
            });
        }

        /// <summary>
        /// Appends rows from the named template through MappingSettings.CreateInstance and does not
        /// clear existing rows; callers clear first. It adds fourteen fixed system rows (file and
        /// folder name, dates, users and content types, check-in comments, and discussion-board
        /// last-updated date), then one row per mapped column. Then, unless the template is the
        /// default one, it resets the blank row, and finally it checks for duplicate targets. If
        /// ColumnMapping is null, no rows are added, but the blank-row and duplicate steps still
        /// run.
        /// </summary>
        public async Task LoadColumnMappingFilesValuesAsync(string templatename)
        {
            try
            {
                bool isDefaultTemplate = false;
                // The template name is compared with the default template name invariantly and
                // ignoring case. For the default template, every system row's value type is forced
                // to the default type.
                if (string.Equals(StringTable.DefaultTemplateName(), templatename, StringComparison.InvariantCultureIgnoreCase))
                {
                    isDefaultTemplate = true;
                }

                MappingSettings mappingSettings = MappingSettings.CreateInstance(templatename, false);
                if (mappingSettings.ColumnMapping != null)
                {
                    var metadata = mappingSettings.MetadataSettings;
                    // valueType chains through the GetValueType calls. An option value outside the
                    // four handled members keeps the previous row's type. For example, if
                    // FileNameOption is UseSpecified and the next option has some other value,
                    // both rows get the specific-value type. The chain starts at the metadata-file
                    // type.
                    string valueType = StringTable.MetadataFileValueType();

                    valueType = GetValueType(metadata.FileNameOption, valueType);
                    // Argument order: the configured source name, the default-template flag, the
                    // resolved type, the fixed system target column, and the alternate value,
                    // which becomes DefaultValue.
                    await AddMappedColumnAsync(metadata.FileName, isDefaultTemplate, valueType, StringTable.FileNameColumn(), metadata.AlternateFileName);

                    valueType = GetValueType(metadata.FileCreatedDateOptions, valueType);
                    await AddMappedColumnAsync(metadata.FileCreatedDate, isDefaultTemplate, valueType, StringTable.FileCreatedDateColumn(), metadata.AlternateFileCreatedDate);

                    valueType = GetValueType(metadata.FileModifiedDateOptions, valueType);
                    await AddMappedColumnAsync(metadata.FileModifiedDate, isDefaultTemplate, valueType, StringTable.FileModifiedDateColumn(), metadata.AlternateFileModifiedDate);

                    valueType = GetValueType(metadata.FileCreatedByOptions, valueType);
                    await AddMappedColumnAsync(metadata.FileCreatedBy, isDefaultTemplate, valueType, StringTable.FileCreatedByColumn(), metadata.AlternateFileCreatedBy);

                    valueType = GetValueType(metadata.FileModifiedByOptions, valueType);
                    await AddMappedColumnAsync(metadata.FileModifiedBy, isDefaultTemplate, valueType, StringTable.FileModifiedByColumn(), metadata.AlternateFileModifiedBy);

                    valueType = GetValueType(metadata.FileContentTypeOption, valueType);
                    await AddMappedColumnAsync(metadata.FileContentType, isDefaultTemplate, valueType, StringTable.FileContentTypeColumn(), metadata.AlternateFileContentType);

                    valueType = GetValueType(metadata.CheckInCommentOption, valueType);
                    await AddMappedColumnAsync(metadata.CheckInComments, isDefaultTemplate, valueType, StringTable.CheckInCommentsColumn(), metadata.AlternateCheckInComments);

                    valueType = GetValueType(metadata.FolderNameOption, valueType);
                    await AddMappedColumnAsync(metadata.FolderName, isDefaultTemplate, valueType, StringTable.FolderNameColumn(), metadata.AlternateFolderName);

                    valueType = GetValueType(metadata.FolderCreatedDateOptions, valueType);
                    await AddMappedColumnAsync(metadata.FolderCreatedDate, isDefaultTemplate, valueType, StringTable.FolderCreatedDateColumn(), metadata.AlternateFolderCreatedDate);

                    valueType = GetValueType(metadata.FolderModifiedDateOptions, valueType);
                    await AddMappedColumnAsync(metadata.FolderModifiedDate, isDefaultTemplate, valueType, StringTable.FolderModifiedDateColumn(), metadata.AlternateFolderModifiedDate);

                    valueType = GetValueType(metadata.FolderCreatedByOptions, valueType);
                    await AddMappedColumnAsync(metadata.FolderCreatedBy, isDefaultTemplate, valueType, StringTable.FolderCreatedByColumn(), metadata.AlternateFolderCreatedBy);

                    valueType = GetValueType(metadata.FolderModifiedByOptions, valueType);
                    await AddMappedColumnAsync(metadata.FolderModifiedBy, isDefaultTemplate, valueType, StringTable.FolderModifiedByColumn(), metadata.AlternateFolderModifiedBy);

                    valueType = GetValueType(metadata.FolderContentTypeOption, valueType);
                    await AddMappedColumnAsync(metadata.FolderContentType, isDefaultTemplate, valueType, StringTable.FolderContentTypeColumn(), metadata.AlternateFolderContentType);

                    valueType = GetValueType(metadata.DiscussionBoardLastUpdatedDateOptions, valueType);
                    await AddMappedColumnAsync(metadata.DiscussionBoardLastUpdatedDate, isDefaultTemplate, valueType, StringTable.DiscussionBoardLastUpdatedDateColumn(), metadata.AlternateDiscussionBoardLastUpdatedDate);

                    // For mapped columns, SharePointColumn, SourceColumn and Source all come from
                    // the entry's Source. These rows get file properties but no metadata-file
                    // choices. A failure on one entry is swallowed, so only that row is skipped.
                    foreach (MappingColumns mappingColumn in mappingSettings.ColumnMapping.Columns)
                    {
                        try
                        {
                            var column = new ColumnMappingModel
                            {
                                SharePointColumn = mappingColumn.Source,
                                SourceColumn = mappingColumn.Source,
                                Source = mappingColumn.Source,
                                TypeOfValue = mappingColumn.type,
                                TargetColumn = mappingColumn.Destination,
                                RowIndex = MappingFileColumns.Count,
                                DefaultValue = mappingColumn.DefaultValue
                            };
                            column.FilePropertyColumns = await AddDefaultFileProperties();
                            // The previous add has already been awaited, so RowIndex follows the
                            // position in the list. Starting from an empty list, the first mapped
                            // column after the fourteen system rows gets RowIndex 14.
                            await InvokeOnDispatcherAsync(() => MappingFileColumns.Add(column));
                        }
                        catch (Exception)
                        {
                        }
                    }
                }

                if (!isDefaultTemplate)
                {
                    // Awaited, so CheckDuplicates below runs after the blank row is
                    // replaced.
                    await ResetNewRowAsync();
                }
                // Shows the duplicate-target message when needed. The boolean result is not used
                // here.
                CheckDuplicates();
            }
            catch (Exception ex)
            {
                // Logs through ErrorLog rather than LogService, which the other methods here use.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ClassLogName(), StringTable.LoadColumnMappingLogName(), ex.Message);
            }
        }

        /// <summary>
        /// Builds one system row off the UI thread with its own file-property list, then adds it
        /// through the dispatcher. Because callers await this, rows are added one at a time in call
        /// order.
        /// </summary>
        private async Task AddMappedColumnAsync(string sourceColumn, bool isDefaultTemplate, string valueType, string targetColumn, string defaultValue)
        {
            var column = new ColumnMappingModel
            {
                SourceColumn = sourceColumn,
                TypeOfValue = isDefaultTemplate ? StringTable.DefaultColumnValueType() : valueType,
                TargetColumn = targetColumn,
                RowIndex = MappingFileColumns.Count,
                DefaultValue = defaultValue
            };
            column.FilePropertyColumns = await AddDefaultFileProperties();
            await InvokeOnDispatcherAsync(() => MappingFileColumns.Add(column));
        }

        /// <summary>
        /// Each GetValueType overload maps one option enum to the value-type strings. None gives
        /// destination default, MetadataFile gives metadata file, UseSpecified gives specific
        /// value, and Usefunction gives function. Any other value returns current unchanged.
        /// </summary>
        private static string GetValueType(MetadataNameOptions option, string current)
        {
            switch (option)
            {
                case MetadataNameOptions.MetadataFile:
                    return StringTable.MetadataFileValueType();
                case MetadataNameOptions.UseSpecified:
                    return StringTable.SpecificValueType();
                case MetadataNameOptions.Usefunction:
                    return StringTable.FunctionValueType();
                case MetadataNameOptions.None:
                    return StringTable.DestinationDefaultValueType();
                default:
                    return current;
            }
        }

        private static string GetValueType(MetadataSystemDateUpdateOptions option, string current)
        {
            switch (option)
            {
                case MetadataSystemDateUpdateOptions.None:
                    return StringTable.DestinationDefaultValueType();
                case MetadataSystemDateUpdateOptions.MetadataFile:
                    return StringTable.MetadataFileValueType();
                case MetadataSystemDateUpdateOptions.Usefunction:
                    return StringTable.FunctionValueType();
                case MetadataSystemDateUpdateOptions.UseSpecified:
                    return StringTable.SpecificValueType();
                default:
                    return current;
            }
        }

        private static string GetValueType(MetadataSystemUserUpdateOptions option, string current)
        {
            switch (option)
            {
                case MetadataSystemUserUpdateOptions.None:
                    return StringTable.DestinationDefaultValueType();
                case MetadataSystemUserUpdateOptions.UseSpecified:
                    return StringTable.SpecificValueType();
                case MetadataSystemUserUpdateOptions.Usefunction:
                    return StringTable.FunctionValueType();
                case MetadataSystemUserUpdateOptions.MetadataFile:
                    return StringTable.MetadataFileValueType();
                default:
                    return current;
            }
        }

        private static string GetValueType(MetadataContentTypeOptions option, string current)
        {
            switch (option)
            {
                case MetadataContentTypeOptions.None:
                    return StringTable.DestinationDefaultValueType();
                case MetadataContentTypeOptions.UseSpecified:
                    return StringTable.SpecificValueType();
                case MetadataContentTypeOptions.MetadataFile:
                    return StringTable.MetadataFileValueType();
                case MetadataContentTypeOptions.Usefunction:
                    return StringTable.FunctionValueType();
                default:
                    return current;
            }
        }

        private static string GetValueType(MetadataCheckInCommentOptions option, string current)
        {
            switch (option)
            {
                case MetadataCheckInCommentOptions.None:
                    return StringTable.DestinationDefaultValueType();
                case MetadataCheckInCommentOptions.Usefunction:
                    return StringTable.FunctionValueType();
                case MetadataCheckInCommentOptions.MetadataFile:
                    return StringTable.MetadataFileValueType();
                case MetadataCheckInCommentOptions.UseSpecified:
                    return StringTable.SpecificValueType();
                default:
                    return current;
            }
        }

        /// <summary>
        /// Returns false and shows a validation message when two visible rows share a TargetColumn.
        /// For example, visible targets "Title", "Author", "Title" give 2 distinct against 3
        /// visible. Soft-deleted rows are hidden and ignored. Distinct uses ordinal, case-sensitive
        /// comparison, so "Title" and "title" do not clash. Exceptions are logged and the result is
        /// true.
        /// </summary>
        public bool CheckDuplicates()
        {
            try
            {
                int distinctTargetCount = MappingFileColumns.Where(x => x.IsVisible.Equals(true)).Select(x => x.TargetColumn).Distinct().Count();
                int visibleCount = MappingFileColumns.Where(x => x.IsVisible.Equals(true)).Count();
                if (distinctTargetCount != visibleCount)
                {
                    SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(StringTable.DuplicateTargetColumnMessage());
                    return false;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringTable.ModuleLogName(), StringTable.CheckDuplicatesLogName(), new string[] { ex.Message });
            }
            return true;
        }

        /// <summary>
        /// Rebuilds one choice list (file properties, then metadata-file columns) and assigns that
        /// same collection instance to every row. After this runs, all rows share one list, so a
        /// change made through any row is seen by all. Errors are logged. The returned task lets
        /// callers await completion.
        /// </summary>
        public Task RefreshChildren()
        {
            return Task.Run(async () =>
            {
                try
                {
                    var refreshedColumn = new ColumnMappingModel();
                    refreshedColumn.DefaultColumns = await AddDefaultMetadataColumns();
                    var metadataColumns = await LoadMetadataTableColumnsAsync();
                    refreshedColumn.FilePropertyColumns = await AddDefaultFileProperties();

                    foreach (var metadataColumn in metadataColumns)
                    {
                        // These adds are not dispatched; the list is not yet attached to any row
                        // while it is being filled.
                        refreshedColumn.FilePropertyColumns.Add(metadataColumn);
                    }

                    foreach (var item in MappingFileColumns)
                    {
                        item.FilePropertyColumns = new ObservableCollection<ColumnMappingModel>();
                        item.FilePropertyColumns = refreshedColumn.FilePropertyColumns;
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, StringTable.ClassLogName(), StringTable.RefreshChildrenLogName(), new string[] { ex.Message });
                }
            });
        }

        /// <summary>
        /// Clears the rows unless called from navigation, then reloads on a pool thread and returns
        /// at once. When isFromFile is true and the project's saved mapping file exists under the
        /// projects folder, it loads that template. Otherwise it appends default columns, adds the
        /// blank row and checks duplicates. With isFromNavigation true, rows loaded here are
        /// appended to the existing ones.
        /// </summary>
        public void CheckAvailabiltyMetadataFileColumns(bool isFromFile, bool isFromNavigation)
        {
            if (!isFromNavigation)
            {
                // The clear runs on the caller's thread, before the background load starts.
                MappingFileColumns.Clear();
            }

            Task.Run(async () =>
            {
                if (isFromFile && File.Exists(Path.Combine(Product.ProjectsFolderPath, _projectSettings.Name, ProjectSettings.COLUMN_MAPPING_FILE_NAME)))
                {
                    await LoadColumnMappingFilesValuesAsync(ProjectSettings.COLUMN_MAPPING_FILE_NAME);
                    // The template load has already reset the blank row and checked duplicates, so
                    // this branch only re-enables refresh.
                    IsRefreshEnabled = true;
                    return;
                }

                await LoadDefaultColumnsAsync();
                await ResetNewRowAsync();
                CheckDuplicates();
                IsRefreshEnabled = true;
            });
        }

        /// <summary>
        /// Removes the first row flagged IsNewValue, from both the mapping rows and
        /// MetadataFileTableColumns, then queues AddNewRow on the dispatcher. The search runs on
        /// the calling thread. When no flagged row exists, removing null leaves the collection
        /// unchanged.
        /// </summary>
        private async Task ResetNewRowAsync()
        {
            ColumnMappingModel isNew = MappingFileColumns.Where(x => x.IsNewValue).FirstOrDefault();
            await InvokeOnDispatcherAsync(() => MappingFileColumns.Remove(isNew));

            if (MetadataFileTableColumns != null)
            {
                ColumnMappingModel isNewMetadataFileTableColumns = MetadataFileTableColumns.Where(x => x.IsNewValue).FirstOrDefault();
                if (isNewMetadataFileTableColumns != null)
                {
                    await InvokeOnDispatcherAsync(() => MetadataFileTableColumns.Remove(isNewMetadataFileTableColumns));
                }
            }

            await InvokeOnDispatcherAsync(AddNewRow);
        }

        /// <summary>
        /// Returns a new list: the regular file properties, then the run-time file properties. Each
        /// add is awaited on the dispatcher, so the list is complete when returned. The index
        /// counter spans both loops, so only entry zero of the combined list gets a visible
        /// category header.
        /// </summary>
        public async Task<ObservableCollection<ColumnMappingModel>> AddDefaultFileProperties()
        {
            var columnCollection = new ObservableCollection<ColumnMappingModel>();
            await Task.Run(async () =>
            {
                var fileProperties = new MetadataFileProperties();
                int index = 0;
                foreach (string property in fileProperties.FileProperties)
                {
                    var filePropertyColumn = new ColumnMappingModel();
                    filePropertyColumn.SharePointColumn = property;
                    filePropertyColumn.SourceColumn = property;
                    filePropertyColumn.Source = StringTable.FilePropertiesSource();
                    filePropertyColumn.TypeOfValue = StringTable.FilePropertiesSource();
                    filePropertyColumn.TargetColumn = property;
                    filePropertyColumn.Category = StringTable.FilePropertiesCategory();
                    // This second assignment overrides the one above, so TypeOfValue ends as the
                    // category text, not the source text.
                    filePropertyColumn.TypeOfValue = StringTable.FilePropertiesCategory();
                    if (index == 0)
                    {
                        filePropertyColumn.CategoryVisible = Visibility.Visible;
                    }
                    index++;
                    await InvokeOnDispatcherAsync(() => columnCollection.Add(filePropertyColumn));
                }

                string runTimeCategory = StringTable.RunTimeFilePropertiesCategory();
                foreach (string property in fileProperties.RunTimeFileProperties)
                {
                    var filePropertyColumn = new ColumnMappingModel();
                    filePropertyColumn.SharePointColumn = property;
                    filePropertyColumn.SourceColumn = property;
                    filePropertyColumn.Source = runTimeCategory;
                    // Source, TypeOfValue and Category all hold the run-time category text for
                    // these entries.
                    filePropertyColumn.TypeOfValue = runTimeCategory;
                    filePropertyColumn.TargetColumn = property;
                    filePropertyColumn.Category = runTimeCategory;
                    filePropertyColumn.TypeOfValue = runTimeCategory;
                    if (index == 0)
                    {
                        filePropertyColumn.CategoryVisible = Visibility.Visible;
                    }
                    index++;
                    await InvokeOnDispatcherAsync(() => columnCollection.Add(filePropertyColumn));
                }
            });
            return columnCollection;
        }

        /// <summary>
        /// Returns one entry per configured default column, with a visible category header only on
        /// the first. Unlike LoadDefaultColumnsAsync, it does not check DefaultColumnSettings for
        /// null; a null there throws outside the per-item try and reaches the awaiting caller.
        /// RowIndex reads the current row count from the pool thread.
        /// </summary>
        public async Task<ObservableCollection<ColumnMappingModel>> AddDefaultMetadataColumns()
        {
            var columnCollection = new ObservableCollection<ColumnMappingModel>();
            int index = 0;
            await Task.Run(async () =>
            {
                var settings = new ColumnMappingSettings();
                foreach (string column in settings.DefaultColumnSettings.DefaultColumns)
                {
                    try
                    {
                        var defaultColumn = new ColumnMappingModel
                        {
                            SharePointColumn = column,
                            SourceColumn = column,
                            Source = StringTable.DefaultColumnValueType(),
                            TypeOfValue = StringTable.DefaultColumnValueType(),
                            TargetColumn = column,
                            RowIndex = MappingFileColumns.Count,
                            DefaultValue = string.Empty,
                            AlternateValue = StringTable.DefaultColumnValueType()
                        };
                        if (index == 0)
                        {
                            defaultColumn.CategoryVisible = Visibility.Visible;
                        }
                        index++;
                        await InvokeOnDispatcherAsync(() => columnCollection.Add(defaultColumn));
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, StringTable.ModuleLogName(), StringTable.AddDefaultMetadataColumnsLogName(), new string[] { ex.Message });
                    }
                }
            });
            return columnCollection;
        }

        /// <summary>
        /// Returns one entry per metadata DataTable column that is not the excluded name and has a
        /// visible match in MetadataFileTableColumns. The result is empty when no table is mounted
        /// or nothing matches. A failing column, for example one whose match has a null
        /// SourceColumn, is logged and skipped.
        /// </summary>
        private async Task<ObservableCollection<ColumnMappingModel>> LoadMetadataTableColumnsAsync()
        {
            var columnCollection = new ObservableCollection<ColumnMappingModel>();
            await Task.Run(async () =>
            {
                if (MetadataTableColumns == null || MetadataTableColumns.Columns == null)
                {
                    return;
                }

                int index = 0;
                foreach (object columnName in MetadataTableColumns.Columns)
                {
                    try
                    {
                        // The match compares trimmed texts on both sides, so " Title " in the
                        // table matches "Title" in the filter list.
                        if (columnName.ToString() != StringTable.ExcludedMetadataColumnName()
                            && MetadataFileTableColumns
                                .Where(x => x.SourceColumn.Trim() == columnName.ToString().Trim() && x.IsVisible)
                                .Select(x => x.SourceColumn)
                                .FirstOrDefault() != null)
                        {
                            var columnMappingFiles = new ColumnMappingModel
                            {
                                SharePointColumn = columnName.ToString(),
                                Source = StringTable.MetadataFileSource(),
                                TypeOfValue = StringTable.MetadataFileSource(),
                                SourceColumn = columnName.ToString(),
                                TargetColumn = columnName.ToString(),
                                Category = StringTable.MetadataFileCategory(),
                                AlternateValue = StringTable.MetadataFileSource()
                            };
                            if (index == 0)
                            {
                                columnMappingFiles.CategoryVisible = Visibility.Visible;
                            }
                            index++;
                            await InvokeOnDispatcherAsync(() => columnCollection.Add(columnMappingFiles));
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, StringTable.ModuleLogName(), StringTable.LoadMetadataColumnsLogName(), new string[] { ex.Message });
                    }
                }
            });
            return columnCollection;
        }

        /// <summary>
        /// Treats the last row as the blank row. If its target is blank, it shows a message and
        /// leaves the row flagged as new. Otherwise it clears the flag and queues AppendNewRow on
        /// the dispatcher, so the next blank row appears after the command returns. With no rows at
        /// all, AppendNewRow finds no first row and adds nothing.
        /// </summary>
        private void CommitNewRow()
        {
            if (MappingFileColumns.Count > 0)
            {
                if (MappingFileColumns[MappingFileColumns.Count - 1].TargetColumn.Trim().Equals(string.Empty))
                {
                    SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(StringTable.EmptyTargetColumnMessage());
                    return;
                }
                MappingFileColumns[MappingFileColumns.Count - 1].IsNewValue = false;
            }

            Task.Run(async () => await InvokeOnDispatcherAsync(AppendNewRow));
        }

        /// <summary>
        /// Stores the clicked row for the marking and panel methods, exposes it as the selection,
        /// then refreshes the markers. A parameter that is not a ColumnMappingModel stores null.
        /// </summary>
        private void OnSelectedItem(object selectedItem)
        {
            _fileColumnMappingRow = selectedItem as ColumnMappingModel;
            SelectedColumnMappingItem = _fileColumnMappingRow;
            MarkSelectedColumn();
        }

        /// <summary>
        /// On a pool thread, marks which child entry the selected row currently uses. For a
        /// metadata-file row, the entry in MetadataColumns whose TargetColumn equals the row's
        /// SharePointColumn gets the marker and the others are cleared. For other rows the same is
        /// done in FilePropertyColumns. A null selection matches no row, so nothing changes.
        /// </summary>
        private void MarkSelectedColumn()
        {
            Task.Run(async () =>
            {
                ColumnMappingModel selectedRow = _fileColumnMappingRow;
                foreach (var item in MappingFileColumns)
                {
                    if (item != _fileColumnMappingRow)
                    {
                        continue;
                    }

                    // Child lists can be shared between rows (see AppendNewRow and
                    // RefreshChildren), so marking entries here also changes what other rows
                    // sharing the list show.
                    if (selectedRow.TypeOfValue.Equals(StringTable.MetadataFileSource()))
                    {
                        await InvokeOnDispatcherAsync(() => item.TabIndexValue = StringTable.SelectedItemMarker());
                        foreach (var metadataColumn in _fileColumnMappingRow.MetadataColumns)
                        {
                            if (item.SharePointColumn == metadataColumn.TargetColumn)
                            {
                                await InvokeOnDispatcherAsync(() => metadataColumn.SelectedItemValue = StringTable.SelectedItemMarker());
                            }
                            else
                            {
                                await InvokeOnDispatcherAsync(() => metadataColumn.SelectedItemValue = string.Empty);
                            }
                        }
                    }
                    else
                    {
                        await InvokeOnDispatcherAsync(() => item.TabIndexValue = StringTable.DefaultSelectedItemValue());
                        foreach (var fileProperty in _fileColumnMappingRow.FilePropertyColumns)
                        {
                            if (item.SharePointColumn == fileProperty.TargetColumn)
                            {
                                await InvokeOnDispatcherAsync(() => fileProperty.SelectedItemValue = StringTable.SelectedItemMarker());
                            }
                            else
                            {
                                await InvokeOnDispatcherAsync(() => fileProperty.SelectedItemValue = string.Empty);
                            }
                        }
                    }
                }
            });
        }

        /// <summary>
        /// Applies the picked child entry to the selected row. In the list matching the entry's
        /// type, the entry with the same SharePointColumn gets the marker. Every entry in the other
        /// list is cleared. Afterwards the row takes the entry's SourceColumn and Source, its
        /// expander closes, and it becomes the selected item. The parameter must be a
        /// ColumnMappingModel.
        /// </summary>
        private async void ChangeMetadataRow(object fileColumnMapping)
        {
            await Task.Run(async () =>
            {
                var columnMapping = fileColumnMapping as ColumnMappingModel;
                int index = 0;
                foreach (var row in MappingFileColumns)
                {
                    if (row == _fileColumnMappingRow)
                    {
                        if (columnMapping.TypeOfValue.Equals(StringTable.MetadataFileSource()))
                        {
                            int metadataIndex = 0;
                            foreach (var metadataColumn in row.MetadataColumns)
                            {
                                if (columnMapping.SharePointColumn == metadataColumn.SharePointColumn)
                                {
                                    // The lambdas capture index and metadataIndex, but each
                                    // dispatcher call is awaited before the counters change, so
                                    // every call sees the intended position.
                                    await InvokeOnDispatcherAsync(() => MappingFileColumns[index].MetadataColumns[metadataIndex].SelectedItemValue = StringTable.SelectedItemMarker());
                                }
                                else
                                {
                                    await InvokeOnDispatcherAsync(() => MappingFileColumns[index].MetadataColumns[metadataIndex].SelectedItemValue = string.Empty);
                                }
                                metadataIndex++;
                            }

                            int filePropertyIndex = 0;
                            foreach (var filePropertyColumn in row.FilePropertyColumns)
                            {
                                await InvokeOnDispatcherAsync(() => MappingFileColumns[index].FilePropertyColumns[filePropertyIndex].SelectedItemValue = string.Empty);
                                filePropertyIndex++;
                            }
                        }
                        else
                        {
                            int filePropertyIndex = 0;
                            foreach (var filePropertyColumn in row.FilePropertyColumns)
                            {
                                if (columnMapping.SharePointColumn == filePropertyColumn.SharePointColumn)
                                {
                                    await InvokeOnDispatcherAsync(() => MappingFileColumns[index].FilePropertyColumns[filePropertyIndex].SelectedItemValue = StringTable.SelectedItemMarker());
                                }
                                else
                                {
                                    await InvokeOnDispatcherAsync(() => MappingFileColumns[index].FilePropertyColumns[filePropertyIndex].SelectedItemValue = string.Empty);
                                }
                                filePropertyIndex++;
                            }

                            int metadataIndex = 0;
                            foreach (var metadataColumn in row.MetadataColumns)
                            {
                                await InvokeOnDispatcherAsync(() => MappingFileColumns[index].MetadataColumns[metadataIndex].SelectedItemValue = string.Empty);
                                metadataIndex++;
                            }
                        }
                    }
                    index++;
                }

                // A second pass over the rows. The copy is made on the dispatcher because these
                // row properties drive bound controls.
                foreach (var item in MappingFileColumns)
                {
                    if (item != _fileColumnMappingRow)
                    {
                        continue;
                    }
                    await InvokeOnDispatcherAsync(() =>
                    {
                        item.SourceColumn = columnMapping.SourceColumn;
                        item.Source = columnMapping.Source;
                        item.IsExpanderExpanded = false;
                        SelectedColumnMappingItem = item;
                    });
                }
            });
        }

        /// <summary>
        /// The parameter is the panel name. The trimmed text equal to the file-properties panel
        /// name opens that panel on the selected row; any other text opens the metadata-file panel.
        /// Only the chosen flag is set, and neither branch resets the other one.
        /// </summary>
        private async void ChangeColumnMappingPanel(object panel)
        {
            if ((panel as string).Trim().Equals(StringTable.FilePropertiesPanelName()))
            {
                await Task.Run(() => ShowFilePropertiesAsync());
            }
            else
            {
                await Task.Run(() => ShowMetadataFileAsync());
            }
        }

        protected void OnProjectConfiguration(object parameter)
        {
            ShowProjectConfiguration();
        }

        protected void ShowProjectConfiguration()
        {
            // Reads the main page on the calling thread, which must be the UI thread because it
            // touches Application.Current.MainWindow.
            var mainWindow = (Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage;
            Task.Run(async () => await InvokeOnDispatcherAsync(() =>
            {
                var projectConfiguration = new ProjectConfiguration();
                projectConfiguration.DataContext = null;
                // Reuses the main view model's existing threshold view model. If there is none, it
                // creates one and stores it there, so later navigations get the same instance.
                if (mainWindow._mainViewModel.ThresholdSettingsViewModel != null)
                {
                    projectConfiguration.DataContext = mainWindow._mainViewModel.ThresholdSettingsViewModel;
                }
                else
                {
                    projectConfiguration.DataContext = (mainWindow._mainViewModel.ThresholdSettingsViewModel = new ThresholdSettingsViewModel(mainWindow._mainViewModel._settings));
                }
                mainWindow.PageFrame.Navigate(projectConfiguration);
            }));
        }

        /// <summary>
        /// A soft delete: the matching row is flagged IsDeleted and hidden, but stays in the list,
        /// so positions and RowIndex values do not shift and CheckDuplicates ignores it. The
        /// single-row guard counts hidden rows too; with one visible row and one deleted row the
        /// count is 2, so the delete goes ahead.
        /// </summary>
        private void DeleteItem(ColumnMappingModel item)
        {
            if (MappingFileColumns.Count == 1)
            {
                return;
            }

            Task.Run(async () =>
            {
                try
                {
                    foreach (var value in MappingFileColumns)
                    {
                        await InvokeOnDispatcherAsync(() =>
                        {
                            if (value == item)
                            {
                                value.IsDeleted = true;
                                value.IsVisible = false;
                            }
                        });
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), StringTable.ClassLogName(), StringTable.DeleteItemLogName(), new string[] { ex.Message });
                }
            });
        }

        /// <summary>
        /// Selects the row after the given one. On the last row, index + 1 equals Count, so the
        /// indexer throws; the error is logged and the selection stays. A row not in the list gives
        /// IndexOf -1 and selects row 0. The next row may be a hidden, deleted row.
        /// </summary>
        private void SelectNextItem(ColumnMappingModel item)
        {
            try
            {
                int index = MappingFileColumns.IndexOf(item);
                SelectedColumnMappingItem = MappingFileColumns[index + 1];
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), StringTable.ClassLogName(), StringTable.SelectNextItemLogName(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Runs on the dispatcher and appends a blank row flagged IsNewValue. Its choice list comes
        /// from the first row whose Source is neither the default type nor blank; failing that,
        /// from the first row; failing that, it is built fresh from the file properties. Errors,
        /// such as a row with a null Source, are logged and no row is added.
        /// </summary>
        private void AddNewRow()
        {
            try
            {
                ColumnMappingModel sourceRow = MappingFileColumns
                    .Where(x => x.Source != StringTable.DefaultColumnValueType() && x.Source.Trim() != string.Empty)
                    .FirstOrDefault();

                var newRow = new ColumnMappingModel
                {
                    SharePointColumn = string.Empty,
                    TargetColumn = string.Empty,
                    SelectedItemValue = StringTable.DefaultSelectedItemValue(),
                    RowIndex = MappingFileColumns.Count,
                    IsNewValue = true,
                    AlternateValue = StringTable.NewRowAlternateValue(),
                    Source = StringTable.FilePropertiesSource(),
                    TypeOfValue = StringTable.FilePropertiesSource(),
                    Category = StringTable.FilePropertiesCategory()
                };

                if (sourceRow != null)
                {
                    // The new row shares the source row's FilePropertyColumns instance, so the
                    // metadata columns added next also show up in the source row's list, and each
                    // call adds them again.
                    newRow.FilePropertyColumns = sourceRow.FilePropertyColumns;
                    foreach (var metadataColumn in sourceRow.MetadataColumns)
                    {
                        newRow.FilePropertyColumns.Add(metadataColumn);
                    }
                }
                else if (MappingFileColumns.Count > 0)
                {
                    newRow.FilePropertyColumns = MappingFileColumns[0].FilePropertyColumns;
                    foreach (var metadataColumn in MappingFileColumns[0].MetadataColumns)
                    {
                        newRow.FilePropertyColumns.Add(metadataColumn);
                    }
                }
                else
                {
                    var fileProperties = new MetadataFileProperties();
                    // As in AddDefaultFileProperties, the counter spans both loops, so only the
                    // first entry overall gets a visible header.
                    int index = 0;
                    foreach (string property in fileProperties.FileProperties)
                    {
                        var filePropertyColumn = new ColumnMappingModel
                        {
                            SharePointColumn = property,
                            SourceColumn = property,
                            Source = StringTable.FilePropertiesSource(),
                            TypeOfValue = StringTable.FilePropertiesSource(),
                            TargetColumn = property,
                            Category = StringTable.FilePropertiesCategory()
                        };
                        if (index == 0)
                        {
                            filePropertyColumn.CategoryVisible = Visibility.Visible;
                        }
                        index++;
                        newRow.FilePropertyColumns.Add(filePropertyColumn);
                    }

                    string runTimeCategory = StringTable.RunTimeFilePropertiesCategory();
                    foreach (string property in fileProperties.RunTimeFileProperties)
                    {
                        var filePropertyColumn = new ColumnMappingModel();
                        filePropertyColumn.SharePointColumn = property;
                        filePropertyColumn.SourceColumn = property;
                        filePropertyColumn.Source = runTimeCategory;
                        filePropertyColumn.TypeOfValue = runTimeCategory;
                        filePropertyColumn.TargetColumn = property;
                        filePropertyColumn.Category = runTimeCategory;
                        filePropertyColumn.TypeOfValue = runTimeCategory;
                        if (index == 0)
                        {
                            filePropertyColumn.CategoryVisible = Visibility.Visible;
                        }
                        index++;
                        newRow.FilePropertyColumns.Add(filePropertyColumn);
                    }
                }

                if (!MappingFileColumns.Contains(newRow))
                {
                    MappingFileColumns.Add(newRow);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringTable.ModuleLogName(), StringTable.AddNewRowLogName(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Must run on the dispatcher. With no rows it does nothing. Otherwise it appends a blank
        /// row that shares the first row's FilePropertyColumns and MetadataColumns instances, sets
        /// no AlternateValue, and selects that row.
        /// </summary>
        private void AppendNewRow()
        {
            ColumnMappingModel firstRow = MappingFileColumns.FirstOrDefault();
            if (firstRow == null)
            {
                return;
            }

            var newRow = new ColumnMappingModel
            {
                SharePointColumn = string.Empty,
                TargetColumn = string.Empty,
                FilePropertyColumns = firstRow.FilePropertyColumns,
                MetadataColumns = firstRow.MetadataColumns,
                SelectedItemValue = StringTable.DefaultSelectedItemValue(),
                RowIndex = MappingFileColumns.Count,
                IsNewValue = true,
                Source = StringTable.FilePropertiesSource(),
                TypeOfValue = StringTable.FilePropertiesSource(),
                Category = StringTable.FilePropertiesCategory()
            };
            MappingFileColumns.Add(newRow);
            SelectedColumnMappingItem = MappingFileColumns[MappingFileColumns.Count - 1];
        }

        /// <summary>
        /// Runs on a pool thread from ChangeColumnMappingPanel and opens the file-properties panel
        /// on the selected row, matched by reference.
        /// </summary>
        private async Task ShowFilePropertiesAsync()
        {
            foreach (var item in MappingFileColumns)
            {
                if (item != _fileColumnMappingRow)
                {
                    continue;
                }
                await InvokeOnDispatcherAsync(() => item.IsFileProperty = StringTable.ActivePanelState());
            }
        }

        /// <summary>
        /// Same as ShowFilePropertiesAsync, but sets the metadata-file panel flag on the selected
        /// row.
        /// </summary>
        private async Task ShowMetadataFileAsync()
        {
            foreach (var item in MappingFileColumns)
            {
                if (item != _fileColumnMappingRow)
                {
                    continue;
                }
                await InvokeOnDispatcherAsync(() => item.IsMetadataFile = StringTable.ActivePanelState());
            }
        }

        #endregion
    }
}
