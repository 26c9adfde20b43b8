/*
 * Verifies SharePoint access and rebuilds the explorer screen after a connection is made.
 * VerifyCredentialsInternalAsync checks the target through ValidateTarget, sorts the connected
 * web's template into a user type on the main view model, and accepts only tenant admins.
 * VerifyOnlineCredentialsInternalAsync sets the shared _context field, and GetSPContext sets
 * _spContext from whatever the user enters in a credential dialog shown on the UI thread.
 * UpdateMainApp runs on the dispatcher. It swaps in a new Explorer, fills its source and target
 * panes for the job type using _context, loads the migration stages and then raises
 * OnMainAppUpdated.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;
using static Pelvera.DocKIT.Core.Logging.LogService;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPConnectionViewModel : ViewModelBase
    {
        /// <summary>
        /// Returns true only when ValidateTarget succeeds and the web template matches the tenant
        /// admin resource. It reads _context.Web, so _context must hold a loaded web once
        /// ValidateTarget returns true.
        /// </summary>
        private async Task<bool> VerifyCredentialsInternalAsync(CredentialDialog credentialDialog)
        {
            try
            {
                var result = await ValidateTarget(credentialDialog);
                if (result)
                {
                    // Uses an ordinal, case-sensitive comparison, so any template that matches
                    // neither resource exactly, null included, becomes OTHER.
                    var userType = _context.Web.WebTemplate;
                    if (string.Equals(userType, UxResources.WebTenantAdmin))
                    {
                        _mainViewModel.UserType = MainViewModel.SiteUserType.TENANTADMIN;
                    }
                    else if (string.Equals(userType, UxResources.WebPersonal))
                    {
                        _mainViewModel.UserType = MainViewModel.SiteUserType.PERSONAL;
                    }
                    else
                    {
                        _mainViewModel.UserType = MainViewModel.SiteUserType.OTHER;
                    }

                    // PERSONAL and OTHER are both rejected here with a message, but UserType keeps
                    // the value assigned above.
                    if (_mainViewModel.UserType != MainViewModel.SiteUserType.TENANTADMIN)
                    {
                        SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(String.Format(UxResources.LabelNoTenantAdminAccess));
                        return false;
                    }

                    // The site is added to the recent list only after the tenant admin check
                    // passes.
                    await _mainViewModel.AddRecentSite(JobType.FileShareOnlineSharepoint, _context.Web.Url, _context.Web.Title);
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                // The exception is logged under a new Guid and then swallowed, so the method falls
                // through to return false and this path shows the user no message.
                ActiveLogWriter.WriteError(Guid.NewGuid(), UxResources.LogSourceNameSpConnectionViewModel, UxResources.LogMessageItem, ex.Message);
            }

            return false;
        }

        /// <summary>
        /// On success this overwrites the shared _context used later by UpdateMainApp. On failure
        /// _context is left unchanged, the error is logged with Guid.Empty, and the user sees a
        /// message that includes SPSiteConnectionUrl.
        /// </summary>
        private async Task<bool> VerifyOnlineCredentialsInternalAsync()
        {
            try
            {
                _context = await SPOnlineClaimsContext.CreateContextAsync(SPSiteConnectionUrl, true);
                return true;
            }
            catch (Exception ex)
            {
                ActiveLogWriter.WriteError(Guid.Empty, UxResources.LogSourceNameSpConnectionViewModel, UxResources.LogActionVerifyOnlineCredentials, ex.Message);
                SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(string.Format(UxResources.LabelOnlineUserValidationError, SPSiteConnectionUrl));
            }
            return false;
        }

        /// <summary>
        /// Returns null when the user cancels the dialog. Otherwise it returns whatever
        /// SPClaimsContext.CreateContextAsync produced, and also stores that value in _spContext.
        /// </summary>
        public async Task<SPClaimsContext> GetSPContext(string sourceUrl, bool showMessage = false)
        {
            string userName = string.Empty, password = string.Empty;
            ICredentials credentials = null;
            CookieContainer cookies = null;

            // The dialog has to be created and shown on the UI thread. The lambda passes the
            // results out through the captured locals, and because InvokeAsync is awaited those
            // locals are set before the code below reads them.
            var credentialResult = await System.Windows.Application.Current.Dispatcher.InvokeAsync(() =>
            {
                var credentialdialog = new CredentialDialog(sourceUrl, _settings.MigrationJobType);
                // Fills in the user name from the saved source site settings, but only when it is
                // not blank.
                if (_settings != null && _settings.SourceSite != null && _settings.SourceSite != null && !String.IsNullOrWhiteSpace(_settings.SourceSite.UserName))
                {
                    credentialdialog._domainUserName = _settings.SourceSite.UserName;
                }
                // Only a true dialog result copies the credentials, cookies, user name and
                // password out. Any other result makes the lambda return false.
                if ((bool)credentialdialog.ShowDialog())
                {
                    credentials = credentialdialog.Credentials;
                    cookies = credentialdialog.Cookies;
                    userName = credentialdialog._userName;
                    password = credentialdialog.password;
                    return true;
                }
                return false;
            });

            // On cancel a warning is logged and null is returned, without touching _spContext,
            // _connectedUserName or the stored profiles.
            if (!credentialResult)
            {
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, UxResources.LogSourceNameSpConnectionViewModel, UxResources.LogActionCredentialFailure, UxResources.UserCancelledLogin, Pelvera.DocKIT.Core.Product.Project.SourceUrl);
                return null;
            }

            // When the dialog supplied cookies they take precedence, and the credentials are not
            // used.
            if (cookies != null)
            {
                _spContext = await SPClaimsContext.CreateContextAsync(sourceUrl, cookies);
            }

            else
            {
                _spContext = await SPClaimsContext.CreateContextAsync(sourceUrl, credentials);
            }


            // The message appears only when the caller asks for it and no context was created.
            if (showMessage)
            {
                if (_spContext == null)
                {
                    SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(String.Format(UxResources.LabelNotSharepointAccount, sourceUrl));
                }
            }

            // These lines run whether or not a context was created, so the user name and the
            // profile are recorded even when _spContext is null.
            _connectedUserName = userName;
            ProfileManagerBase.AddProfile(userName, password);

            return _spContext;
        }

        /// <summary>
        /// Queues the rebuild on the UI dispatcher and completes once that queued action has
        /// finished.
        /// </summary>
        internal async Task UpdateMainApp(ExplorerViewModel explorerViewModel)
        {
            await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                try
                {
                    // Both casts use as, so an unexpected window or frame content leads to an
                    // exception inside the try, which is logged.
                    var mainWindow = System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow;
                    var mainPage = mainWindow.MainFrame.Content as MainPage;
                    mainPage.BackButton.Visibility = Visibility.Visible;
                    mainPage.btnCancel.Visibility = Visibility.Collapsed;

                    // Carries the old explorer tree's selected tab over to the new view. It falls
                    // back to index 0 when any link in the chain is null.
                    var selectedIndex = 0;
                    if (mainPage._mainViewModel != null)
                    {
                        if (mainPage._mainViewModel.ExplorerView != null)
                        {
                            if (mainPage._mainViewModel.ExplorerView.ExplorerTree != null)
                            {
                                selectedIndex = mainPage._mainViewModel.ExplorerView.ExplorerTree.SelectedIndex;
                            }
                        }
                    }

                    // A new Explorer replaces the old one. The given view model is then assigned
                    // to the main view model, to the view's field and to its DataContext.
                    var explorerView = new Explorer();
                    _mainViewModel.ExplorerView = null;
                    _mainViewModel.ExplorerView = explorerView;
                    _mainViewModel.ExplorerView.ExplorerTree.SelectedIndex = selectedIndex;
                    explorerView.MigrateTabHome.Visibility = Visibility.Collapsed;
                    explorerView._explorerViewModel = null;
                    explorerView.DataContext = null;

                    _mainViewModel.ExplorerViewModel = explorerView._explorerViewModel = explorerViewModel;
                    explorerView.DataContext = explorerViewModel;

                    // Metadata tabs are hidden for the two online SharePoint job types. For
                    // example, SharepointOnlineSharepoint gives Collapsed, while
                    // FileShareToFileShare gives Visible.
                    var tabVisibility = this._settings.MigrationJobType == JobType.FileShareOnlineSharepoint ||
                                   this._settings.MigrationJobType == JobType.SharepointOnlineSharepoint ? Visibility.Collapsed : Visibility.Visible;
                    explorerViewModel.MetadataTabVisibility = tabVisibility;
                    explorerViewModel.CMMetadataVisibility = tabVisibility;

                    // With a job selected, navigation happens only when the tab panel already
                    // shows an Explorer. With no job selected, it always navigates.
                    if (_isJobSelected)
                    {
                        if (mainPage.TabPanel.Content is Explorer)
                        {
                            mainPage._mainViewModel.TabHeader = this._settings.Name;
                            mainPage.TabPanel.Navigate(explorerView);
                        }
                    }
                    else if (!_isJobSelected)
                    {
                        mainPage._mainViewModel.TabHeader = this._settings.Name;
                        mainPage.TabPanel.Navigate(explorerView);
                    }

                    var stages = new List<string>();
                    // Both file share job types use a file share explorer as the source and a
                    // SharePoint explorer as the target. The target receives the source's view
                    // model.
                    if (this._settings.MigrationJobType == JobType.FileShareOnlineSharepoint || this._settings.MigrationJobType == JobType.FileShareToFileShare)
                    {
                        FileShareExplorer fileShareExplorer = new FileShareExplorer();
                        fileShareExplorer._mainViewModel = this._mainViewModel;
                        fileShareExplorer.Load();
                        // Clearing before inserting at index 0 leaves each pane with exactly one
                        // child.
                        if (explorerView.SourceList.Children.Count > 0)
                        {
                            explorerView.SourceList.Children.Clear();
                        }
                        explorerView.SourceList.Children.Insert(0, fileShareExplorer);

                        var spExplorer = new SharePointExplorer();
                        spExplorer._mainViewModel = this._mainViewModel;
                        spExplorer._sourceViewModel = fileShareExplorer._fileShareVM;
                        SharePointExplorerViewModel viewModel = new SharePointExplorerViewModel();
                        spExplorer.DataContext = viewModel;
                        if (explorerView.TargetList.Children.Count > 0)
                        {
                            explorerView.TargetList.Children.Clear();
                        }
                        explorerView.TargetList.Children.Insert(0, spExplorer);
                        // The OneDrive checkbox and LoadOneDrive apply only to
                        // FileShareOnlineSharepoint with multiple users. Every other case here
                        // loads the target with Load against _context as Office365.
                        if (this._settings.MigrationJobType == JobType.FileShareOnlineSharepoint && this._settings.MigrationJobUserType == JobUserType.MultipleUsers)
                        {
                            explorerView.OneDriveCheckbox.Visibility = Visibility.Visible;
                            spExplorer.LoadOneDrive(_context, SharePointExplorerCategory.Office365);
                        }
                        else
                        {
                            explorerView.OneDriveCheckbox.Visibility = Visibility.Collapsed;
                            spExplorer.Load(_context, SharePointExplorerCategory.Office365);
                        }
                    }
                    else if (this._settings.MigrationJobType == JobType.SharepointOnlineSharepoint)
                    {
                        // For SharePoint to SharePoint both panes are SharePoint explorers loaded
                        // from _context. The source, with its connect button hidden, shares the
                        // explorer view model's context container and loads as OnPremises, while
                        // the target loads as Office365. Any other job type leaves both panes
                        // untouched.
                        explorerView.MigrateContents.Visibility = Visibility.Collapsed;

                        var spDirExporterControl = new SharePointExplorer();
                        spDirExporterControl.ExplorerToolbar.ConnectButton.Visibility = Visibility.Collapsed;
                        spDirExporterControl._mainViewModel = this._mainViewModel;
                        SharePointExplorerViewModel sourceViewModel = new SharePointExplorerViewModel();
                        sourceViewModel._spContextContainer = explorerViewModel._spContextContainer;
                        spDirExporterControl.DataContext = sourceViewModel;
                        if (explorerView.SourceList.Children.Count > 0)
                        {
                            explorerView.SourceList.Children.Clear();
                        }
                        explorerView.SourceList.Children.Insert(0, spDirExporterControl);
                        spDirExporterControl.Load(_context, SharePointExplorerCategory.OnPremises);

                        var spExplorer = new SharePointExplorer();
                        spExplorer._mainViewModel = this._mainViewModel;
                        SharePointExplorerViewModel viewModel = new SharePointExplorerViewModel();
                        spExplorer.DataContext = viewModel;
                        if (explorerView.TargetList.Children.Count > 0)
                        {
                            explorerView.TargetList.Children.Clear();
                        }
                        explorerView.TargetList.Children.Insert(0, spExplorer);
                        spExplorer.Load(_context, SharePointExplorerCategory.Office365);
                    }

                    // With no job selected, stages and settings are always reloaded. With a job
                    // selected, LoadFinalSettings runs first and the stages are reloaded only when
                    // an Explorer is showing.
                    if (!this._isJobSelected)
                    {
                        stages = this._mainViewModel.GetStages();
                        this._mainViewModel.LoadSettings();
                        mainPage.MigrationActionList.load(this._settings, stages);
                        mainPage.MigrationActionList.ChangeSize();
                    }
                    else if (this._isJobSelected)
                    {
                        this.LoadFinalSettings();
                        if (mainPage.TabPanel.Content is Explorer)
                        {
                            stages = this._mainViewModel.GetStages();
                            this._mainViewModel.LoadSettings();
                            mainPage.MigrationActionList.load(this._settings, stages);
                            mainPage.MigrationActionList.ChangeSize();
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any failure during the rebuild is logged under a new Guid and then
                    // swallowed.
                    ActiveLogWriter.WriteError(Guid.NewGuid(), UxResources.LogSourceNameSpConnectionViewModel, UxResources.LogActionUpdateMainApp, ex.Message);
                }

                // Called after the try/catch, so it runs even when the rebuild failed partway.
                OnMainAppUpdated();
            }));
        }
    }
}
