using System.Threading.Tasks;
using System.Windows;
using System.Collections.ObjectModel;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The filter commands' migration page, and the screen as the job's mapping criteria: the
    /// criteria are its file filter rows.
    /// </summary>
    public partial class FilterConditionViewModel
    {
        MainPage mainWindoW => (Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage;
        MainViewModel _mainViewModel => mainWindoW._mainViewModel;
        FilterConditionViewModel Configurer => this;

        public ObservableCollection<FilterConditionModel> Items => MappingFileColumns;
        public FilterConditionModel SelectedFolderItem { get; set; }
        public void ClearMappingCriteriaItems() => MappingFileColumns.Clear();

        /// <summary>The picked row while it is still one of the screen's rows.</summary>
        FilterConditionModel PickedRow => MappingFileColumns.Contains(_fileColumnMappingRow) ? _fileColumnMappingRow : null;

        // The picked row's candidate columns: the file and folder properties for the SharePoint
        // panel, the metadata file's columns for the local one.
        async Task GetMappedFilesSharePoint()
        {
            if (PickedRow != null) PickedRow.FilePropertyColumns = await GetFileColumn();
        }

        async Task GetMappedFilesLocal()
        {
            if (PickedRow != null) PickedRow.MetadataColumns = await getFilterColumnsDocModeFilderMode();
        }

        // Opens the chosen panel on the picked row, as the column mapping screen does.
        void CheckMetadataSharePoint() => Application.Current.Dispatcher.Invoke(() =>
        {
            if (PickedRow != null) PickedRow.IsFileProperty = StringTable.ActivePanelState();
        });

        void CheckMetadataLocal() => Application.Current.Dispatcher.Invoke(() =>
        {
            if (PickedRow != null) PickedRow.IsMetadataFile = StringTable.ActivePanelState();
        });
    }
}
