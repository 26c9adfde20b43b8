namespace Pelvera.DocKIT.UX.View
{
    public partial class Explorer
    {
        /// <summary>The right-hand panel, where the SharePoint explorer sits, under the names the mapping screens read it by.</summary>
        public System.Windows.Controls.Grid ExplorerRegion => Explorer_ViewColumn;
        public System.Windows.Controls.Grid PathBorder => Explorer_ViewColumn;
    }
}
