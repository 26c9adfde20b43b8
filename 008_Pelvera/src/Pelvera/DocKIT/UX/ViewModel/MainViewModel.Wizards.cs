using System.Collections.ObjectModel;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.Model;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// What the job wizards' pages keep on the main view model while a job is created or edited:
    /// the open wizard page and step, the job's settings, the items chosen and the mapping views.
    /// </summary>
    public partial class MainViewModel
    {
        public Page NavigationPage { get; set; }
        public Page MovingPage { get; set; }
        public Page ItemsSelectionPage { get; set; }
        public object FSModel { get; set; }
        public Pelvera.Dockit.Importing.Model.TaskSettings DockitTaskSettings { get; set; }
        public ObservableCollection<ItemsToImportModel> ImportItems { get; set; }
        public UserMappingViewModel UserMappingVM { get; set; }
    }
}
