namespace Pelvera.DocKIT.UX.View
{
    public partial class ConnectionBasePersonalSite
    {
        /// <summary>The page's job details view, under the names the new-job screens read it by.</summary>
        internal JobDetailsView _jobDetailsPanel => jobDetailsView;
        internal JobDetailsView JobDetailsControl => jobDetailsView;
    }
}
