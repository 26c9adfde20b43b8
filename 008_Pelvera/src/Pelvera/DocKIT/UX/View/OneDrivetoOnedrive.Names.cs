namespace Pelvera.DocKIT.UX.View
{
    public partial class OneDrivetoOnedrive
    {
        /// <summary>The page's job details view, under the name the new-job screen reads it by.</summary>
        internal JobDetailsView _jobDetailView => JobDetails;
    }
}
