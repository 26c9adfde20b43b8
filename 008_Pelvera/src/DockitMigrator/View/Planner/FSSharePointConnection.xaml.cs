/*
 * Connects to a SharePoint site from a WPF page and lets the user pick a target list or site for
 * the next planning step. The login button runs StartConnection, which checks the site and user
 * boxes, builds a credential or a cookie container in GetLoginInfo, creates an SPClaimsContext and
 * swaps a SharePointExplorer into spConnectionProgressGrid. The Next button then branches on
 * PlanningForFS. ContinueFSPlanner resolves the selected list, gathers its required fields into
 * _mandatoryFields and navigates to FSPlanner. ContinueSinePlanner records whether the choice is
 * site or list level and navigates to SPInventory. Both hand this page object to the next page,
 * and the small visibility helpers switch the layout between the login, progress, error and
 * explorer states.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.XPlica;
using System.Net;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using System.DirectoryServices.AccountManagement;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Shapes;
using System.Web;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using static Pelvera.DocKIT.UX.ViewModel.SPConnectionViewModel;
using System.Windows.Ink;
using System.IO.IsolatedStorage;
using System.Security.Principal;
using System.Security.Cryptography.X509Certificates;
using System.Security;
using System.Windows.Threading;
using Pelvera.Windows.Application.Logging;
using Pelvera.DocKIT.UX.View;
using System.ComponentModel;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;

namespace DockitMigrator.View.Planner
{
    /// <summary>
    /// Interaction logic for FSSharePointConnection.xaml
    /// </summary>
    public partial class FSSharePointConnection : Page
    {
        #region Member Variables
        public Dictionary<string, long> _sourceSPCount;
        /// <summary>
        /// File system paths given to the constructor; they are passed unchanged to FSPlanner in
        /// ContinueFSPlanner.
        /// </summary>
        public List<string> _pathList;
        SPConnectionViewModel _connectModel;
        /// <summary>
        /// Created once per page and reused on every login; StartConnection wires it into each new
        /// Explorer and SharePointExplorer.
        /// </summary>
        MainViewModel _mainViewModel = new MainViewModel();
        /// <summary>
        /// Null until StartConnection gets a context; ConnectFSSharePointServer, ContinueFSPlanner
        /// and ContinueSinePlanner all read it.
        /// </summary>
        public SPClaimsContext _context;
        /// <summary>
        /// Resolved from the explorer selection when Next is clicked; ContinueSinePlanner treats
        /// null as site level, and ContinueFSPlanner treats null as a warning.
        /// </summary>
        public ISPListInfo _targetList;
        /// <summary>
        /// GetLoginInfo resets this to null on every login; when it is set again, StartConnection
        /// uses the cookie overload of CreateContextAsync instead of _credential.
        /// </summary>
        public CookieContainer Cookies;
        /// <summary>
        /// Set after the first load so that later Loaded events keep the user name the user typed
        /// instead of resetting it to the domain user.
        /// </summary>
        bool _initialize = false;

        private Explorer _explorer = new Explorer();
        private SharePointExplorer _sharePointExplorer;
        /// <summary>
        /// Defaults to true; chooses which planner Next opens and which captions are shown after
        /// connecting.
        /// </summary>
        bool _planningForFS = true;
        /// <summary>
        /// Taken from the site box at login; ContinueSinePlanner later replaces it with the
        /// selected item's site URL.
        /// </summary>
        string _targetUrl = string.Empty;
        bool _isO365 = false;
        ICredentials _credential;
        /// <summary>
        /// Defaults to site level; ContinueSinePlanner sets it together with ListName before
        /// navigating to the inventory page.
        /// </summary>
        bool _isSiteLevel = true;
        string _listName = string.Empty;
        #endregion

        #region Constructor
        /// <summary>
        /// The page keeps the given list by reference and does not copy it.
        /// </summary>
        public FSSharePointConnection(List<string> pathlist)
        {
            InitializeComponent();
            this._pathList = pathlist;
        }
        #endregion

        public bool PlanningForFS
        {
            get { return _planningForFS; }
            set { _planningForFS = value; }
        }

        private void okButton_Click(object sender, RoutedEventArgs e)
        {
        }

        public bool IsO365
        {
            get { return _isO365; }
            set { _isO365 = value; }
        }
        public string TargetUrl
        {
            get { return _targetUrl; }
            set { _targetUrl = value; }
        }
        public ICredentials Credential
        {
            get { return _credential; }
            set { _credential = value; }
        }

        public bool IsSiteLevel
        {
            get { return _isSiteLevel; }
            set { _isSiteLevel = value; }
        }
        public string ListName
        {
            get { return _listName; }
            set { _listName = value; }
        }

        /// <summary>
        /// StartConnection catches and logs its own errors; this handler covers only what escapes
        /// before it starts.
        /// </summary>
        private void loginButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                StartConnection();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.DOCKIT_MIGRATOR_LOG_CATEGORY, UXLocalizedResources.FSSharePointConnection_LoginButton_Click, ex.Message);
            }
        }

        #region Methods
        /// <summary>
        /// Runs the whole login sequence: show progress, validate, build login data, connect, then
        /// either show the explorer or show the failure view, and always hide the progress label at
        /// the end.
        /// </summary>
        async void StartConnection()
        {
            #region Connecting
            try
            {
                // Shows the progress label and hides the error grid before any validation or
                // network work begins.
                this.Dispatcher.Invoke(new Action(ConnetProgress), DispatcherPriority.Background);
                // Both the site and user boxes must be non-empty; otherwise only the
                // missing-fields view is shown.
                if (ValidFields())
                {
                    // GetLoginInfo sets _targetUrl, _credential and Cookies, and it logs its own
                    // failures, so the connection attempt continues with whatever values it
                    // managed to set.
                    await GetLoginInfo();
                    // Cookies are filled only by the two claims-based login modes (indexes 2 and
                    // 3); every other mode connects with the network credential.
                    if (this.Cookies == null)
                    {
                        this._context = await SPClaimsContext.CreateContextAsync(this._targetUrl, this._credential);
                    }
                    else
                    {
                        this._context = await SPClaimsContext.CreateContextAsync(this._targetUrl, this.Cookies);
                    }
                    if (this._context != null)
                    {
                        // IsO365 is recomputed on every successful login, so switching from an
                        // online site to an on-premises site clears it.
                        if (this._context.VersionFamily == SPVersionFamily.SharePointOnline)
                        {
                            IsO365 = true;
                        }
                        else
                        {
                            IsO365 = false;
                        }
                        // Fresh explorer objects and view models are built on every login, so the
                        // tree is always bound to the context just created.
                        this._explorer = new Explorer();
                        this._connectModel = new SPConnectionViewModel();
                        this._connectModel._spContext = this._context;
                        this._explorer._explorerViewModel.mainViewModel = this._mainViewModel;
                        this._mainViewModel.IsSourceExplorer = false;
                        this._mainViewModel.ExplorerView = this._explorer;
                        this._sharePointExplorer = new SharePointExplorer();
                        this._sharePointExplorer._mainViewModel = _mainViewModel;
                        SharePointExplorerViewModel viewmodel = new SharePointExplorerViewModel();
                        viewmodel._spContextContainer = new SPContextContainer();
                        viewmodel._spContextContainer._spContext = this._context;
                        this._sharePointExplorer.DataContext = viewmodel;
                        if (_planningForFS)
                        {
                            // The job type is set on the shared main view model's settings before
                            // the explorer loads.
                            this._sharePointExplorer._mainViewModel._settings.MigrationJobType = JobType.Share_Point_Site_Collection;
                        }
                        else
                        {
                            this._sharePointExplorer._mainViewModel._settings.MigrationJobType = JobType.Share_Point_Site_Collection;
                        }
                        // Clearing the grid first means the new explorer is its only child, and
                        // any tree from an earlier login is removed.
                        this.spConnectionProgressGrid.Children.Clear();
                        this.spConnectionProgressGrid.Children.Insert(0, this._sharePointExplorer);
                        // ConnectFSSharePointServer reads _context.Web, so it has to run after
                        // _context has been assigned above.
                        this.Dispatcher.Invoke(new Action(ConnectFSSharePointServer), DispatcherPriority.Background);
                        // In inventory mode Next acts as an OK button; the prompt text differs
                        // between the two modes.
                        if (!_planningForFS)
                        {
                            this.nextButton.Content = UXLocalizedResources.FSSharePointConnection_Click_Button_OK;
                            this.movingText.Text = UXLocalizedResources.FSSharePointConnection_Click_Text_Select_Target;
                        }
                        else
                        {
                            this.movingText.Text = UXLocalizedResources.FSSharePointConnection_Click_Text_Select_Destination;
                        }
                        this._sharePointExplorer.Load(_connectModel._context, SharePointExplorerCategory.OnPremises, false);
                    }
                    else
                    {
                        this.Dispatcher.Invoke(new Action(ConnetFaiure), DispatcherPriority.Background);
                    }
                }
                else
                {
                    this.Dispatcher.Invoke(new Action(ConnectFieldsMissing), DispatcherPriority.Background);
                }
            }
            catch (Exception exc)
            {
                // On any exception the error grid is shown, so the user stays on the login view
                // and can retry.
                this.connectGrid.Visibility = Visibility.Visible;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.DOCKIT_MIGRATOR_LOG_CATEGORY, UXLocalizedResources.FSSharePointConnection_StartConnection, exc.Message);
            }
            #endregion
            // Reached after success, failure and exceptions alike, and hides the progress label.
            this.Dispatcher.Invoke(new Action(ConnectionProgress), DispatcherPriority.Background);
        }

        /// <summary>
        /// Validationg the user input fields.
        /// </summary>
        /// <returns>Returns status</returns>        
        bool ValidFields()
        {
            // Only empty text is rejected; a value made only of spaces passes this check.
            if (siteCombo.Text == "" || userCombo.Text == "")
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Runs the thread process to get cookies if user wants to login SharePoint online with MFA 
        /// </summary>
        async Task GetLoginInfo()
        {
            try
            {
                // The site URL is read from the box on every attempt, so editing the URL and
                // logging in again targets the new site.
                this._targetUrl = this.siteCombo.Text;
                this.Cookies = null;
                // Every mode except index 3 looks up the stored profile credential for the typed
                // user first.
                if (this.spLoginCombo.SelectedIndex != 3)
                {
                    this._credential = ProfileManagerBase.GetNetworkCredential(this.userCombo.Text);
                    // When the lookup returns the default credentials, the typed password is
                    // stored as a profile for that user and the credential is read again.
                    if (this._credential == CredentialCache.DefaultCredentials)
                    {
                        ProfileManagerBase.AddProfile(this.userCombo.Text, this.passwordPB.Password);
                        this._credential = ProfileManagerBase.GetNetworkCredential(this.userCombo.Text);
                    }
                }

                if (this.spLoginCombo.SelectedIndex == 3)
                {
                    // Index 3 gets its cookies from SPOnlineClaimsContext alone; the credential is
                    // not read in this mode.
                    this.Cookies = await SPOnlineClaimsContext.GetCookiesAsync(this._targetUrl, true);
                }
                else
                {
                    if (this.spLoginCombo.SelectedIndex == 2)
                    {
                        // Index 2 casts the stored credential to NetworkCredential and uses its
                        // user name and password to build the claims helper, then takes the
                        // helper's cookie container.
                        NetworkCredential credential = (NetworkCredential)this._credential;
                        var _claimsHelper = new MsOnlineClaimsHelper(this._targetUrl, credential.UserName, credential.Password);
                        this.Cookies = _claimsHelper.CookieContainer;
                    }
                    else
                        this._credential = ProfileManagerBase.GetNetworkCredential(this.userCombo.Text);
                }
            }
            catch (Exception ex)
            {
                // Errors are only logged, and the caller goes on to attempt the connection anyway.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.DOCKIT_MIGRATOR_LOG_CATEGORY, UXLocalizedResources.FSSharePointConnection_GetLoginInfo, ex.Message);
            }
        }

        /// <summary>
        /// Do actions when opened this page
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private async void ContextPage_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Recent site URLs are loaded before the saved profile names are added to the user
                // box.
                await LoadRecentSites();
                foreach (string item in ProfileManagerBase.GetProfiles(false))
                {
                    this.userCombo.Items.Add(item);
                }
                string domainUser = Environment.UserDomainName + Convert.ToString('\\') + Environment.UserName;

                if (_initialize == false)
                {
                    this.userCombo.Text = domainUser;
                    this.passwordPB.Password = string.Empty;
                }
                _initialize = true;
                // Hides the error grid, which may still be visible from a failed attempt before
                // the page was left.
                this.connectGrid.Visibility = Visibility.Collapsed;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.DOCKIT_MIGRATOR_LOG_CATEGORY, UXLocalizedResources.SharePointConnection_MainWindow_Loaded, ex.Message);
            }
        }

        /// <summary>
        /// Loads the recently used site urls used by the user.
        /// </summary>
        public async Task LoadRecentSites()
        {
            try
            {
                string projectFolderPath = Product.ProjectsFolderPath;
                // The recent-site list is read from a fixed file name inside the products'
                // projects folder.
                string filePath = System.IO.Path.Combine(projectFolderPath, ProjectSettings.RECENT_SITE_URL);
                RecentSiteUrl _recentSiteUrl = await RecentSiteUrl.LoadProjectAsync(filePath);
                // The combo box items are added through the application dispatcher, so the UI
                // update runs on the UI thread.
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        foreach (RecentSourceSiteItem item in _recentSiteUrl.RecentSourceSites)
                        {
                            this.siteCombo.Items.Add(item.SiteUrl);
                        }
                    }));
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.DOCKIT_MIGRATOR_LOG_CATEGORY, UXLocalizedResources.PlannerTag_RecentSiteSpUrl, ex.Message);
            }
        }

        async void CheckSPIsItONline()
        {
            var v = this.IsO365;
        }
        #endregion

        /// <summary>
        /// Returns from the SharePoint explorer to the connection page
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BackButton_PreviewMouseLeftButtonDown(object sender, RoutedEventArgs e)
        {
            try
            {
                // Reverses ConnectFSSharePointServer: the login view is shown again and the
                // explorer grid is collapsed; the explorer itself stays in the grid until the next
                // successful login clears it.
                this.Dispatcher.Invoke(new Action(() =>
                {
                    this.loginProgressGrid.Visibility = Visibility.Visible;
                    this.spConnectionProgressGrid.Visibility = Visibility.Collapsed;
                    this.processLabel.Visibility = Visibility.Collapsed;
                    this.loginButton.Visibility = Visibility.Visible;
                    this.nextButton.Visibility = Visibility.Collapsed;
                    this.movingText.Visibility = Visibility.Visible;
                    this.connectedText.Visibility = Visibility.Collapsed;
                    this.explorerHeaderText.Visibility = Visibility.Collapsed;
                    this.siteInfoGrid.Visibility = Visibility.Collapsed;
                    this.headerSplitter.Visibility = Visibility.Collapsed;
                }), DispatcherPriority.Background);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.DOCKIT_MIGRATOR_LOG_CATEGORY, UXLocalizedResources.FSSharePointConnection_BackButton_Click, ex.Message);
            }
        }

        /// <summary>
        /// Connected to SharePoint site
        /// </summary>
        void ConnectFSSharePointServer()
        {
            // Switches to the connected layout and fills the site panel with the site's title, URL
            // and full version from the current context.
            this.loginProgressGrid.Visibility = Visibility.Collapsed;
            this.spConnectionProgressGrid.Visibility = Visibility.Visible;
            this.processLabel.Visibility = Visibility.Collapsed;
            this.loginButton.Visibility = Visibility.Collapsed;
            this.nextButton.Visibility = Visibility.Visible;
            this.movingText.Visibility = Visibility.Collapsed;
            this.connectedText.Visibility = Visibility.Visible;
            this.explorerHeaderText.Visibility = Visibility.Visible;
            this.siteInfoGrid.Visibility = Visibility.Visible;
            this.headerSplitter.Visibility = Visibility.Visible;
            this.siteNameText.Text = this._context.Web.Title;
            this.urlText.Text = this._context.Web.Url;
            this.versionText.Text = this._context.FullVersion;
        }
        /// <summary>
        /// Not connected to SharePoint server
        /// </summary>
        void ConnetFaiure()
        {
            // Shows the same layout as ConnectFieldsMissing: the error grid is visible and only
            // the login button is offered.
            this.connectGrid.Visibility = Visibility.Visible;
            this.loginButton.Visibility = Visibility.Visible;
            this.nextButton.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// The fields on SharePoint Connection page are not filled in
        /// </summary>
        void ConnectFieldsMissing()
        {
            this.connectGrid.Visibility = Visibility.Visible;
            this.loginButton.Visibility = Visibility.Visible;
            this.nextButton.Visibility = Visibility.Collapsed;
        }
        /// <summary>
        /// When connecting, progress bar is visible
        /// </summary>
        void ConnetProgress()
        {
            // The login button stays visible while the connection attempt is running; only the
            // Next button is hidden.
            this.processLabel.Visibility = Visibility.Visible;
            this.connectGrid.Visibility = Visibility.Collapsed;
            this.loginButton.Visibility = Visibility.Visible;
            this.nextButton.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// When the connection attempt is over, progress bar should be invisible.
        /// </summary>
        void ConnectionProgress()
        {
            this.processLabel.Visibility = Visibility.Collapsed;
        }

        private void nextButton_Click(object sender, RoutedEventArgs e)
        {
            // PlanningForFS decides whether Next opens the file-system planner or the inventory
            // page.
            if (PlanningForFS)
            {
                ContinueFSPlanner();
            }
            else
            {
                ContinueSinePlanner();
            }
        }

        /// <summary>
        /// If user wants to continue the given connection, validate the selected list and open file selection page
        /// </summary>
        internal async void ContinueFSPlanner()
        {
            try
            {
                // The list is reset on every attempt, so required fields from a previously chosen
                // list do not accumulate.
                this._mandatoryFields = new List<ISPFieldInfo>();
                // The explorer's list tree view model holds the item the user selected.
                SharePointExplorerListViewModel selected = this._sharePointExplorer.listTree.DataContext as SharePointExplorerListViewModel;
                // Warning hides the list warning; NoData shows it and ends the method without
                // navigating.
                if (selected.SelectedItem != null)
                {
                    this.Dispatcher.Invoke(new Action(Warning), DispatcherPriority.Background);
                }
                else
                {
                    this.Dispatcher.Invoke(new Action(NoData), DispatcherPriority.Background);
                    return;
                }
                try
                {
                    var selectedTargetItem = selected.SelectedItem;
                    // The target list is looked up by the selected item's display name on the
                    // connected web.
                    this._targetList = await this._context.Web.GetListAsync(selectedTargetItem.DisplayName);
                    if (this._targetList != null)
                    {
                        // StartNew returns a Task of Task; Unwrap gives a task that finishes only
                        // when WorkFLEntries finishes, and Wait blocks until every field has been
                        // checked, so _mandatoryFields is complete before FSPlanner is created.
                        _fieldsTask = System.Threading.Tasks.Task.Factory.StartNew(WorkFLEntries).Unwrap();
                        _fieldsTask.Wait();
                        // ListName takes the list's own Title rather than the explorer's display
                        // name.
                        this.ListName = this._targetList.Title;
                        CheckSPIsItONline();
                        // FSPlanner receives the path list and this page, and it is validated only
                        // after navigation has been requested.
                        FSPlanner fspp = new FSPlanner(this._pathList, this);
                        this.NavigationService.Navigate(fspp);
                        fspp.Validate();
                    }
                    else
                    {
                        // No list matched the selected name, so the warning is shown and the page
                        // stays where it is.
                        this.movingWarning.Visibility = Visibility.Visible;
                    }
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.DOCKIT_MIGRATOR_LOG_CATEGORY, UXLocalizedResources.CopyPermissionPlanner_ContinueFSPlanner_Exception6_Tag, exp.Message);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.DOCKIT_MIGRATOR_LOG_CATEGORY, UXLocalizedResources.FSSharePointConnection_ContinueFSPlanner, ex.Message);
            }
        }

        /// <summary>
        /// Opens the inventory page to find each SharePoint item counts of the selected site or list
        /// </summary>
        internal async void ContinueSinePlanner()
        {
            try
            {
                // With no selection, Next does nothing and shows no message.
                var selected = this._sharePointExplorer.listTree.DataContext as SharePointExplorerListViewModel;
                if (selected.SelectedItem == null)
                {
                    return;
                }
                var item = selected.SelectedItem;
                // From here on, _targetUrl points at the selected item's site rather than the URL
                // typed at login.
                this._targetUrl = item.SiteUrl;
                this._targetList = await this._context.Web.GetListAsync(item.DisplayName);
                SPInventory inventory = new SPInventory(this);
                // When no list matches the display name, the inventory runs at site level;
                // otherwise it runs for that list. The same choice is stored on this page so that
                // the inventory page and this page agree.
                if (this._targetList == null)
                {
                    inventory.IsSiteLevel = true;
                    this.IsSiteLevel = true;
                }
                else
                {
                    inventory.IsSiteLevel = false;
                    inventory.ListName = item.DisplayName;
                    this.IsSiteLevel = false;
                    this.ListName = item.DisplayName;
                }

                this.NavigationService.Navigate(inventory);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.DOCKIT_MIGRATOR_LOG_CATEGORY, UXLocalizedResources.FSSharePointConnection_ContinueSinePlanner, ex.Message);
            }
        }

        /// <summary>
        /// Validates mandatory fields under current list/library
        /// </summary>
        private async Task WorkFLEntries()
        {
            // ValidateRequiredField is passed as the per-field callback, with no cancellation.
            await _targetList.GetFieldsAsync(ValidateRequiredField, System.Threading.CancellationToken.None);
        }

        /// <summary>
        /// Adds each required field to _mandatoryFields, except the one whose display name equals
        /// the localized author column text.
        /// </summary>
        private async Task ValidateRequiredField(ISPFieldInfo field)
        {
            if (field.Required)
            {
                if (field.DisplayName != UXLocalizedResources.Draft_TargetList_Text_AuthorColumn)
                {
                    this._mandatoryFields.Add(field);
                }
            }
        }
        /// <summary>
        /// Filled only by ValidateRequiredField and rebuilt on each ContinueFSPlanner call; it is
        /// public, so the page that receives this object can reach it.
        /// </summary>
        public List<ISPFieldInfo> _mandatoryFields;
        Task _fieldsTask;

        private void Passwordbox1_KeyboardFocusChanged(object sender, KeyboardFocusChangedEventArgs e)
        {
            // When focus arrives by pressing Tab, the whole password is selected, so typing
            // replaces it instead of appending to it.
            if (e.KeyboardDevice.IsKeyDown(Key.Tab))
            {
                ((PasswordBox)sender).SelectAll();
            }
        }

        private void Passwordbox1_KeyDown(object sender, KeyEventArgs e)
        {
        }

        void Warning()
        {
            // Hides the list warning once a selection exists; NoData below shows the same warning
            // when nothing is selected.
            this.movingWarning.Visibility = Visibility.Collapsed;
        }
        void NoData()
        {
            this.movingWarning.Visibility = Visibility.Visible;
        }
    }
}
