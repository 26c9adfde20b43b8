using System.ComponentModel;
using System.Windows.Controls;
using System.Windows.Data;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The SharePoint explorer's list of sites, lists and items, filtered by the explorer's search
    /// text; a source list lets several items be chosen, a target list one.
    /// </summary>
    public partial class SharePointExplorerListView : UserControl
    {
        public SharePointExplorerViewModel _sharePointExplorerViewModel;
        public string _searchValue;

        public SharePointExplorerListView()
        {
            InitializeComponent();
        }

        public SharePointExplorerView CurrentView { get; private set; } = SharePointExplorerView.ListAndSites;

        public void ChangeSharePointExplorerView(SharePointExplorerView view)
        {
            CurrentView = view;
            lvItems.DisplayMemberPath = view == SharePointExplorerView.User ? "UserName" : "DisplayName";
        }

        public void AddStyleToSoureceListView()
        {
            lvItems.SelectionMode = SelectionMode.Extended;
        }

        public void AddStyleToTargetListView()
        {
            lvItems.SelectionMode = SelectionMode.Single;
        }

        /// <summary>Shows only the items whose name holds the search text, ignoring case.</summary>
        public void RefreshCollectionViewSource()
        {
            ICollectionView view = CollectionViewSource.GetDefaultView(lvItems.ItemsSource);
            if (view == null)
                return;
            string search = _searchValue;
            view.Filter = string.IsNullOrWhiteSpace(search) ? null : new System.Predicate<object>(o =>
                (o as SharePointItemModel)?.DisplayName?.IndexOf(search, System.StringComparison.InvariantCultureIgnoreCase) >= 0);
            view.Refresh();
        }
    }
}
