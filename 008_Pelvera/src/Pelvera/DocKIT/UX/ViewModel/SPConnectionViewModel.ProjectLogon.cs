/*
 * Connects a project to its migration target or source, then switches the main window into its
 * logged-on layout. LogonToProject picks a path by migration type. The Office 365 and OneDrive
 * types show a credential dialog whose success callback validates the target, adopts the main view
 * model's settings and reads the site name from the discovery page, while on-premises connects the
 * source directly and builds its explorer. SaveProjectSettings copies the panel fields and the
 * live contexts' URLs into _settings, and CreateExplorer wraps _context and, when present,
 * _spContext in a new ExplorerViewModel. LogonToProject clears _context first, and the later steps
 * that read it fail while it is still null.
 */
namespace Pelvera.DocKIT.UX.ViewModel
{
    using System;
    using System.Collections.Generic;
    using System.Data.SQLite;
    using System.Linq;
    using System.Threading.Tasks;
    using System.Windows;
    using System.Xml.XPath;
    using Pelvera.DocKIT.Core;
    using Pelvera.DocKIT.Core.Logging;
    using Pelvera.DocKIT.Core.Settings;
    using Pelvera.DocKIT.Core.SharePoint;
    using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;
    public partial class SPConnectionViewModel : ViewModelBase
    {
    /// <summary>
    /// Returns true as soon as a credential dialog has been shown, before the user has signed in,
    /// so for those paths true means the dialog path was taken; for on-premises it is true only
    /// when ConnectSourceSP succeeded.
    /// </summary>
    async Task<bool> LogonToProject()
    {
        bool isConnected = false;
        CredentialDialog credentialdialog = null;
        try
        {
            // Drops the previous target context; until something sets it again,
            // SaveProjectSettings and CreateExplorer cannot read the target web.
            _context = null;
            if(TypeOfMigration == MigrationType.Office365)
            {
                // Set before the dialog opens so the finally block leaves the status bar and the
                // disabled panel as they are while the user signs in.
                isConnected = true;
                _settings.MigrationJobType = JobType.Move;
                // With no saved target profile the dialog gets an empty profile name and true as
                // its last argument; otherwise it gets the saved name and false.
                if (string.IsNullOrWhiteSpace(_settings.profileManager.TargetProfileName))
                    credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, "", true);
                else
                    credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, _settings.profileManager.TargetProfileName, false);

                credentialdialog.URLText = Resource.PathUrlText;
                // The callback is a local function declared below, so it shares credentialdialog
                // and isConnected with this call.
                credentialdialog.OnSuccess = () => OnLoginSuccess();
                ShowCredentialDialog(credentialdialog);
            }
            else if(TypeOfMigration == MigrationType.OneDrive && TypeOfUser == MigrationUserType.CurrentUser)
            {
                isConnected = true;
                _settings.MigrationJobType = JobType.OneDriveMigration;
                _settings.MigrationJobUserType = JobUserType.SingleUser;
                if (string.IsNullOrWhiteSpace(_settings.profileManager.TargetProfileName))
                    credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, "", true);
                else
                    credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, _settings.profileManager.TargetProfileName, false);

                credentialdialog.URLText = Resource.PathUrlText;
                credentialdialog.OnSuccess = () => OnLoginSuccessForOneDrive();
                ShowCredentialDialog(credentialdialog);
            }
            else if (TypeOfMigration == MigrationType.OneDrive && TypeOfUser == MigrationUserType.MultipleUsers)
            {
                isConnected = true;
                _settings.MigrationJobType = JobType.OneDriveMigration;
                _settings.MigrationJobUserType = JobUserType.MultipleUsers;
                if (string.IsNullOrWhiteSpace(_settings.profileManager.TargetProfileName))
                    credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, "", true);
                else
                    credentialdialog = new CredentialDialog(SPSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.TargetAuthenticationMode, MigrationEnvironmentTypes.Target, _settings.profileManager.TargetProfileName, false);

                credentialdialog.URLText = Resource.PathUrlText;
                credentialdialog.OnSuccess = () => OnLoginSuccessForMultiOneDrive();
                ShowCredentialDialog(credentialdialog);
            }
            else if (TypeOfMigration == MigrationType.SPOnPremises)
            {
                // No dialog on this path: the result depends on the awaited source connection, and
                // a false result leaves isConnected false so the finally block restores the UI.
                if (await ConnectSourceSP())
                {
                    isConnected = true;
                    _settings.MigrationJobType = JobType.SPOnPremises;
                    _settings.MigrationJobUserType = JobUserType.SingleUser;                    
                    CreateOnPremisesExplorer();                    
                }
            }
        }
        catch (Exception ex)
        {
            // The exception is logged and swallowed, so the caller sees false unless isConnected
            // had already been set before it was thrown.
            LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), string.Empty, "LogonToProject", ex.Message);
        }
        finally
        {
            // Runs only when no branch set isConnected: it clears the status text, hides the
            // status bar and re-enables the connection panel so the user can try again.
            if(!isConnected)
            {
                _mainViewModel.StatusText = string.Empty;
                _mainViewModel.StatusBarVisiblity = Visibility.Collapsed;
                _spConnectionPanelViewModel.IsUIEnableMode = true;
            }
        }
        return isConnected;

        // Writes to isConnected here change only the captured local, so once LogonToProject has
        // returned they no longer affect its result. The dialog is closed and true is returned
        // whether or not ValidateTarget accepted the target.
        async Task<bool> OnLoginSuccess()
        {
            if (await ValidateTarget(credentialdialog))
            {
                // From here on _settings refers to the main view model's settings object, which
                // SaveProjectSettings and CreateExplorer later fill in and pass on.
                _settings = _mainViewModel._settings;
                isConnected = true;
                await LoadSPSiteTree();
            }
            credentialdialog.Close();
            return true;
        }

        // Body matches OnLoginSuccess; the branch that wires it up has already set the OneDrive
        // job type and single-user type.
        async Task<bool> OnLoginSuccessForOneDrive()
        {
            if (await ValidateTarget(credentialdialog))
            {
                _settings = _mainViewModel._settings;
                isConnected = true;
                await LoadSPSiteTree();
            }
            credentialdialog.Close();
            return true;
        }
        // Same steps again, reached from the branch that set the multiple-users OneDrive type.
        async Task<bool> OnLoginSuccessForMultiOneDrive()
        {
            if (await ValidateTarget(credentialdialog))
            {
                _settings = _mainViewModel._settings;
                isConnected = true;
                await LoadSPSiteTree();
            }
            credentialdialog.Close();
            return true;
        }
    }
    public async Task SaveProjectSettings()
    {
        try
        {
            // Trim throws on a null project name; the catch below then logs it, and none of the
            // layout changes that follow are applied.
            _settings.Name = _spConnectionPanelViewModel.projectName.Trim();
            _settings.Description = _spConnectionPanelViewModel.projectDescription;
            _settings.Category = _spConnectionPanelViewModel.projectCategory;            
            // Read from the live target web, so _context must be set; the source fields are filled
            // only when an on-premises source context exists.
            _settings.Url = _context.Web.Url;
            _settings.SiteName = _mainViewModel.SPSiteName;            
            if (_spContext != null)
            {
                _settings.SourceUrl = _spContext.Web.Url;
                _settings.SourceSiteName = _spContext.Web.Title;                
            }
            
            // Azure storage name and account key are copied from the panel as they were entered.
            _settings.AzureStorage.StorageName = _spConnectionPanelViewModel.azureBlobName;
            _settings.AzureStorage.AccountKey = _spConnectionPanelViewModel.azureAccountKey;            

            // Hides the connection panel and shows the explorer panes, arrows, splitter and status
            // areas of the logged-on layout.
            _mainViewModel.SPConnectionVisiblity = Visibility.Collapsed;
            _mainViewModel.ProjectLoginState = MainViewModel.ProjectState.LoggedOn;
            _mainViewModel.BCVisiblity = Visibility.Visible;
            _mainViewModel.SPListViewVisiblity = Visibility.Visible;
            _mainViewModel.SPArrows = Visibility.Visible;
            _mainViewModel.SPSplitterVisibility = Visibility.Visible;
            _mainViewModel.FSColumnDefinition = 355;
            _mainViewModel.BDRFileSystemVisiblitiy = Visibility.Visible;
            _mainViewModel.AzureUploadIconVisiblity = Visibility.Visible;
            _mainViewModel.BDRFSStatusVisiblity = Visibility.Visible;
            _mainViewModel.bdrSPStatusVisiblity = Visibility.Visible;
            // The source cache list is reset to empty before ReadExplorerCache is awaited.
            _mainViewModel.SourceCacheItems = new List<SourceCache>();
            _mainViewModel.ucrSharePoint = Visibility.Visible;
            await _mainViewModel.ReadExplorerCache();
        
        }
        catch (Exception ex)
        {
            LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "SaveProjectSettings", "Save Project", ex.Message);
        }
    }
    async Task LoadSPSiteTree()
    {
        try
        {
            // Fetches the site's discovery page under _vti_bin, relative to the current web URL.
            var spSiteXDoc = await _context.GetDocumentAsync(_context.Web.Url + "/_vti_bin/spsdisco.aspx", true);
        
            // Each discoveryRef overwrites the same three properties, so with several entries the
            // last one wins and with none they keep their earlier values. A missing siteName or
            // ref attribute makes SelectSingleNode return null, and the resulting exception is
            // logged with the earlier entries already applied.
            foreach (XPathNavigator spNav in spSiteXDoc.CreateNavigator().Select("disco/discoveryRef", SPOnlineClaimsContext.DefaultNamespaces))
            {
                string spSiteName = spNav.SelectSingleNode("@siteName", SPOnlineClaimsContext.DefaultNamespaces).Value;
                string spListUrl = spNav.SelectSingleNode("@ref", SPOnlineClaimsContext.DefaultNamespaces).Value;
                _mainViewModel.SPSiteName = spSiteName;
                _mainViewModel.SPListUrl = spListUrl;
                _mainViewModel.EndOfSPPath = spSiteName;
            }
        }
        catch(Exception ex)
        {
            LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "LoadSPSiteTree", "Load Sp Site Tree", ex.Message);
        }
    }

    /// <summary>
    /// The ExplorerViewModel is constructed on the UI thread, and awaiting the dispatcher operation
    /// ensures it exists before its properties are set here. Errors are not caught, so a null
    /// _context throws to the caller.
    /// </summary>
    public async Task<ExplorerViewModel> CreateExplorer()
    {
        var spContextContainer = new SPContextContainer();
        spContextContainer._currentContext = this._context;

        ExplorerViewModel explorerViewModel = null;
        await Application.Current.Dispatcher.BeginInvoke((Action)(() =>
        {
            explorerViewModel = new ExplorerViewModel();
        }));
        explorerViewModel.mainViewModel = this._mainViewModel;
        explorerViewModel._spContextContainer = spContextContainer;
        explorerViewModel._projectSettings = _settings;
        explorerViewModel.SiteName = _settings.SiteName;
        explorerViewModel.Url = _settings.Url;            
        // The metadata list view model, when present, is pointed at the same settings object as
        // the new explorer.
        if (_mainViewModel.MetadataListViewModel != null)
            _mainViewModel.MetadataListViewModel._settings = _settings;
        _mainViewModel.ExplorerViewModel = explorerViewModel;

        explorerViewModel.CurrentSiteUrl = _context.Web.Url;
        // The target is recorded with JobType.Move, whatever job type the project uses.
        await _mainViewModel.AddRecentSite(JobType.Move, _context.Web.Url, _context.Web.Title);
        // Only an on-premises source context adds a source to the container and a second
        // recent-site entry.
        if(_spContext != null)
        {
            spContextContainer._spContext = _spContext;
            explorerViewModel.SourceSiteName = _spContext.Web.Title;
            explorerViewModel.SourceUrl = _spContext.Web.Url;
            await _mainViewModel.AddRecentSite(JobType.SPOnPremises, _spContext.Web.Url, _spContext.Web.Title);
        }            
        return explorerViewModel;
    }
    /// <summary>
    /// Creates both view models in a single dispatcher call on the UI thread and hands them to the
    /// main view model, replacing any earlier instances.
    /// </summary>
    private async Task CallPHJobs()
    {
        await Application.Current.Dispatcher.BeginInvoke((Action)(() =>
        {
            BCViewModel11 bcvm11 = new BCViewModel11();
            MetadataMapperViewModel mmvm11 = new MetadataMapperViewModel();

            _mainViewModel.BCViewModel11 = bcvm11;
            _mainViewModel.MetaDataMapperViewModel = mmvm11;
        }));
    }
}
}
