using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The file share list of the explorer: the main view model it reports to and the SharePoint
    /// list beside it that items are moved into.
    /// </summary>
    public class FileShareListViewModel : ViewModelBase
    {
        public MainViewModel MainViewModel { get; set; }
        public SharePointExplorerListViewModel SharePointListViewModel { get; set; }
    }
}
