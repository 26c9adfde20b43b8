namespace DMSHome.Pages
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;

    /// <summary>
    /// The running jobs as the job list shows them: each run reporting to the running-jobs hub
    /// gets its summary views, keyed by job name, and the one of its kind is shown while it runs.
    /// </summary>
    public partial class Home
    {
        public Dictionary<string, ActivitySummaryView> SummaryView { get; } = new Dictionary<string, ActivitySummaryView>(StringComparer.InvariantCultureIgnoreCase);
        public Dictionary<string, SPActivitySummaryView> SPSummaryView { get; } = new Dictionary<string, SPActivitySummaryView>(StringComparer.InvariantCultureIgnoreCase);
        public Dictionary<string, UpdateSummaryView> UpdateSummaryView { get; } = new Dictionary<string, UpdateSummaryView>(StringComparer.InvariantCultureIgnoreCase);
        public Dictionary<string, CMPActivitySummaryView> CMPSummaryView { get; } = new Dictionary<string, CMPActivitySummaryView>(StringComparer.InvariantCultureIgnoreCase);

        /// <summary>Whether SharePoint runs report as content migrations (objects exported and imported).</summary>
        public bool IsCMP { get; set; }

        /// <summary>A job's runner has started: its summary views are made and the one of its kind is shown.</summary>
        public void AddRunnerUI(string taskName, string startTime)
        {
            SummaryView[taskName] = new ActivitySummaryView(taskName);
            SPSummaryView[taskName] = new SPActivitySummaryView(taskName);
            UpdateSummaryView[taskName] = new UpdateSummaryView(taskName);
            CMPSummaryView[taskName] = new CMPActivitySummaryView(taskName);

            JobListItem job = JobListItemCollection.FirstOrDefault(item => string.Equals(item.JobName, taskName, StringComparison.InvariantCultureIgnoreCase));
            string jobType = job == null ? string.Empty : job.JobType;
            Page page = jobType.StartsWith(Strings.SPMigrationText) ? (IsCMP ? (Page)CMPSummaryView[taskName] : SPSummaryView[taskName])
                : jobType.StartsWith(Strings.UpdateText) ? (Page)UpdateSummaryView[taskName]
                : SummaryView[taskName];
            txtPageHeader.Text = taskName + " " + startTime;
            headerRow.Height = new GridLength(50.0);
            pageHeader.Visibility = Visibility.Visible;
            workArea.Children.Clear();
            workArea.Children.Add(new Frame { Content = page, NavigationUIVisibility = System.Windows.Navigation.NavigationUIVisibility.Hidden });
        }

        /// <summary>A job's run has ended: its summary views are dropped.</summary>
        public void RemoveCompletedJob(string taskName)
        {
            SummaryView.Remove(taskName);
            SPSummaryView.Remove(taskName);
            UpdateSummaryView.Remove(taskName);
            CMPSummaryView.Remove(taskName);
        }
    }
}
