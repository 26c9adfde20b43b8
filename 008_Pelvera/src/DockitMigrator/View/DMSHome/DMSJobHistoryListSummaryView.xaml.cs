/*
 * A user control that switches its column widths between two fixed sets as its details grid is
 * resized. Whenever the grid's rendered width changes, a width below 1000 applies the narrow set
 * and any other width applies the wide set. Only the item column widths differ between the sets,
 * and a failure while applying one is written to the error log instead of being thrown.
 */
using System;
using System.IO.Compression;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Pelvera.Windows.Application.Logging;
using static Pelvera.Windows.Application.Logging.ErrorLog;

namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Interaction logic for DMSJobHistoryListSummaryView.xaml
    /// </summary>
    public partial class DMSJobHistoryListSummaryView : UserControl
    {
        /// <summary>
        /// InitializeComponent creates the named headers and items that the width methods assign
        /// to, so it has to run before any layout pass raises SizeChanged.
        /// </summary>
        public DMSJobHistoryListSummaryView()
        {
            InitializeComponent();
        }
        private void DetailsGrid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // The null check skips a resize raised before the DetailsGrid field has been assigned.
            if (DetailsGrid != null)
            {
                // The comparison is strict: a width of 999.5 takes the narrow set and exactly 1000
                // takes the wide set. The return stops the wide set from immediately overriding
                // the narrow one.
                if (DetailsGrid.ActualWidth < 1000)
                {
                    OnSmallDevice();
                    return;
                }
                ActualDevice();
            }
        }

        /// <summary>
        /// This is the wide set: the six item widths add up to 200 × 3 + 250 × 3 = 1350. Both
        /// header widths stay at 250, the same as in the narrow set.
        /// </summary>
        private void ActualDevice()
        {
            try
            {
                statusHeader.Width = 250;
                jobIdHeader.Width = 250;
                jobItem1.Width = 200;
                jobItem2.Width = 200;
                jobItem3.Width = 200;
                jobItem4.Width = 250;
                jobItem5.Width = 250;
                jobItem6.Width = 250;

            }
            catch (Exception es)
            {
                // Assignments made before the failing one stay applied, so the columns can end up
                // with a mix of the two sets.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DMSJobHistoryListSummaryView.xaml.cd", "ActualDevice", es.Message);
            }
        }

        /// <summary>
        /// This is the narrow set: the six item widths add up to 170 + 150 + 150 + 170 × 3 = 980,
        /// which is 370 less than the wide set.
        /// </summary>
        private void OnSmallDevice()
        {
            try
            {
                statusHeader.Width = 250;
                jobIdHeader.Width = 250;
                jobItem1.Width = 170;
                jobItem2.Width = 150;
                jobItem3.Width = 150;
                jobItem4.Width = 170;
                jobItem5.Width = 170;
                jobItem6.Width = 170;

            }
            catch (Exception es)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DMSJobHistoryListSummaryView.xaml.cd", "OnSmallDevice", es.Message);
            }
        }


        private void ViewInstance_Click(object sender, RoutedEventArgs e)
        {

        }

        private void ViewErrorBtn_Click(object sender, RoutedEventArgs e)
        {

        }

        private void Download_Click(object sender, RoutedEventArgs e)
        {

        }

        private void Border_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {

        }

        private void Border_MouseLeftButtonUp_1(object sender, MouseButtonEventArgs e)
        {

        }

        private void Border_MouseLeftButtonUp_2(object sender, MouseButtonEventArgs e)
        {

        }

        private void Border_MouseLeftButtonUp_3(object sender, MouseButtonEventArgs e)
        {

        }
    }
}
