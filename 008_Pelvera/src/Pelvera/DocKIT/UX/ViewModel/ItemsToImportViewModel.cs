using System.Collections.ObjectModel;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The items the explorer added to the job, as the traversal settings screen lists them; each
    /// row's settings button picks its editor by the row's own category.
    /// </summary>
    public class ItemsToImportViewModel : ViewModelBase
    {
        public ProjectSettings _projectSettings;
        private ObservableCollection<ItemsToImportModel> _importItems;
        private ObservableCollection<ItemsToImportModel> _itemsToImport = new ObservableCollection<ItemsToImportModel>();

        public ItemsToImportViewModel(ProjectSettings projectSettings, ObservableCollection<ItemsToImportModel> importItems, bool isNewFolderView, TraverserCategory category)
        {
            _projectSettings = projectSettings;
            ImportItems = importItems;
            BindFSAddedItems(isNewFolderView, category);
        }

        /// <summary>The main view model's list of added items.</summary>
        public ObservableCollection<ItemsToImportModel> ImportItems { get => _importItems; set { _importItems = value; OnPropertyChanged(); } }

        /// <summary>The rows shown.</summary>
        public ObservableCollection<ItemsToImportModel> ItemsToImport { get => _itemsToImport; set { _itemsToImport = value; OnPropertyChanged(); } }

        /// <summary>Lists the added items again, after the explorer added or removed some.</summary>
        public Task BindFSAddedItems(bool isNewFolderView, TraverserCategory category)
        {
            ItemsToImport = new ObservableCollection<ItemsToImportModel>(ImportItems ?? new ObservableCollection<ItemsToImportModel>());
            return Task.CompletedTask;
        }
    }
}
