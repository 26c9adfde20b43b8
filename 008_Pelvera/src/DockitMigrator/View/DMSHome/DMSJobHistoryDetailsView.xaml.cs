using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;

namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Interaction logic for DMSJobHistoryDetailsView.xaml
    /// </summary>
    public partial class DMSJobHistoryDetailsView : Page
    {
        #region Constructor
        /// <summary>
        /// Constructor
        /// </summary>
        public DMSJobHistoryDetailsView()
        {
            // InitializeComponent wires the XAML event attributes to the handlers below by name.
            // Each handler must keep its name and event signature, or loading the page fails. The
            // handlers currently have empty bodies, so clicking Clear, Info, Re-run, Delete or
            // Help, searching, resizing a panel or double-clicking a row changes nothing. The
            // CollectionViewSource filter handler leaves Accepted at its default of true, so every
            // job history item passes through to the list view. Both Clear and Clear All call the
            // same handler, and job log entries reach job_log_location on both mouse-down and
            // mouse-up, so behaviour added there runs for either source.
            InitializeComponent();
        }
        #endregion

        #region Private Events
        /// <summary>
        /// CollectionViewSource_Filter
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CollectionViewSource_Filter(Object sender, FilterEventArgs e)
        {
        }

        /// <summary>
        /// Clear_Click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Clear_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Info_Click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Info_Click(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// job_log_location
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void job_log_location(object sender, MouseButtonEventArgs e)
        {
        }


        /// <summary>
        /// rerun_jobs
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void rerun_jobs(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// delete_jobs
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void delete_jobs(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// ClearFilter_Click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ClearFilter_Click(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// SearchExtendedHead_MouseLeftButtonDown
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SearchExtendedHead_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {

        }

        /// <summary>
        /// QuickSearchText_TextChanged
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void QuickSearchText_TextChanged(object sender, TextChangedEventArgs e)
        {

        }

        /// <summary>
        /// jobHistoryGrid_MouseDoubleClick
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void jobHistoryGrid_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {

        }

        /// <summary>
        /// jobHistoryGrid_SizeChanged
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void jobHistoryGrid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
        }

        /// <summary>
        /// DockitAppContentPanel_SizeChanged
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DockitAppContentPanel_SizeChanged(object sender, SizeChangedEventArgs e)
        {
        }

        /// <summary>
        /// Help_Click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Help_Click(object sender, RoutedEventArgs e)
        {
        }
        #endregion
    }
}
