/*
 * Handles clicks on the pre-validation progress view by opening the activity summary report at the
 * tab for the chosen category: columns, features, users, templates or content types. Each handler
 * gets the application's main window and the view model behind its validation page, and writes the
 * category name to that view model's SelectedTab. It then navigates the window frame to the
 * report, selects the matching tab and hides the window's view-results button. The report view is
 * kept in a field of the main window and built by whichever handler runs first, so every handler
 * reuses one shared instance. Each handler catches any exception and logs it under its own message
 * key.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.ViewModel;
using Pelvera.Dockit.Planner.Core;

namespace Pelvera.Dockit.Planner.View
{
    public partial class PreValidationProgressView : UserControl
    {
        public PreValidationProgressView()
        {
            // Builds the controls declared in this class's XAML; this must run before any named
            // element of the view is touched.
            this.InitializeComponent();
        }

        /// <summary>
        /// Opens the shared report at its columns tab and records "Columns" as the selected tab on
        /// the validation page's view model.
        /// </summary>
        private void columnTemplate_Click(object sender, RoutedEventArgs e)
        {
            try {
                // Both lookups use `as`, so a main window or DataContext of another type gives
                // null, and the next member access throws into the catch below.
                MainApp.MainWindow mainWindow = System.Windows.Application.Current.MainWindow as MainApp.MainWindow;
                SharePointConnectionViewModel sharePointConnectionViewModel = mainWindow._validationPage.DataContext as SharePointConnectionViewModel;

                sharePointConnectionViewModel.SelectedTab = "Columns";

                // The report view is created lazily and stored on the main window, so tab
                // selections made on it persist for later clicks from any handler.
                if (mainWindow._validationReport == null) {
                    mainWindow._validationReport = new ActivitySummaryView();
                }

                mainWindow.WindowFrame.Navigate(mainWindow._validationReport);
                mainWindow._validationReport.tbColumns.IsSelected = true;
                // Once the report is on screen, the main window's view-results button is
                // collapsed.
                mainWindow.btnViewResults.Visibility = Visibility.Collapsed;

            } catch (Exception ex) {
                // Guid.Empty is passed as the id, with the exception message as the only format
                // argument.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "UIEx_ProgressViewEx", "UIEx_ColumnTemplateClickEx", new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Same steps as the columns handler, with "Features" and the features tab.
        /// </summary>
        private void featureTemplate_Click(object sender, RoutedEventArgs e)
        {
            try {
                MainApp.MainWindow mainWindow = System.Windows.Application.Current.MainWindow as MainApp.MainWindow;
                SharePointConnectionViewModel sharePointConnectionViewModel = mainWindow._validationPage.DataContext as SharePointConnectionViewModel;

                sharePointConnectionViewModel.SelectedTab = "Features";

                if (mainWindow._validationReport == null) {
                    mainWindow._validationReport = new ActivitySummaryView();
                }

                mainWindow.WindowFrame.Navigate(mainWindow._validationReport);
                mainWindow._validationReport.tbFeatures.IsSelected = true;
                mainWindow.btnViewResults.Visibility = Visibility.Collapsed;

            } catch (Exception ex) {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "UIEx_ProgressViewEx", "UIEx_FeatureTemplateClickEx", new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Unlike the other handlers, this one sets SelectedTab only after navigating and selecting
        /// the users tab.
        /// </summary>
        private void userTemplate_Click(object sender, RoutedEventArgs e)
        {
            try {
                MainApp.MainWindow mainWindow = System.Windows.Application.Current.MainWindow as MainApp.MainWindow;
                SharePointConnectionViewModel sharePointConnectionViewModel = mainWindow._validationPage.DataContext as SharePointConnectionViewModel;

                if (mainWindow._validationReport == null) {
                    mainWindow._validationReport = new ActivitySummaryView();
                }

                mainWindow.WindowFrame.Navigate(mainWindow._validationReport);
                mainWindow._validationReport.tbUser.IsSelected = true;
                sharePointConnectionViewModel.SelectedTab = "Users";
                mainWindow.btnViewResults.Visibility = Visibility.Collapsed;

            } catch (Exception ex) {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "UIEx_ProgressViewEx", "UIEx_UsersTemplateClickEx", new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Same steps for "Templates"; the report tab it selects is tbtemplates.
        /// </summary>
        private void navigateTemplate_Click(object sender, RoutedEventArgs e)
        {
            try {
                MainApp.MainWindow mainWindow = System.Windows.Application.Current.MainWindow as MainApp.MainWindow;
                SharePointConnectionViewModel sharePointConnectionViewModel = mainWindow._validationPage.DataContext as SharePointConnectionViewModel;

                sharePointConnectionViewModel.SelectedTab = "Templates";
                if (mainWindow._validationReport == null) {
                    mainWindow._validationReport = new ActivitySummaryView();
                }

                mainWindow.WindowFrame.Navigate(mainWindow._validationReport);
                mainWindow._validationReport.tbtemplates.IsSelected = true;
                mainWindow.btnViewResults.Visibility = Visibility.Collapsed;

            } catch (Exception ex) {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "UIEx_ProgressViewEx", "UIEx_NavigateTemplateClikEx", new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Same steps for "ContentTypes" and the content types tab.
        /// </summary>
        private void contentTypeTemplate_Click(object sender, RoutedEventArgs e)
        {
            try {
                MainApp.MainWindow mainWindow = System.Windows.Application.Current.MainWindow as MainApp.MainWindow;
                SharePointConnectionViewModel sharePointConnectionViewModel = mainWindow._validationPage.DataContext as SharePointConnectionViewModel;

                sharePointConnectionViewModel.SelectedTab = "ContentTypes";

                if (mainWindow._validationReport == null) {
                    mainWindow._validationReport = new ActivitySummaryView();
                }

                mainWindow.WindowFrame.Navigate(mainWindow._validationReport);
                mainWindow._validationReport.tbContentTypes.IsSelected = true;
                mainWindow.btnViewResults.Visibility = Visibility.Collapsed;

            } catch (Exception ex) {
                // As in every handler, the key names this handler so the log shows which click
                // failed.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "UIEx_ProgressViewEx", "UIEx_ContentTypeTemplateClickEx", new string[] { ex.Message });
            }
        }
    }
}
