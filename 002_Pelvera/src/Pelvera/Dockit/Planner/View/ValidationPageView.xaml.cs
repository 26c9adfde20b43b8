/*
 * Handles the validation page's task-history button: loads task history through the main view
 * model if the explorer view model has none yet. It then copies the report fields into the page's
 * SharePointConnectionViewModel and flips whether the history is shown.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.Utilities;
using Microsoft.Win32;
using Pelvera.Dockit.Planner.Core.SharePoint;
using Pelvera.Dockit.Planner.ViewModel;
namespace Pelvera.Dockit.Planner.View
{
    /// <summary>
    /// Interaction logic for ValidationPageView.xaml
    /// </summary>
    public partial class ValidationPageView : Page
    {
        public ValidationPageView()
        {
            InitializeComponent();
        }
       
        /// <summary>
        /// As an async void event handler, it catches and logs every exception itself because none
        /// can reach the caller.
        /// </summary>
        private async  void btnViewHistory_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MainApp.MainWindow mainWindow = Application.Current.MainWindow as MainApp.MainWindow;
                // History is loaded only once; later clicks reuse the cached result and just
                // toggle visibility.
                if (mainWindow._explorerViewModel._taskHistoryResult == null)
                {
                    if (mainWindow._mainViewModel == null)
                        mainWindow._mainViewModel = new MainViewModel();
                    await mainWindow._mainViewModel.ViewTaskHistoryAsync();
                }

                // To get the DataContext of the ValidationPage View.
                SharePointConnectionViewModel context = mainWindow._validationPage.DataContext as SharePointConnectionViewModel;

                // Each report overwrites the same properties, so the view model ends up holding
                // the last report's values; an empty result changes nothing but the toggle.
                foreach (TaskHistoryReport value in mainWindow._explorerViewModel._taskHistoryResult)
                {
                    context.TaskName = value.TaskName;
                    context.TotalListsCount = value.TotalLists;
                    context.TotalItemsCount = value.TotalItems;
                    context.TotalErrors = value.TotalErrors;
                    context.StartTime = value.StartTime;
                    context.EndTime = value.EndTime;
                    context.SPTotalFileSize =
                        value.TotalSize;
                    context.SourceSharePoint = value.Source;
                    context.TargetSharePoint = value.target;
                }

                // Toggle whether the task history is shown.
                if (context._TaskHistoryShown) { context._TaskHistoryShown = false; }
                else { context._TaskHistoryShown = true; }
            }
            catch (Exception ex)
            {
                // Failures are logged only, and the page stays as it was.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "ControlsView", "LoadTaskHistory()", new string[] { ex.Message });
            }
        }

     
    }
}
