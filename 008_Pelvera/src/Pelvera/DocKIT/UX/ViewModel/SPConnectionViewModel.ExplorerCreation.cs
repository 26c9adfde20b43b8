/*
 * Three async void entry points build an ExplorerViewModel for a connected site and hand it to the
 * main window, either through UpdateMainApp or, on the Office 365 path when a credential dialog is
 * given, through the explorer's NavigateToExplorer. Each path first awaits
 * InitializeSchedulesAsync and then InitializeJobsAsync, sets Product.Project to the shared
 * _settings, and links the explorer to _mainViewModel and the shared _context. Failures are logged
 * under an error code specific to each path and are not rethrown. Every finally block clears the
 * status text, hides the status bar and re-enables the connection panel, whether loading succeeded
 * or not.
 */
using System;
using System.Windows;
using System.Windows.Interop;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;
using Application = System.Windows.Forms.Application;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPConnectionViewModel : ViewModelBase
    {
        #region Methods

        /// <summary>  
        /// Method to Create online Client Explorer  
        /// </summary>  
        public async void CreateOffice365Explorer(View.CredentialDialog credentialDialog)
        {
            // Because the method is async void, callers cannot await it or observe its exceptions,
            // so this catch is the only place a failure is handled.
            try
            {
                await InitializeSchedulesAsync();
                await InitializeJobsAsync();
                Product.Project = _settings;

                ExplorerViewModel explorerViewModel = new ExplorerViewModel();
                explorerViewModel._projectSettings = _settings;
                // The site is stored as a recent Migration site before any navigation; if this
                // call throws, no explorer is shown and only the log entry remains.
                await _mainViewModel.AddRecentSite(JobType.Migration, _context.Web.Url, _context.Web.Title);
                explorerViewModel.mainViewModel = _mainViewModel;
                explorerViewModel._currentOnlineContext = _context;
                // With a dialog, the explorer navigates itself using that dialog; without one, the
                // main window is updated directly.
                if (credentialDialog != null)
                    await explorerViewModel.NavigateToExplorer(_context, credentialDialog);
                else
                    await UpdateMainApp(explorerViewModel);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Constants.ErrorEvents.ErrorEventWorkspace, ErrorCodes.ErrorCreateClientExplorer, new string[] { ex.Message });
            }
            finally
            {
                // This runs on success and on failure alike, so the UI is always released from its
                // busy state.
                _mainViewModel.StatusText = String.Empty;
                _mainViewModel.StatusBarVisiblity = System.Windows.Visibility.Collapsed;
                _spConnectionPanelViewModel.IsUIEnableMode = true;
            }
        }

        /// <summary>
        /// Method to Create Client Explorer
        /// </summary>
        public async void CreateOnlineExplorerLoad()
        {
            try
            {
                var url = _context.Web.Url;
                await InitializeSchedulesAsync();
                await InitializeJobsAsync();
                Product.Project = _settings;

                ExplorerViewModel explorerViewModel = new ExplorerViewModel();
                // The OneDrive user list is replaced with a new empty list, so nothing from an
                // earlier site carries over.
                _mainViewModel.OneDriveUsers = new System.Collections.Generic.List<OneDriveUsersModel>();
                await _mainViewModel.AddRecentSite(JobType.Migration, _context.Web.Url, _context.Web.Title);
                explorerViewModel.mainViewModel = _mainViewModel;
                explorerViewModel._projectSettings = _settings;
                _mainViewModel.TabHeader = _spConnectionPanelViewModel.projectName;

                // The explorer receives the same context twice, once wrapped in the container and
                // once directly as _currentOnlineContext.
                SPContextContainer spContainer = new SPContextContainer();
                spContainer._currentContext = _context;
                explorerViewModel._spContextContainer = spContainer;
                explorerViewModel._currentOnlineContext = _context;

                explorerViewModel.SiteName = _settings.SiteName;
                explorerViewModel.Url = _settings.Url;

                // The metadata view model may not exist yet; when it does, it is pointed at the
                // current settings.
                if (_mainViewModel.MetadataListViewModel != null)
                    _mainViewModel.MetadataListViewModel._settings = _settings;

                _mainViewModel.ExplorerViewModel = explorerViewModel;
                explorerViewModel.CurrentSiteUrl = _context.Web.Url;

                // In this load path, folder and library actions start disabled, and the metadata
                // tab and delete menu start hidden.
                explorerViewModel.IsFolderEnabled = false;
                explorerViewModel.IsLibraryEnabled = false;
                explorerViewModel.MetadataTabVisibility = Visibility.Collapsed;
                explorerViewModel.CMDeleteVisibility = Visibility.Collapsed;
                _mainViewModel.TabHeader = _spConnectionPanelViewModel.projectName;

                await UpdateMainApp(explorerViewModel);

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Constants.ErrorEvents.ErrorEventWorkspace, ErrorCodes.ErrorCreateSPOExplorer, new string[] { ex.Message });
            }
            finally
            {
                _mainViewModel.StatusText = String.Empty;
                _mainViewModel.StatusBarVisiblity = System.Windows.Visibility.Collapsed;
                _spConnectionPanelViewModel.IsUIEnableMode = true;
            }
        }

        /// <summary>
        /// Method for to Load Explorer
        /// </summary>
        public async void CreateOnPremisesExplorer()
        {
            try
            {
                await InitializeSchedulesAsync();
                await InitializeJobsAsync();
                // Unlike the other two paths, the explorer here comes from CreateExplorer, and
                // Product.Project is assigned only after the explorer is built.
                ExplorerViewModel explorerViewModel = await CreateExplorer();
                Product.Project = _settings;
                await UpdateMainApp(explorerViewModel);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Constants.ErrorEvents.ErrorEventWorkspace, ErrorCodes.ErrorCreateWorkspaceExplorer, new string[] { ex.Message });
            }
            finally
            {
                _mainViewModel.StatusText = String.Empty;
                _mainViewModel.StatusBarVisiblity = System.Windows.Visibility.Collapsed;
                _spConnectionPanelViewModel.IsUIEnableMode = true;
            }
        }

        #endregion
    }
}
