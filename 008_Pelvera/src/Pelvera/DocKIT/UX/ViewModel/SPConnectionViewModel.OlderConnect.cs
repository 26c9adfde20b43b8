/*
 * Starts a connection for the chosen migration type, then prepares the explorer view and the list
 * of recently used sites. For Office 365 and both OneDrive cases, MigrateToSPOnlineOld records the
 * job type, builds a credential dialog and attaches a callback. That callback validates the
 * target, takes over the main view model's settings and sets the menu and connection tab by
 * licence state on the UI thread. For on-premises it connects the source directly and then either
 * builds an explorer or sets up the migration panel. The explorer initializers copy and load the
 * client context and hand it to the main view model's explorer before loading properties, while
 * AddOrUpdateO365RecentInfo moves the current web URL to the end of the recent Office 365 list.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Security;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using System.Web;
using SPUIManagement.Wizards.Views;
using MessageBoxImage = System.Windows.MessageBoxImage;
using MessageBoxButton = System.Windows.MessageBoxButton;
using MessageBox = System.Windows.MessageBox;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Represents View Model that is responsible to Balance all UI activity in the SP Connection Panel
    /// </summary>
    public partial class SPConnectionViewModel : ViewModelBase
    {
        /// <summary>
        /// Runs at most one branch, chosen by TypeOfMigration and TypeOfUser. A combination that
        /// matches no branch does nothing but reach the finally block with isConnected still false.
        /// The flag is first stored in the field of the same name, where other members of the class
        /// can read it.
        /// </summary>
        public async Task MigrateToSPOnlineOld(bool isExplorerLoadNeeded)
        {
            this.isExplorerLoadNeeded = isExplorerLoadNeeded;

            // Decides in the finally block whether to undo the busy UI state. It stays false on an
            // exception thrown before a branch sets it, on a failed on-premises connection and for
            // an unmatched migration type.
            bool isConnected = false;
            // Clears the previous client context at the start of every connection attempt.
            _context = null;
            try
            {
                if (TypeOfMigration == MigrationType.Office365)
                {
                    // Set before the dialog is shown, so for this branch the finally block leaves
                    // the status bar and the panel's enabled mode as they are, whether or not the
                    // credentials are later validated.
                    isConnected = true;

                    // Written to the current settings object; the success callback later points
                    // _settings at the main view model's settings instead.
                    _settings.MigrationJobType = JobType.SPOnline;

                    CredentialDialog credentialdialog = null;
                    // With no target profile name (null, empty or whitespace), the dialog gets an
                    // empty name and true as its last argument; otherwise it gets the stored name
                    // and false.
                    if (string.IsNullOrWhiteSpace(_settings.profileManager.TargetProfileName))
                        credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, "", true);
                    else
                        credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, _settings.profileManager.TargetProfileName, false);

                    credentialdialog.URLText = Dockit365Constants.SPOnlineInvalidUrl;

                    // The using block ends as soon as ShowCredentialDialog returns, yet
                    // GetSuccess keeps a reference to the dialog. Any change here must keep the
                    // dialog usable when OnSuccess fires.
                    using (credentialdialog)
                    {
                        #region OnSuceess

                        // Runs when the dialog reports success. It awaits ValidateTarget and
                        // returns that result to the dialog; only on true does it adopt the main
                        // view model's settings and update the UI by licence state.
                        async Task<bool> GetSuccess()
                        {
                            bool isSuccess = await ValidateTarget(credentialdialog);

                            if (isSuccess)
                            {
                                // From here _settings refers to the main view model's settings
                                // object, so both view models share one instance after a
                                // successful validation.
                                _settings = _mainViewModel._settings;

                                // isConnected is read only by the finally block of
                                // MigrateToSPOnlineOld, so this assignment has an effect only if
                                // the callback runs before that block.
                                isConnected = true;

                                // Licence cases are checked in order: expired parameters take
                                // precedence over a pending notification, and every one of the
                                // three cases pins the panel.
                                if (_licenseManager.LicenseParametersValidity.ParametersExpired)
                                {
                                    // Awaiting the DispatcherOperation returned by BeginInvoke
                                    // waits until the queued UI-thread work has run, so the result
                                    // is returned only after the UI update.
                                    await _mainViewModel.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        _migrationCommand.UpdateExpiredUI();

                                        SPSiteConnectionTabControlVisibility = Visibility.Visible;
                                        IsPinned = true;
                                    }));
                                }
                                else if (_licenseManager.LicenseParametersValidity.ParameterNameNotify != null)
                                {
                                    await _mainViewModel.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        _migrationCommand.UpdateExpiredUI();

                                        // Differs from the expired case only by showing the
                                        // notification dialog after the expired UI update.
                                        OpenNotifyDialog();

                                        SPSiteConnectionTabControlVisibility = Visibility.Visible;
                                        IsPinned = true;
                                    }));
                                }
                                else
                                {
                                    // Licence valid with nothing to notify: the activity menu is
                                    // disabled and the connection tab is collapsed instead of
                                    // shown.
                                    await _mainViewModel.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        _migrationCommand.DisableActivityMenu();

                                        SPSiteConnectionTabControlVisibility = Visibility.Collapsed;
                                        IsPinned = true;
                                    }));
                                }
                            }

                            return isSuccess;
                        }

                        // Assigned before ShowCredentialDialog so the callback is in place
                        // whenever the dialog signals success.
                        credentialdialog.OnSuccess = GetSuccess;

                        #endregion

                        ShowCredentialDialog(credentialdialog);
                    }
                }
                else if (TypeOfMigration == MigrationType.OneDrive && TypeOfUser == MigrationUserType.CurrentUser)
                {
                    // Same flow as the Office 365 branch, except the job type is OneDrive and the
                    // user type is SingleUser.
                    isConnected = true;

                    _settings.MigrationJobType = JobType.OneDrive;
                    _settings.MigrationJobUserType = JobUserType.SingleUser;

                    CredentialDialog credentialdialog = null;
                    if (string.IsNullOrWhiteSpace(_settings.profileManager.TargetProfileName))
                        credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, "", true);
                    else
                        credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, _settings.profileManager.TargetProfileName, false);

                    credentialdialog.URLText = Dockit365Constants.SPOnlineInvalidUrl;

                    using (credentialdialog)
                    {
                        #region OnSuceess

                        // Same callback as in the Office 365 branch; any change to the licence
                        // handling there must be repeated here and in the MultipleUsers branch.
                        async Task<bool> GetSuccess()
                        {
                            bool isSuccess = await ValidateTarget(credentialdialog);

                            if (isSuccess)
                            {
                                _settings = _mainViewModel._settings;

                                isConnected = true;

                                if (_licenseManager.LicenseParametersValidity.ParametersExpired)
                                {
                                    await _mainViewModel.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        _migrationCommand.UpdateExpiredUI();

                                        SPSiteConnectionTabControlVisibility = Visibility.Visible;
                                        IsPinned = true;
                                    }));
                                }
                                else if (_licenseManager.LicenseParametersValidity.ParameterNameNotify != null)
                                {
                                    await _mainViewModel.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        _migrationCommand.UpdateExpiredUI();

                                        OpenNotifyDialog();

                                        SPSiteConnectionTabControlVisibility = Visibility.Visible;
                                        IsPinned = true;
                                    }));
                                }
                                else
                                {
                                    await _mainViewModel.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        _migrationCommand.DisableActivityMenu();

                                        SPSiteConnectionTabControlVisibility = Visibility.Collapsed;
                                        IsPinned = true;
                                    }));
                                }
                            }

                            return isSuccess;
                        }

                        credentialdialog.OnSuccess = GetSuccess;

                        #endregion

                        ShowCredentialDialog(credentialdialog);
                    }
                }
                else if (TypeOfMigration == MigrationType.OneDrive && TypeOfUser == MigrationUserType.MultipleUsers)
                {
                    // Same flow again, with OneDrive as the job type and MultipleUsers as the user
                    // type.
                    isConnected = true;

                    _settings.MigrationJobType = JobType.OneDrive;
                    _settings.MigrationJobUserType = JobUserType.MultipleUsers;

                    CredentialDialog credentialdialog = null;
                    if (string.IsNullOrWhiteSpace(_settings.profileManager.TargetProfileName))
                        credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, "", true);
                    else
                        credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, _settings.profileManager.TargetProfileName, false);

                    credentialdialog.URLText = Dockit365Constants.SPOnlineInvalidUrl;

                    using (credentialdialog)
                    {
                        #region OnSuceess

                        async Task<bool> GetSuccess()
                        {
                            bool isSuccess = await ValidateTarget(credentialdialog);

                            if (isSuccess)
                            {
                                _settings = _mainViewModel._settings;

                                isConnected = true;

                                if (_licenseManager.LicenseParametersValidity.ParametersExpired)
                                {
                                    await _mainViewModel.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        _migrationCommand.UpdateExpiredUI();

                                        SPSiteConnectionTabControlVisibility = Visibility.Visible;
                                        IsPinned = true;
                                    }));
                                }
                                else if (_licenseManager.LicenseParametersValidity.ParameterNameNotify != null)
                                {
                                    await _mainViewModel.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        _migrationCommand.UpdateExpiredUI();

                                        OpenNotifyDialog();

                                        SPSiteConnectionTabControlVisibility = Visibility.Visible;
                                        IsPinned = true;
                                    }));
                                }
                                else
                                {
                                    await _mainViewModel.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        _migrationCommand.DisableActivityMenu();

                                        SPSiteConnectionTabControlVisibility = Visibility.Collapsed;
                                        IsPinned = true;
                                    }));
                                }
                            }; return isSuccess;
                        }

                        credentialdialog.OnSuccess = GetSuccess;

                        #endregion

                        ShowCredentialDialog(credentialdialog);
                    }
                }
                else if (TypeOfMigration == MigrationType.SPOnPremises)
                {
                    bool isConnectionSuccess = false;
                    // Unlike the other branches, isConnected is set only after ConnectSourceSP
                    // returns true, so a failed source connection lets the finally block restore
                    // the UI.
                    isConnectionSuccess = await ConnectSourceSP();

                    if (isConnectionSuccess)
                    {

                        isConnected = true;

                        // Job settings are written only on success, so a failed connection leaves
                        // the previous job type and user type in place.
                        _settings.MigrationJobType = JobType.SPOnPremises;
                        _settings.MigrationJobUserType = JobUserType.SingleUser;

                        // Uses the parameter: builds the on-premises explorer when an explorer
                        // load is wanted, otherwise only sets up the migration panel.
                        if (isExplorerLoadNeeded)
                            CreateOnPremisesExplorer();
                        else
                            SetMigrationPanelUI();
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged and not rethrown, so a caller awaiting this method never
                // sees the failure; the finally block still runs afterwards.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), LabelConstants.ProcessFoldersException, nameof(MigrateToSPOnlineOld), ex.Message);
            }
            finally
            {
                if (!isConnected)
                {
                    _mainViewModel.StatusText = string.Empty;
                    _mainViewModel.StatusBarVisiblity = Visibility.Collapsed;
                    _spConnectionPanelViewModel.IsUIEnableMode = true;
                }
            }
        }

        /// <summary>
        /// Copies and loads the client context, then gives the explorer view model a new
        /// SPContextContainer holding _context before its properties are initialized. The finally
        /// block hides the status bar and re-enables the panel whether or not a step threw.
        /// </summary>
        async Task InitializeExplorer()
        {
            try
            {
                // _context is read for the container only after both awaits finish, so the
                // container holds whatever context those calls leave behind.
                await CopyContext();

                await LoadWebContext();

                ExplorerViewModel explorerViewModel = _mainViewModel.ExplorerViewModel;

                // A new container replaces any previous one on the explorer each time this runs.
                explorerViewModel._spContextContainer = new SPContextContainer();
                explorerViewModel._spContextContainer._currentContext = _context;
                await InitializePropertiesInExplorer();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), LabelConstants.ProcessFoldersException, nameof(InitializeExplorer), ex.Message);
            }
            finally
            {
                _mainViewModel.StatusText = string.Empty;
                _mainViewModel.StatusBarVisiblity = Visibility.Collapsed;
                _spConnectionPanelViewModel.IsUIEnableMode = true;
            }
        }

        /// <summary>
        /// This method is used to Initialize a OnPremises Explorer.
        /// </summary>
        async Task InitializeOnPremisesExplorer()
        {
            try
            {
                string url = _context.Web.Url;
                // Set before any awaited step, so the item type is in place even if a later step
                // throws.
                _mainViewModel.SPItemType = LabelConstants.BtnSetFolderAsSource;

                await CopyContext();

                await LoadWebContext();

                ExplorerViewModel explorerViewModel = _mainViewModel.ExplorerViewModel;
                SPContextContainer contextContainer = new SPContextContainer();
                contextContainer._currentContext = _context;

                // Replaces the OneDrive user list with a new empty list rather than null.
                _mainViewModel.OneDriveUsers = new List<OneDriveUsersModel>();

                // All explorer wiring below happens before InitializePropertiesInExplorer, which
                // is awaited last, so these values are set before that call starts.
                explorerViewModel.mainViewModel = _mainViewModel;
                explorerViewModel._spContextContainer = contextContainer;
                // The same _context serves as both the container's current context and the
                // explorer's online context.
                explorerViewModel._currentOnlineContext = _context;
                explorerViewModel._projectSettings = _settings;
                explorerViewModel.SiteName = _settings.SiteName;
                explorerViewModel.Url = _settings.Url;
                _mainViewModel.MetadataListViewModel._settings = _settings;
                // Assigns back the same instance that was read from the main view model above.
                _mainViewModel.ExplorerViewModel = explorerViewModel;
                explorerViewModel.CurrentSiteUrl = _context.Web.Url;
                explorerViewModel.IsFolderEnabled = false;
                explorerViewModel.IsLibraryEnabled = false;
                _mainViewModel.TabHeader = _spConnectionPanelViewModel.projectName;

                await InitializePropertiesInExplorer();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), LabelConstants.ProcessFoldersException, nameof(InitializeOnPremisesExplorer), ex.Message);
            }
            finally
            {
                _mainViewModel.StatusText = string.Empty;
                _mainViewModel.StatusBarVisiblity = Visibility.Collapsed;
                _spConnectionPanelViewModel.IsUIEnableMode = true;
            }
        }

        /// <summary>
        /// Moves the current web's URL to the end of the recent Office 365 list and rebuilds the
        /// autocomplete URLs from it. Example: with recent URLs [A, B, C] and the current web at B,
        /// B is removed and re-added, giving [A, C, B]; with the current web at D the list becomes
        /// [A, B, C, D]. Nothing changes when the main view model has no explorer.
        /// </summary>
        async Task AddOrUpdateO365RecentInfo()
        {
            // Read outside the try block, so an exception from this access is not caught by the
            // logging handler below.
            string recentUrl = _context.Web.Url;

            try
            {
                if (_mainViewModel.ExplorerViewModel != null)
                {
                    RecentItem recentItem = null;

                    // Matches are copied into a separate collection, so removing from the source
                    // list does not disturb this enumeration. The string comparison is ordinal and
                    // case-sensitive, so URLs that differ only in case count as different entries.
                    ObservableCollection<RecentItem> tempObCol = new ObservableCollection<RecentItem>(_spConnectionPanelViewModel.recentOffice365ListItems.Where(a => a.recentlistUrl == recentUrl));

                    // Removal happens only when exactly one entry matches; with two or more
                    // matches, all of them stay and the new entry is still added.
                    if (tempObCol.Count == 1)
                    {
                        foreach (RecentItem item in tempObCol)
                        {
                            // The recent list is changed on the UI thread through the application
                            // dispatcher, and each change is awaited before the next step.
                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                _spConnectionPanelViewModel.recentOffice365ListItems.Remove(item);
                            }));
                        }
                    }

                    recentItem = new RecentItem();

                    recentItem.recentlistName = _mainViewModel.SPSiteName;
                    recentItem.recentlistUrl = recentUrl;

                    // Entries added here are always marked as not Azure.
                    recentItem.recentAzureType = false;


                    // An empty URL is not added; a single existing entry with an empty URL is
                    // removed above and not replaced.
                    if (!string.IsNullOrEmpty(recentUrl))
                    {
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            _spConnectionPanelViewModel.recentOffice365ListItems.Add(recentItem);
                        }));
                    }

                    // Read after the awaited add, so the autocomplete list holds the current URL
                    // in its new last position.
                    IEnumerable<string> recentUrls = _spConnectionPanelViewModel.recentOffice365ListItems
                        .Select(a => a.recentlistUrl);

                    // ToList takes a snapshot, so later changes to the recent list do not reach
                    // recentAutocompleteItems until this method runs again.
                    _mainViewModel.recentAutocompleteItems = recentUrls.ToList();
                }
            }
            catch (Exception ex)
            {
                // Unlike the other handlers in this file, this one logs with Guid.Empty instead of
                // a new Guid.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LabelConstants.ProcessFoldersException,
                   nameof(AddOrUpdateO365RecentInfo), ex.Message);
            }
        }
    }
}
