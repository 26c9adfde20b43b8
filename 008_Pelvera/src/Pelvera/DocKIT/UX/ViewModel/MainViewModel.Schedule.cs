using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using QuanoVex;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The open job's schedule, shared by the settings page and the schedule view, and the
    /// personal sites whose admin rights the explorer granted for it.
    /// </summary>
    public partial class MainViewModel
    {
        private string _loadingMsg;

        /// <summary>The task settings the schedule view built; null until the job is scheduled.</summary>
        public ScheduleTaskSettings ScheduleTaskSetting { get; set; }
        public JobScheduleViewModel ScheduleViewModel { get; set; }
        public bool IsExpired { get; set; }
        /// <summary>Contexts of the personal sites the explorer made the signed-in user admin of.</summary>
        public List<SPOnlineClaimsContext> _userContextItems;

        public string LoadingMsg { get => _loadingMsg; set { _loadingMsg = value; OnPropertyChanged(); } }

        public void DisplayPopupMessage()
        {
            System.Windows.MessageBox.Show(PopMessage);
        }

        /// <summary>
        /// Takes back the site admin rights granted on each personal site, each through its own
        /// context; a failure is logged and the others are still revoked.
        /// </summary>
        public Task RevokePersonalSitePermissionAsync()
        {
            return Task.Run(() =>
            {
                if (_userContextItems == null)
                    return;
                foreach (SPOnlineClaimsContext context in _userContextItems)
                {
                    string errorMessage;
                    if (!context.Site.RevokeSiteAdminAccess(context.Web.Url, out errorMessage))
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(MainViewModel), nameof(RevokePersonalSitePermissionAsync), errorMessage);
                }
                _userContextItems = null;
            });
        }
    }
}
