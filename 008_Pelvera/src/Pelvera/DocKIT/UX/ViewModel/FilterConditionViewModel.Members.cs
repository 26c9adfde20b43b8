using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The filter screen's state: the job settings it reads its saved filters from, the file and
    /// folder filter rows it shows, and the row picked last.
    /// </summary>
    public partial class FilterConditionViewModel : ViewModelBase
    {
        private const string CLASS_NAME = "FilterConditionViewModel";
        private const string errorCode = "FilterCondition";
        private readonly FilterErrorModel errorModel = new FilterErrorModel();

        public ProjectSettings _projectSettings;
        bool isFromFile;
        FilterConditionModel _fileColumnMappingRow;
        ObservableCollection<FilterConditionModel> _mappingFileColumns = new ObservableCollection<FilterConditionModel>();
        ObservableCollection<FilterConditionModel> _filterFolderColumns = new ObservableCollection<FilterConditionModel>();
        ObservableCollection<FilterConditionModel> _filterOperators = new ObservableCollection<FilterConditionModel>();
        bool _isRefreshEnabled;
        ComboBox _fileColumnSeleted;

        public FilterConditionViewModel(ProjectSettings projectSettings)
        {
            _projectSettings = projectSettings;
            isFromFile = projectSettings != null;
        }

        /// <summary>File filter rows, one per saved file filter.</summary>
        public ObservableCollection<FilterConditionModel> MappingFileColumns
        {
            get { return _mappingFileColumns; }
            set
            {
                _mappingFileColumns = value;
                OnPropertyChanged(nameof(MappingFileColumns));
            }
        }

        /// <summary>Folder filter rows, one per saved folder filter.</summary>
        public ObservableCollection<FilterConditionModel> FilterFolderColumns
        {
            get { return _filterFolderColumns; }
            set
            {
                _filterFolderColumns = value;
                OnPropertyChanged(nameof(FilterFolderColumns));
            }
        }

        /// <summary>The metadata file's columns offered as filter properties; none until a metadata file is read.</summary>
        public ObservableCollection<FilterConditionModel> MetadataFileTableColumns { get; set; }

        /// <summary>The metadata file's table; null until a metadata file is read.</summary>
        public DataTable MetadataTableColumns { get; set; }

        public ObservableCollection<FilterConditionModel> FilterOperators
        {
            get { return _filterOperators; }
            set
            {
                _filterOperators = value;
                OnPropertyChanged(nameof(FilterOperators));
            }
        }

        /// <summary>The row whose column or operator the user picked last.</summary>
        public FilterConditionModel SelectedColumnMappingItem
        {
            get { return _fileColumnMappingRow; }
            set
            {
                _fileColumnMappingRow = value;
                OnPropertyChanged(nameof(SelectedColumnMappingItem));
            }
        }

        public bool IsRefreshEnabled
        {
            get { return _isRefreshEnabled; }
            set
            {
                _isRefreshEnabled = value;
                OnPropertyChanged(nameof(IsRefreshEnabled));
            }
        }

        public ComboBox fileColumnSeleted
        {
            get { return _fileColumnSeleted ?? (_fileColumnSeleted = new ComboBox()); }
            set { _fileColumnSeleted = value; }
        }

        /// <summary>
        /// Drops every row and loads the saved file and folder filters again.
        /// </summary>
        public async Task RefreshFiltersAsync()
        {
            await ResetRowsOnDispatcher();
            await ReloadFilters();
        }

        private void ResetRows()
        {
            MappingFileColumns.Clear();
            FilterFolderColumns.Clear();
        }

        /// <summary>Numbers the rows again after one was removed, so RowIndex matches each row's place.</summary>
        private void RefreshRows()
        {
            for (int i = 0; i < MappingFileColumns.Count; i++) MappingFileColumns[i].RowIndex = i;
            for (int i = 0; i < FilterFolderColumns.Count; i++) FilterFolderColumns[i].RowIndex = i;
        }

        private void OnFilterFileColumnRemoved()
        {
            RefreshRows();
            OnPropertyChanged(nameof(MappingFileColumns));
        }

        private void OnFilterFolderColumnRemoved()
        {
            RefreshRows();
            OnPropertyChanged(nameof(FilterFolderColumns));
        }

        /// <summary>
        /// No metadata columns but the metadata file's are known to this program, and those rows
        /// were added before this runs.
        /// </summary>
        private Task MigrateTikaMetadataColumns()
        {
            return Task.FromResult(0);
        }

        /// <summary>
        /// Returns false and shows a message when two visible file filter rows, or two folder
        /// filter rows, test the same property with the same operator and value.
        /// </summary>
        public bool CheckDuplicates()
        {
            try
            {
                if (HasDuplicateRows(MappingFileColumns) || HasDuplicateRows(FilterFolderColumns))
                {
                    SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(Constants.DuplicateFilterConditionMessage);
                    return false;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CLASS_NAME, nameof(CheckDuplicates), new[] { ex.Message });
            }
            return true;
        }

        private static bool HasDuplicateRows(ObservableCollection<FilterConditionModel> rows)
        {
            var visible = rows.Where(x => x.IsVisible).ToList();
            return visible.Select(x => (x.SourceColumn ?? string.Empty).Trim().ToLowerInvariant() + "\n" + x.OperatorValue + "\n" + x.TargetColumn)
                       .Distinct().Count() != visible.Count;
        }

        /// <summary>Names the method a logged error came from.</summary>
        private sealed class FilterErrorModel
        {
            public string GetActualMethodNew([CallerMemberName] string method = "")
            {
                return CLASS_NAME + "." + method;
            }
        }
    }
}
