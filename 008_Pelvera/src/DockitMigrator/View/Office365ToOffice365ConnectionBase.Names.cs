namespace DockitMigrator.View
{
    public partial class Office365ToOffice365ConnectionBase
    {
        /// <summary>The page's job details view, under the name the new-job screen reads it by.</summary>
        internal Pelvera.DocKIT.UX.View.JobDetailsView JobDetailsControl => JobDetailsView_Full;
    }
}
