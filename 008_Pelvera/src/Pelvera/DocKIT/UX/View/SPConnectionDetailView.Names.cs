namespace Pelvera.DocKIT.UX.View
{
    public partial class SPConnectionDetailView
    {
        /// <summary>
        /// The new-job screens set the view's header labels (connection type, connect panel
        /// header, source group header) through these names; each is the view itself.
        /// </summary>
        internal SPConnectionDetailView ucDetails => this;
        internal SPConnectionDetailView _spConnectionPanel => this;
        internal SPConnectionDetailView grpsource => this;
    }
}
