using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Input;
using System.Windows.Media;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.BatchMode.Model;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The metadata file the screen shows: the file, its sheets (a workbook's; a CSV file has
    /// none and is its own table) and the columns of the chosen sheet, each of which the user
    /// keeps for mapping or not.
    /// </summary>
    public partial class MetadataListViewModel
    {
        private ImageSource _metadataFileIcon;
        private string _metadataFileName, _metadataFilePath;
        private BatchModeModel _selectedSheetName;
        private bool _columnMappingIsChecked;
        private ICommand _metadataDoubleClickCommand;

        public ObservableCollection<SPListViewMetadataItem> SPMetadataCollection { get; } = new ObservableCollection<SPListViewMetadataItem>();
        public ObservableCollection<BatchModeModel> MetadataSheets { get; } = new ObservableCollection<BatchModeModel>();
        public ObservableCollection<ColumnMappingModel> MetadataFileTableColumns { get; } = new ObservableCollection<ColumnMappingModel>();

        public ImageSource MetadataFileIcon { get => _metadataFileIcon; set { _metadataFileIcon = value; OnPropertyChanged(); } }
        public string MetadataFileName { get => _metadataFileName; set { _metadataFileName = value; OnPropertyChanged(); } }
        public string MetadataFilePath { get => _metadataFilePath; set { _metadataFilePath = value; OnPropertyChanged(); } }
        public BatchModeModel SelectedSheetName { get => _selectedSheetName; set { _selectedSheetName = value; OnPropertyChanged(); } }

        /// <summary>The sheet name the job saved.</summary>
        public string MetadataSheetNameValue { get; set; }

        /// <summary>Selects the listed sheet of that name.</summary>
        public void DisplaySheetName(string sheetName)
        {
            SelectedSheetName = MetadataSheets.FirstOrDefault(sheet => sheet.SheetName == sheetName?.Trim()) ?? SelectedSheetName;
        }

        /// <summary>Whether every column of the sheet is kept for mapping.</summary>
        public bool ColumnMappingIsChecked { get => _columnMappingIsChecked; set { _columnMappingIsChecked = value; OnPropertyChanged(); } }

        /// <summary>Opens the file the command is given (the current one without a parameter) and reads its sheets.</summary>
        public ICommand MetadataDoubleClickCommand => _metadataDoubleClickCommand ?? (_metadataDoubleClickCommand = new RelayCommand(async path =>
        {
            if (path is string file && !string.IsNullOrWhiteSpace(file))
                MetadataFilePath = file;
            await GetSheets();
        }));

        /// <summary>Keeps every column for mapping, or none.</summary>
        public void SelectAllColumns(bool isChecked)
        {
            foreach (var column in MetadataFileTableColumns)
                column.IsVisible = isChecked;
            ColumnMappingIsChecked = isChecked;
        }

        /// <summary>
        /// Reads the workbook's sheet names, keeps the chosen sheet (the first when none is
        /// chosen) and lists that sheet's columns, all kept for mapping.
        /// </summary>
        public async Task GetSheets()
        {
            try
            {
                bool workbook = string.Equals(Path.GetExtension(MetadataFilePath), ".xlsx", StringComparison.InvariantCultureIgnoreCase);
                MetadataSheets.Clear();
                if (workbook)
                    foreach (string sheet in OpenXmlManager.GetSheets(MetadataFilePath))
                        MetadataSheets.Add(new BatchModeModel { SheetName = sheet.Trim() });
                if (SelectedSheetName == null || !MetadataSheets.Any(sheet => sheet.SheetName == SelectedSheetName.SheetName))
                    SelectedSheetName = MetadataSheets.FirstOrDefault();

                var file = new MetadataFile(MetadataFilePath) { RowIndex = 1, NoOfRowsCount = 1, IsPagination = true };
                MetadataFileTableColumns.Clear();
                if (!await (workbook ? file.MountAsync(SelectedSheetName?.SheetName) : file.MountAsync()) || file.Content == null)
                    return;
                foreach (System.Data.DataColumn column in file.Content.Columns)
                    MetadataFileTableColumns.Add(new ColumnMappingModel { SourceColumn = column.ColumnName, Source = column.ColumnName, IsVisible = true, RowIndex = MetadataFileTableColumns.Count });
                ColumnMappingIsChecked = true;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(MetadataListViewModel), nameof(GetSheets), ex.Message);
            }
        }
    }
}
