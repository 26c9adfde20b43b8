using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The uploading activity the jobs tab shows once the runner has joined the program's hub.</summary>
    public partial class MainViewModel
    {
        partial void ShowJobUploading()
        {
            OnJobUploadingEvent();
        }

        /// <summary>Shows the file share job's uploading activity in the jobs tab.</summary>
        private void DisplayFSUploadingActivity()
        {
            ShowActivity(new View.FSUploadingActivityView { DataContext = new ActivityViewModel() });
        }

        /// <summary>Shows the SharePoint job's uploading activity in the jobs tab.</summary>
        private void DisplaySPUploadingActivity()
        {
            ShowActivity(new SPOnpremises.View.SPOnpremUploadingActivity { DataContext = new ActivityViewModel() });
        }

        private static void ShowActivity(object activity)
        {
            if ((Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is View.MainPage page
                && page.MainTabControl.Items[2] is TabItem jobs)
                jobs.Content = activity;
        }
    }
}
