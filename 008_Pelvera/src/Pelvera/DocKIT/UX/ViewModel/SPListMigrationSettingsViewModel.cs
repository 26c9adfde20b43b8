using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The settings of one list added to the job: how it is created and which versions move.</summary>
    public class SPListMigrationSettingsViewModel : ViewModelBase
    {
        private ItemsToImportModel _currentItemToImportItem;

        public ItemsToImportModel CurrentItemToImportItem
        {
            get { return _currentItemToImportItem; }
            set { _currentItemToImportItem = value; OnPropertyChanged(); }
        }
    }
}
