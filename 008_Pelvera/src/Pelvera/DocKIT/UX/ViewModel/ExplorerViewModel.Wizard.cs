using System.Windows;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class ExplorerViewModel
    {
        private Visibility _navVisibility = Visibility.Visible, _grdOneDrivePermissionVisibility = Visibility.Visible;

        /// <summary>The explorer's navigation bar; the file-share wizard's items page hides it.</summary>
        public Visibility NavVisibility { get { return _navVisibility; } set { _navVisibility = value; OnPropertyChanged(); } }

        /// <summary>The OneDrive permission options; hidden where the target is no OneDrive.</summary>
        public Visibility GrdOneDrivePermissionVisibility { get { return _grdOneDrivePermissionVisibility; } set { _grdOneDrivePermissionVisibility = value; OnPropertyChanged(); } }
    }
}
