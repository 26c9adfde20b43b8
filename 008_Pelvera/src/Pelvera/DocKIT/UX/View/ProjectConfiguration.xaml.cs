/*
 * Code-behind for the project configuration screen. Two slider handlers turn discrete slider
 * positions into threshold values on the main view model's ThresholdSettingsViewModel, and a
 * button opens task scheduling in MainPage's mainFrame. MainPage is found as the Content of the
 * main window's pageFrame. A value is written only when both the main view model and its
 * ThresholdSettingsViewModel exist.
 */
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Input;
using DockitMigrator;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for ProjectConfiguration.xaml
    /// </summary>
    public partial class ProjectConfiguration : UserControl
    {
        public ProjectConfiguration()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Maps slider positions 1 to 4 onto 25, 50, 75 and 100 percent in
        /// uploadFilesPercentageUse; for example, position 3 gives 75. Any other value, including a
        /// fractional one, leaves value at 0.
        /// </summary>
        private void uploadFilesPercentage_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            MainPage mainPage = ((Application.Current.MainWindow as DockitMigrator.MainWindow).pageFrame.Content as MainPage);
            if (mainPage._mainViewModel != null)
            {
                double value = 0;
                
                if (e.NewValue == 1)
                {
                    value = 25;
                }
                else if (e.NewValue == 2)
                {
                    value = 50;
                }
                else if (e.NewValue == 3)
                {
                    value = 75;
                }
                else if (e.NewValue == 4)
                {
                    value = 100;
                }
                // The value is written even when the position matched no case, so an unmatched
                // position stores 0.
                if (mainPage._mainViewModel.ThresholdSettingsViewModel != null)
                {
                    mainPage._mainViewModel.ThresholdSettingsViewModel.uploadFilesPercentageUse = value;
                }
            }
        }

        /// <summary>
        /// Maps slider positions 1 to 5 onto the powers of two 2, 4, 8, 16 and 32 and writes the
        /// result to ConcurrentFilesUploadCount; for example, position 4 gives 16. Any other
        /// position writes 0.
        /// </summary>
        private void joblogMessageUpdate_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            MainPage mainPage = ((Application.Current.MainWindow as DockitMigrator.MainWindow).pageFrame.Content as MainPage);
            if (mainPage._mainViewModel != null)
            {
                double value = 0;

                if (e.NewValue == 1)
                {
                    value = 2;
                }
                else if (e.NewValue == 2)
                {
                    value = 4;
                }
                else if (e.NewValue == 3)
                {
                    value = 8;
                }
                else if (e.NewValue == 4)
                {
                    value = 16;
                }
                else if (e.NewValue == 5)
                {
                    value = 32;
                }
                if (mainPage._mainViewModel.ThresholdSettingsViewModel != null)
                {
                    mainPage._mainViewModel.ThresholdSettingsViewModel.ConcurrentFilesUploadCount = value;
                }
            }
        }

        /// <summary>
        /// Each click creates a new TaskScheduleView and navigates mainFrame to it.
        /// </summary>
        private void ScheduleTask_Click(object sender, RoutedEventArgs e)
        {
            MainPage mainPage = ((Application.Current.MainWindow as DockitMigrator.MainWindow).pageFrame.Content as MainPage);
            TaskScheduleView taskScheduleView = new TaskScheduleView();

            mainPage.mainFrame.Navigate(taskScheduleView);
        }

        private void uploadFilesPercentage_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
        }
    }
}
