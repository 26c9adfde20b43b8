using System;
using System.Collections.Generic;
using System.Windows;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPConnectionViewModel
    {
        /// <summary>The job's name, as typed on the connection panel.</summary>
        public string projectName => _spConnectionPanelViewModel?.projectName ?? string.Empty;

        /// <summary>The settings of the project being connected.</summary>
        public ProjectSettings _projectSettings => _settings;

        /// <summary>The target site's context, under the name the site migration options read.</summary>
        public SPOnlineClaimsContext _sptargetContext => _context;

        /// <summary>Whether the source's own files or several users' files are migrated.</summary>
        MigrationUserType _sourceTypeOfUser;
        public MigrationUserType SourceTypeOfUser
        {
            get { return _sourceTypeOfUser; }
            set { _sourceTypeOfUser = value; OnPropertyChanged("SourceTypeOfUser"); }
        }

        /// <summary>The user names signed in with, kept for the source site's settings.</summary>
        string _sourceUserName = string.Empty;
        string _targetUserName = string.Empty;
        string _connectedUserName = string.Empty;

        /// <summary>Whether the renaming rule templates are reloaded once the target explorer is built.</summary>
        bool fbd;

        /// <summary>An existing job is being edited rather than a new one connected.</summary>
        public bool _isJobSelected => _mainViewModel != null && _mainViewModel.ProjectLoginState == MainViewModel.ProjectState.EditMode;

        /// <summary>Raised once the main page shows the new explorer.</summary>
        public event EventHandler MainAppUpdated;

        void OnMainAppUpdated()
        {
            MainAppUpdated?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>SharePoint 2007 sites can't be a source: the same rule as the source connection panel.</summary>
        bool ValidateSp()
        {
            return _spContext.VersionFamily != SPVersionFamily.SharePoint2007;
        }

        /// <summary>The file share source's cached items belong to the previous connection.</summary>
        void ReadyForFileExplorerSrc()
        {
            _mainViewModel.SourceCacheItems = new List<SourceCache>();
        }

        /// <summary>The saved jobs are listed again before the new job's explorer opens.</summary>
        Task InitializeJobsAsync()
        {
            return Application.Current.Dispatcher.BeginInvoke((Action)(() => _mainViewModel.DashBoardVModel.EnumerateJobs())).Task;
        }

        /// <summary>The job's schedule is read by the settings screen when it opens; nothing is read before the explorer.</summary>
        Task InitializeSchedulesAsync()
        {
            return Task.CompletedTask;
        }

        /// <summary>The selected job's settings become the main view model's.</summary>
        public void LoadFinalSettings()
        {
            _mainViewModel._settings = _settings;
        }

        /// <summary>The user mapping screen lists its users again with the new connection.</summary>
        void RunUserMapping()
        {
            _mainViewModel.UserMappingVM.Load();
        }
    }
}
