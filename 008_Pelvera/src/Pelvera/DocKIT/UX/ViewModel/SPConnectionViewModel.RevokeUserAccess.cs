using System.Collections.ObjectModel;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPConnectionViewModel
    {
        /// <summary>The connection panel's recent SharePoint Online sites, read by the revoke access page.</summary>
        public ObservableCollection<RecentItem> recentOffice365ListItems => _spConnectionPanelViewModel?.recentOffice365ListItems ?? new ObservableCollection<RecentItem>();
    }
}
