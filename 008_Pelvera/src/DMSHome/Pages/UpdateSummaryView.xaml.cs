/*
 * Shows a running job's elapsed time on a summary page by writing it as text into an
 * ActivitySummaryViewModel. A Stopwatch started at construction measures the time, and a
 * DispatcherTimer active between Loaded and Unloaded reformats it on each tick. The exit button
 * stops both and hands the job name to the Home page, and other handlers swap two grids and resize
 * two list columns.
 */
using System;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using Pelvera.DocKIT.UX.ViewModel;
using DockitMigrator;

namespace DMSHome.Pages
{
    /// <summary>
    /// Interaction logic for UpdateSummaryView.xaml
    /// </summary>
    public partial class UpdateSummaryView : Page
    {
        private Stopwatch stpWatch;
        private string jName = "";
        private DispatcherTimer elapsedTimer;
        public UpdateSummaryView(string jobName)
        {
            InitializeComponent();
            this.jName = jobName;
            elapsedTimer = new DispatcherTimer();
            elapsedTimer.Tick += OnElapsedTime;
            // Subscribing before setting Interval has no effect on behaviour, since Loaded cannot
            // fire until the constructor has returned.
            this.Loaded += (s, args) => elapsedTimer.Start();
            this.Unloaded += (s, args) => elapsedTimer.Stop();
            elapsedTimer.Interval = new TimeSpan(0, 0, 0, 0, 1);
            stpWatch = new Stopwatch();
            stpWatch.Start();

        }

        private void rectangle_PointerPressed(object sender, RoutedEventArgs e)
        {
        }
        private void ushxsl_Loaded(object sender, RoutedEventArgs e)
        {

        }
        private void OnElapsedTime(object sender, EventArgs e)
        {
            try
            {
                // Once BtnExitJob_Click has stopped the stopwatch, ticks leave the last text
                // unchanged.
                if (stpWatch.IsRunning)
                {
                    TimeSpan ts = stpWatch.Elapsed;
                    if (ts.Days == 0)
                    {
                        // Under one day, 3h 4m 5s shows as "03h:04m:05s"; exceptions from a null
                        // or wrongly typed DataContext are dropped by the catch.
                        string elapsedText = string.Format("{1:00}h:{2:00}m:{3:00}s",ts.Days, ts.Hours, ts.Minutes, ts.Seconds);

                        ((ActivitySummaryViewModel)this.DataContext).ElapsedTime = elapsedText;
                    }
                    else
                    {
                        string elapsedText = string.Format("{0}d:{1:00}h:{2:00}m:{3:00}s", ts.Days, ts.Hours, ts.Minutes, ts.Seconds);

                       ((ActivitySummaryViewModel)this.DataContext).ElapsedTime = elapsedText;
                    }

                }
            }
            catch(Exception ex) { }
        }

        private void BtnExitJob_Click(object sender, RoutedEventArgs e)
        {
            elapsedTimer.Stop();
            stpWatch.Stop();
            (((Application.Current.MainWindow as MainWindow).fraMain.Content as Home)).ExitJob(this.jName);
        }

        private void listViewimel_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            var lstDGWidth = listViewimel.ActualWidth;
            // A zero width, as before the first layout, is skipped; otherwise a 760-wide list
            // gives columns 1 and 2 each (760 - 360) / 2 = 200.
            if (lstDGWidth <= 0)
    return;
            ((GridView)listViewimel.View).Columns[1].Width = (lstDGWidth - 360) / 2;
            ((GridView)listViewimel.View).Columns[2].Width = (lstDGWidth - 360) / 2;
        }

        private void btnExpandSummaryJobs_Click(object sender, RoutedEventArgs e)
        {
            // Showing the details grid collapses the summary grid, and btnExpandCloseJobs_Click
            // swaps them back.
            grdFileDetails.Visibility = System.Windows.Visibility.Visible;
            grdJobsSummary.Visibility = System.Windows.Visibility.Collapsed;
        }

        private void btnExpandCloseJobs_Click(object sender, RoutedEventArgs e)
        {
            grdFileDetails.Visibility = System.Windows.Visibility.Collapsed;
            grdJobsSummary.Visibility = System.Windows.Visibility.Visible;
        }
    }
}
