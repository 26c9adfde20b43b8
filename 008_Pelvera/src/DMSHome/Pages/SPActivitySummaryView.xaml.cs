/*
 * Shows a running job's elapsed time and lets the user swap between a jobs summary grid and a file
 * details grid. A Stopwatch started at construction measures the time. A DispatcherTimer writes
 * that time as text into the SPActivitySummaryViewModel on each tick, and the exit button stops
 * both before handing the job name to the Home page.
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
    /// Interaction logic for SPActivitySummaryView.xaml
    /// </summary>
    public partial class SPActivitySummaryView : Page
    {
        private Stopwatch stpWatch;
        private string jName = "";
        private DispatcherTimer elapsedTimer;
        public SPActivitySummaryView(string jobName)
        {
            InitializeComponent();
            this.jName = jobName;
            elapsedTimer = new DispatcherTimer();
            elapsedTimer.Tick += OnElapsedTime;
            elapsedTimer.Interval = new TimeSpan(0, 0, 0, 0, 1);
            stpWatch = new Stopwatch();
            stpWatch.Start();
            Unloaded += (s, args) => elapsedTimer.Stop();
            // Restarting only while the stopwatch runs means a page shown again after its job was
            // exited stays idle instead of ticking.
            Loaded += (s, args) => { if (stpWatch.IsRunning) elapsedTimer.Start(); };

        }

        private void btnExpandCloseJobs_Click(object sender, RoutedEventArgs e)
        {
            // Collapsed takes the details grid out of layout so the summary grid gets its space;
            // btnExpandSummaryJobs_Click reverses this.
            grdFileDetails.Visibility = System.Windows.Visibility.Collapsed;
            grdJobsSummary.Visibility = System.Windows.Visibility.Visible;
        }

        private void listViewimel_SizeChanged(object sender, SizeChangedEventArgs e)
        {
          
        }

        private void btnExpandSummaryJobs_Click(object sender, RoutedEventArgs e)
        {
            grdFileDetails.Visibility = System.Windows.Visibility.Visible;
            grdJobsSummary.Visibility = System.Windows.Visibility.Collapsed;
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
                if (stpWatch.IsRunning)
                {
                    TimeSpan ts = stpWatch.Elapsed;
                    if (ts.Days == 0)
                    {
                        string elapsedText = string.Format("{1:00}h:{2:00}m:{3:00}s",ts.Days, ts.Hours, ts.Minutes, ts.Seconds);

                        ((SPActivitySummaryViewModel)this.DataContext).ElapsedTime = elapsedText;
                    }
                    else
                    {
                        // From one day on, the day count leads, so 1d 0h 30m 0s shows as
                        // "1d:00h:30m:00s"; the branch above leaves it out.
                        string elapsedText = string.Format("{0}d:{1:00}h:{2:00}m:{3:00}s", ts.Days, ts.Hours, ts.Minutes, ts.Seconds);

                       ((SPActivitySummaryViewModel)this.DataContext).ElapsedTime = elapsedText;
                    }

                }
            }
            catch(Exception ex) { }
        }

        private void BtnExitJob_Click(object sender, RoutedEventArgs e)
        {
            // Stops the display first; the call below requires the main window's fraMain frame to
            // be showing a Home page.
            elapsedTimer.Stop();
            stpWatch.Stop();
            (((Application.Current.MainWindow as MainWindow).fraMain.Content as Home)).ExitJob(this.jName);
        }
    }
}
