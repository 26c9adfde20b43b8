/*
 * Connects this view model to a migration target or source and builds the explorer views for it.
 * Connect validates input, prepares the file-share source in the background and saves renaming
 * rules. It then picks a path by migration type: Office 365 and single-user OneDrive go through a
 * credential dialog and CreateOffice365Explorer, multi-user OneDrive goes through a credential
 * dialog and CreateContextExplorer, and on-premises SharePoint connects directly.
 * CreateContextExplorer passes _mainViewModel, _settings and _context to the explorer window and
 * fills its target grid with a new SharePoint explorer. LoadUsers reads the site's user list into
 * UserItems, and CreateContextExplorer, LoadUsers and Connect each log exceptions in a catch
 * instead of rethrowing them.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Text;
using System.Threading.Tasks;
using System.Windows;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPConnectionViewModel : ViewModelBase
    {
        /// <summary>
        /// Rebuilds the explorer view for a multi-user OneDrive connection from the context already
        /// held in _context, which supplies the site URL and is passed to the explorer's load call.
        /// Any exception is logged with a fresh id, and the method returns normally.
        /// </summary>
        private void CreateContextExplorer()
        {
            try
            {
                Explorer ex = _mainViewModel.ExplorerView;
                ExplorerViewModel exvm = ex.DataContext as ExplorerViewModel;
                // Library selection is turned on and folder selection off before any content
                // loads.
                exvm.IsFolderEnabled = false;
                exvm.IsLibraryEnabled = true;


                // Each connection starts with an empty OneDrive user list on the main view model.
                _mainViewModel.OneDriveUsers = new List<OneDriveUsersModel>();
                exvm.mainViewModel = _mainViewModel;
                exvm._projectSettings = _settings;
                exvm.SiteName = _settings.SiteName;
                exvm.Url = _settings.Url;
                // The metadata list view model may not exist yet, so it gets the settings only
                // when present.
                if (_mainViewModel.MetadataListViewModel != null)
                {
                    _mainViewModel.MetadataListViewModel._settings = _settings;
                }

                exvm.CurrentSiteUrl = _context.Web.Url;
                // The target panel is hidden; the new explorer goes into TargetExplorerGrid
                // instead.
                ex.TargetPanel.Visibility = Visibility.Collapsed;

                SharePointExplorer explorer = new SharePointExplorer();
                explorer._mainViewModel = _mainViewModel;

                // Only a FileShareExplorer in the first source slot supplies a source view model;
                // any other child leaves _sourceViewModel unset.
                FileShareExplorer sourceExplorer = ex.SourcePanel.Children[0] as FileShareExplorer;

                if (sourceExplorer != null)
                {
                    explorer._sourceViewModel = sourceExplorer._fileShareVM;
                }


                var viewModel = new SharePointExplorerViewModel();
                explorer.DataContext = viewModel;

                // Clearing first keeps exactly one explorer in the grid when connecting again,
                // with the new one at index 0.
                if (ex.TargetExplorerGrid.Children.Count > 0)
                {
                    ex.TargetExplorerGrid.Children.Clear();
                }
                ex.TargetExplorerGrid.Children.Insert(0, explorer);

                // Multi-user OneDrive shows the user picker, hides the metadata tab and loads
                // OneDrive content; every other job setting shows the metadata tab and loads the
                // site normally.
                if (_settings.MigrationJobType == JobType.OneDrive && _settings.MigrationJobUserType == JobUserType.Multiple)
                {
                    ex.SelectUserPanel.Visibility = Visibility.Visible;
                    exvm.MetadataTabVisibility = Visibility.Collapsed;
                    explorer.LoadOneDrive(_context, SharePointExplorerCategory.Office365);
                }
                else
                {
                    ex.SelectUserPanel.Visibility = Visibility.Collapsed;
                    exvm.MetadataTabVisibility = Visibility.Visible;
                    explorer.Load(_context, SharePointExplorerCategory.Office365);
                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resource.Method, Resource.MethodException, ex.Message);
            }
            finally
            {
                // When fbd is set, ClosedRenamingRuleConfig runs whether or not the body failed;
                // its task is not awaited, so this method can return before that work completes.
                if (fbd)
                {
                    ClosedRenamingRuleConfig();
                }
            }
        }

        #region Load Users

        /// <summary>
        /// Queues work on the UI dispatcher and completes once it has run: it finds MainPage in the
        /// main window and, if the first child of MigrationAppearence is a SiteMigrationSettings
        /// whose DataContext is a SiteMigrationSettingsViewModel, reloads its web templates.
        /// Nothing happens when that panel is empty or holds another type.
        /// </summary>
        private async Task ClosedRenamingRuleConfig()
        {
            await System.Windows.Application.Current.Dispatcher.BeginInvoke((Action)(() =>
            {
                var mainWindow = Application.Current.MainWindow as DockitMigrator.MainWindow;
                var mainPage = mainWindow.mainview.Content as MainPage;

                if (mainPage.MigrationAppearence.Children.Count > 0)
                {
                    var settings = mainPage.MigrationAppearence.Children[0] as SiteMigrationSettings;
                    if (settings != null && settings.DataContext != null)
                    {
                        var migrationVm = settings.DataContext as SiteMigrationSettingsViewModel;
                        if (migrationVm != null)
                        {
                            migrationVm.LoadWebTemplates();
                        }
                    }
                }
            }));
        }


        /// <summary>
        /// Fills UserItems from the site user information list of the given context, replacing the
        /// collection in a single assignment after the loop. If any read fails, such as a row
        /// lacking one of the six fields, the error is logged with an empty id and UserItems keeps
        /// its previous value.
        /// </summary>
        public void LoadUsers(SPOnlineClaimsContext context)
        {
            try
            {
                List<OneDriveUsersModel> users = new List<OneDriveUsersModel>();

                // The view has an empty query, so every row of the list comes back and all
                // filtering happens below.
                XPathNodeIterator listIterator = context.Web.SiteUserInfoList.GetItems(new StringBuilder("<View><Query></Query></View>"));

                foreach (XPathNavigator item in listIterator)
                {

                    string UserName = item.SelectSingleNode(Resource.FieldTitle, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string UserID = item.SelectSingleNode(Resource.FieldID, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string PrincipalType = item.SelectSingleNode(Resource.FieldPrincipalType, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string UserEmail = item.SelectSingleNode(Resource.FieldEMail, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string isSiteAdmin = item.SelectSingleNode(Resource.FieldIsSiteAdmin, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string UserAccountName = item.SelectSingleNode(Resource.FieldName, SPOnlineClaimsContext.DefaultNamespaces).Value;

                    // Keep only non-admin rows whose content type id begins with a person's, so
                    // groups are skipped; the admin flag comes as "false", so its casing is ignored.
                    if (string.Equals(isSiteAdmin.Trim(), Boolean.FalseString, StringComparison.InvariantCultureIgnoreCase) && PrincipalType.Trim().StartsWith(Resource.ValuePrincipalType, StringComparison.InvariantCultureIgnoreCase))
                    {
                        OneDriveUsersModel user = new OneDriveUsersModel();

                        // Values are trimmed before storing; PrincipalType and isSiteAdmin serve
                        // only the filter and are not kept.
                        user.UserName = UserName.Trim();
                        user.UserID = UserID.Trim();
                        user.UserEmail = UserEmail.Trim();
                        user.UserAccountName = UserAccountName.Trim();

                        users.Add(user);
                    }
                }

                UserItems = new ObservableCollection<OneDriveUsersModel>(users);


            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resource.LoadOneDrive, Resource.UsersException, ex.Message);
            }
        }
        #endregion

        #region Connect

        /// <summary>
        /// Entry point for the connect action. As async void it cannot be awaited, so callers see
        /// its outcome only through the explorer views it builds and the UI state set in finally.
        /// When Validate returns false nothing is attempted and the idle UI is restored.
        /// </summary>
        public async void Connect()
        {
            // Set only on a successful path; the finally block reads it to decide whether to
            // restore the idle UI. The dialog callbacks capture it, so it counts only if a
            // callback sets it before the finally runs.
            bool isConnected = false;

            try
            {
                if (Validate())
                {
                    // Source preparation runs on a thread-pool thread and finishes before the old
                    // context is dropped and the renaming rules are saved.
                    await Task.Run(() => ReadyForFileExplorerSrc());
                    _spContext = null;
                   await _mainViewModel.SaveRenamingRulesTemplate();
                 
                    if (TypeOfMigration == MigrationType.Office365)
                    {
                        // Office 365 site migration is recorded as a SharePoint job; the user type
                        // is left as it was.
                        _settings.MigrationJobType = JobType.SharePoint;
                        
                        var credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType);
                        try
                        {
                            // Runs when the dialog reports success: it validates the target and,
                            // if that passes, replaces this instance's _settings with the main
                            // view model's, marks the connection and builds the Office 365
                            // explorer. The dialog is closed either way and the callback always
                            // returns true.
                            credentialdialog.OnSuccess = async () =>
                            {
                                if (await ValidateTarget(credentialdialog) == true)
                                {
                                    _settings = _mainViewModel._settings;
                                    isConnected = true;
                                    CreateOffice365Explorer(credentialdialog);
                                }

                                credentialdialog.Close();
                                return true;
                            };
                            // OnSuccess is assigned before the dialog is shown, and the dialog is
                            // disposed in the finally once ShowCredentialDialog returns.
                            ShowCredentialDialog(credentialdialog);
                        }
                        finally
                        {
                            if (credentialdialog != null)
                            {
                                ((IDisposable)credentialdialog).Dispose();
                            }
                        }
                    }
                    else if (TypeOfMigration == MigrationType.OneDrive && TypeOfUser == MigrationUserType.CurrentUser)
                    {
                        _settings.MigrationJobType = JobType.OneDrive;
                        _settings.MigrationJobUserType = JobUserType.Single;

                        var credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType);
                        try
                        {
                            credentialdialog.OnSuccess = async () =>
                            {
                                // Single-user OneDrive checks the global site connection instead
                                // of the target, then builds the same Office 365 explorer.
                                if (await ValidateGlobalSiteConnection(credentialdialog) == true)
                                {
                                    _settings = _mainViewModel._settings;
                                    isConnected = true;
                                    CreateOffice365Explorer(credentialdialog);
                                }
                                credentialdialog.Close();
                                return true;
                            };
                            ShowCredentialDialog(credentialdialog);
                        }
                        finally
                        {
                            if (credentialdialog != null)
                            {
                                ((IDisposable)credentialdialog)?.Dispose();
                            }
                        }
                    }
                    else if (TypeOfMigration == MigrationType.OneDrive && TypeOfUser == MigrationUserType.MultipleUsers)
                    {
                        _settings.MigrationJobType = JobType.OneDrive;
                        _settings.MigrationJobUserType = JobUserType.Multiple;

                        var credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType);
                        try
                        {
                            credentialdialog.OnSuccess = async () =>
                            {
                                // Multi-user OneDrive verifies credentials and builds the context
                                // explorer, which shows the user picker for this job type.
                                if (await VerifyCredentialsInternalAsync(credentialdialog) == true)
                                {
                                    _settings = _mainViewModel._settings;
                                    isConnected = true;
                                    CreateContextExplorer();
                                }
                                credentialdialog.Close();
                                return true;
                            };
                            ShowCredentialDialog(credentialdialog);
                        }
                        finally
                        {
                            if (credentialdialog != null)
                            {
                                ((IDisposable)credentialdialog)?.Dispose();
                            }
                        }
                    }
                    else if (TypeOfMigration == MigrationType.SPOnPremises)
                    {
                        // On-premises sources connect without a credential dialog; the job type
                        // and source user name are stored only after ConnectSourceSP succeeds.
                        if (await ConnectSourceSP())
                        {
                            isConnected = true;
                            _settings.SourceSite.UserName = _sourceUserName;
                            _settings.MigrationJobType = JobType.OnPremiseSharePoint;
                            _settings.MigrationJobUserType = JobUserType.Single;
                            CreateOnPremisesExplorer();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Resource.Connect, Resource.Exception, ex.Message);
            }
            finally
            {
                // Any path that did not connect, including a failed Validate, a caught exception,
                // or a OneDrive user type matching neither branch, clears the status text, hides
                // the status bar and re-enables the connection panel.
                if (!isConnected)
                {
                    this._mainViewModel.StatusText = string.Empty;
                    this._mainViewModel.StatusBarVisiblity = Visibility.Collapsed;
                    _spConnectionPanelViewModel.IsUIEnableMode = true;
                }
            }
        }

        #endregion
    }
}
