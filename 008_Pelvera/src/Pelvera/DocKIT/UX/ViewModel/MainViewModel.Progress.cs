using Pelvera.DocKIT.Core.Azure;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        partial void ShowTaskProgress(CMPackageCloudUploadProgressReport progress)
        {
            TaskProgress(new object[] { progress.PercentageCompleted, progress.Path }, 0);
        }
    }
}
