using Pelvera.DocKIT.Core.Azure;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>
        /// The running job's reports, passed on by the orchestration hub: upload progress goes to
        /// the task progress display as its percentage and path; the statistics have no display.
        /// </summary>
        public void ReportProgress(CMPackageCloudUploadProgressReport progress)
        {
            ShowTaskProgress(progress);
        }

        public void ReportProgress(CMPackageCloudUploadStatisticsReport statistics)
        {
        }

        partial void ShowTaskProgress(CMPackageCloudUploadProgressReport progress);
    }
}
