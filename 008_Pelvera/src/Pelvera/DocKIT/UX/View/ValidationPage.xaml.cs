/*
 * Code-behind for the validation step: its buttons drive the main page's view model, reached by
 * casting the main window's `fnw` frame content to `MainPage`. Leaving the page through the
 * touch-next, cancel or migration buttons follows one sequence: release the settings' validation
 * lock if the job is new and locked, clear `IsNewJob`, then move on. Moving on means showing the
 * final stage view, or closing the project via `CloseProjectAndRun` with a second argument that
 * differs by button. The validate button starts validation or cancels a running one. Navigation
 * errors are logged and swallowed.
 */
using DockitMigrator;
using Microsoft.Win32;
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for ValidationPage.xaml
    /// </summary>
    public partial class ValidationPage : Page
    {
        /// <summary>
        /// Default construction shows the `spMessage` panel.
        /// </summary>
        public ValidationPage()
        {
            InitializeComponent();
            spMessage.Visibility = Visibility.Visible;
        }

        /// <summary>
        /// Differs from the parameterless constructor only in collapsing `spMessage`.
        /// </summary>
        public ValidationPage(bool launchedFromMenu)
        {
            InitializeComponent();
            spMessage.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Moves to the final stage only when the `DataContext` is a `ValidationViewModel`; unlike
        /// the touch variant, it leaves the validation lock and `IsNewJob` as they are.
        /// </summary>
        private void btnNext_Click(object sender, RoutedEventArgs e)
        {
            MainPage mainPage = (Application.Current.MainWindow as MainWindow).fnw.Content as MainPage;
            try
            {
                ValidationViewModel validationViewModel = (DataContext as ValidationViewModel);

                if (validationViewModel != null)
                {
                    mainPage._mainViewModel.DisplayFinalStageView();
                }
            }
            catch (Exception ex)
            {
                // Logs with `Guid.Empty` and the type and method names found through reflection,
                // then returns without rethrowing, so the page stays where it is.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodInfo.GetCurrentMethod().DeclaringType.Name, MethodInfo.GetCurrentMethod().Name, ex.Message);

            }
        }
        private void btnTouchNext_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MainPage mainPage = (Application.Current.MainWindow as MainWindow).fnw.Content as MainPage;
                // The lock is released only when both conditions hold; a job that is not new keeps
                // its lock even if it is locked.
                if (mainPage._mainViewModel.IsNewJob)
                {
                    if (mainPage._mainViewModel._settings.IsValidationLocked)
                    {
                        mainPage._mainViewModel._settings.ReleaseValidation();
                    }
                }

                ValidationViewModel validationViewModel = (DataContext as ValidationViewModel);

                // `IsNewJob` is cleared before the view model check, so the job stops counting as
                // new even when the final stage view is not shown.
                mainPage._mainViewModel.IsNewJob = false;

                if (validationViewModel != null)
                {
                    mainPage._mainViewModel.DisplayFinalStageView();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodInfo.GetCurrentMethod().DeclaringType.Name, MethodInfo.GetCurrentMethod().Name, ex.Message);

            }
        }

        private void btnGoToMigrationJobStage_Click(object sender, RoutedEventArgs e)
        {
            ReleaseValidationAndRun();
        }

        /// <summary>
        /// Runs the shared release sequence, then calls `CloseProjectAndRun(false, true)`; the
        /// migration stage and cancel buttons both end here.
        /// </summary>
        private void ReleaseValidationAndRun()
        {
            try
            {
                MainPage mainPage = (Application.Current.MainWindow as MainWindow).fnw.Content as MainPage;
                if (mainPage._mainViewModel.IsNewJob)
                {
                    if (mainPage._mainViewModel._settings.IsValidationLocked)
                    {
                        mainPage._mainViewModel._settings.ReleaseValidation();
                    }
                }
                // With `IsNewJob` now false, a repeated call skips the release block.
                mainPage._mainViewModel.IsNewJob = false;
                mainPage._mainViewModel.CloseProjectAndRun(false, true);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodInfo.GetCurrentMethod().DeclaringType.Name, MethodInfo.GetCurrentMethod().Name, ex.Message);

            }
        }

        /// <summary>
        /// Same sequence as `ReleaseValidationAndRun`, but passes false as the second argument to
        /// `CloseProjectAndRun`; used by the touch cancel button.
        /// </summary>
        private void ReleaseValidationAndClose()
        {
            try
            {
                MainPage mainPage = (Application.Current.MainWindow as MainWindow).fnw.Content as MainPage;
                if (mainPage._mainViewModel.IsNewJob)
                {
                    if (mainPage._mainViewModel._settings.IsValidationLocked)
                    {
                        mainPage._mainViewModel._settings.ReleaseValidation();
                    }
                }
                mainPage._mainViewModel.IsNewJob = false;
                mainPage._mainViewModel.CloseProjectAndRun(false, false);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodInfo.GetCurrentMethod().DeclaringType.Name, MethodInfo.GetCurrentMethod().Name, ex.Message);

            }
        }

        /// <summary>
        /// Accepts every item, so the filtered view shows the whole source collection.
        /// </summary>
        private void Collection_View_Source_Filter(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        /// <summary>
        /// Opens the settings view only when both the main page and its view model are present.
        /// </summary>
        private void btnSettings_Click(object sender, RoutedEventArgs e)
        {
            MainPage mainPage = (Application.Current.MainWindow as MainWindow).fnw.Content as MainPage;

            if (mainPage != null)
            {
                if (mainPage._mainViewModel != null)
                {

                    mainPage._mainViewModel.DisplaySettingsView();
                }
            }
        }
        /// <summary>
        /// Looks only at the first child of `spJobScheduleView`, and saves temporary schedule
        /// settings only if that child is a `JobScheduleView` with its scheduled box checked.
        /// </summary>
        private void UpdateJobSchedule()
        {

            if (spJobScheduleView.Children.Count > 0)
            {

                JobScheduleView jobScheduleView = spJobScheduleView.Children[0] as JobScheduleView;
                if (jobScheduleView != null)
                {
                    // Receives any text written by `SaveTempScheduleSettings`; nothing here reads
                    // it afterwards.
                    string message = String.Empty;
                    if (jobScheduleView.chkScheduled.IsChecked.Value)
                    {
                        jobScheduleView.SaveTempScheduleSettings(ref message);
                    }
                }
            }
        }

        /// <summary>
        /// Cancel takes the run path, the same as the migration stage button, while the touch
        /// cancel takes the close path.
        /// </summary>
        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            ReleaseValidationAndRun();
        }

        private void btnTouchCancel_Click(object sender, RoutedEventArgs e)
        {
            ReleaseValidationAndClose();
        }

        /// <summary>
        /// Awaits the export, then opens the written file through `Process.Start`, but only if it
        /// exists once the export finishes.
        /// </summary>
        private async void btnExport_Click(object sender, RoutedEventArgs e)
        {
            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.Filter = "";
            saveFileDialog.DefaultExt = "";
            bool? result = saveFileDialog.ShowDialog();
            // `ShowDialog` returns a nullable bool; comparing with true treats both false and null
            // as a cancelled dialog.
            if (result == true)
            {
                string filePath = saveFileDialog.FileName;
                ValidationViewModel validationViewModel = DataContext as ValidationViewModel;
                if (validationViewModel != null)
                {
                    await validationViewModel.ExportToExcel(filePath);
                    if (File.Exists(filePath))
                    {
                        Process.Start(filePath);
                    }
                }
            }
        }

        private void btnValidate_Click(object sender, RoutedEventArgs e)
        {
            ValidationViewModel validationViewModel = DataContext as ValidationViewModel;
            if (validationViewModel != null)
            {
                // Acts as a toggle: when validation is not running it executes `StartValidation`
                // with the view model as parameter and returns; otherwise it cancels the running
                // validation through the view model's token.
                if (validationViewModel.ItemState != ItemState.Running)
                {
                    validationViewModel.StartValidation.Execute(validationViewModel);
                    return;
                }
                validationViewModel._cancelTokenForValidation.Cancel();
            }
        }

        private void btnProceed_Click(object sender, RoutedEventArgs e)
        {
        }
    }
}
