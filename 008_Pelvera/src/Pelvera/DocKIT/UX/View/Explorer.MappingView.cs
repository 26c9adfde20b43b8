namespace Pelvera.DocKIT.UX.View
{
    public partial class Explorer
    {
        /// <summary>The right-hand panel, where the source site's SharePoint explorer sits, as the mapping view reads it.</summary>
        public System.Windows.Controls.Grid SourceMMSControlPanel => Explorer_ViewColumn;
    }
}
