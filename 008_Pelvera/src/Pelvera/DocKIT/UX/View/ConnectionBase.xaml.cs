using System;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The new job's page for an on-premises source and a SharePoint Online target: the job's
    /// details, the source and the target site, each connected on its own panel.
    /// </summary>
    public partial class ConnectionBase : Page
    {
        public ConnectionBase()
        {
            InitializeComponent();
            var spConnectionPanelViewModel = DataContext as SPConnectionPanelViewModel;
            jobDetails.DataContext = spConnectionPanelViewModel._jobDetailsViewModel;
            connectionPanel.DataContext = spConnectionPanelViewModel._spConnectionViewModel;
            // The panels report their results on this page's labels.
            sourceConnection.Tag = this;
            targetConnection.Tag = this;
        }

        /// <summary>The job details panel, under the names the new job screens read.</summary>
        public JobDetailsView JobDetailsControl => jobDetails;
        public JobDetailsView _jobDetailsPanel => jobDetails;

        /// <summary>
        /// Connects whichever site is not connected yet, then opens the explorer of the
        /// on-premises job.
        /// </summary>
        private async void btnNext_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var spConnectionPanelViewModel = DataContext as SPConnectionPanelViewModel;
                var spConnectionViewModel = spConnectionPanelViewModel._spConnectionViewModel;
                spConnectionViewModel.SourceErrorMsg = string.Empty;
                spConnectionViewModel.TargetErrorMsg = string.Empty;
                bool sourceConnected = spConnectionViewModel._spContext != null || await sourceConnection.ConnectSourceSharePoint(this);
                bool targetConnected = sourceConnected && (spConnectionViewModel._context != null || await targetConnection.ConnectToTargetSharePoint(this));
                if (!targetConnected || !spConnectionViewModel.Validate())
                {
                    spConnectionPanelViewModel.IsUIEnableMode = true;
                    return;
                }
                spConnectionViewModel._settings.MigrationJobType = JobType.OnPremiseSharePoint;
                spConnectionViewModel._settings.MigrationJobUserType = JobUserType.Single;
                spConnectionViewModel.CreateOnPremisesExplorer();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ConnectionBase", "btnNext_Click", ex.Message);
            }
        }
    }
}
