namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SharePointExplorerListViewModel
    {
        private SharePointItemModel _selectedItem;

        /// <summary>The site or list chosen in the explorer's list, read by the planner's connection pages.</summary>
        public SharePointItemModel SelectedItem { get => _selectedItem; set { _selectedItem = value; OnPropertyChanged(); } }
    }
}
