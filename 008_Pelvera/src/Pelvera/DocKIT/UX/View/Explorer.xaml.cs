namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The explorer of a connected project: the source tree on the left and, on the right, the
    /// SharePoint or file share view of the selected item.
    /// </summary>
    public partial class Explorer : System.Windows.Controls.UserControl
    {
        /// <summary>The explorer view model the screens hand in; it is also the data context.</summary>
        public Pelvera.DocKIT.UX.ViewModel.ExplorerViewModel _explorerViewModel;

        /// <summary>The right-hand panel under the names the screens read it by.</summary>
        public System.Windows.Controls.Grid ExplorerPanel => Explorer_ViewColumn;
        public System.Windows.Controls.Grid explorerViewGrid => Explorer_ViewColumn;
        public System.Windows.Controls.Grid SharePointOnlineExplorer => Explorer_ViewColumn;
        public System.Windows.Controls.Grid SharePointOnPremisesExplorer => Explorer_ViewColumn;

        public Explorer()
        {
            InitializeComponent();
        }
    }
}
