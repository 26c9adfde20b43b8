/*
 * Lets the user connect to a SharePoint site and pick a target before planning continues. A
 * connect attempt reads the URL, user and authentication choice from the page, turns them into a
 * credential or a cookie container, opens an SPClaimsContext with it, and hosts a
 * SharePointExplorer bound to that context inside GridExplorer. The Next button then either shows
 * label_listResult, when a list with the selected item's name is found on the connected web, or
 * navigates to SPPlanner with the source connection and this page. On load, recent source URLs and
 * stored user profiles fill the combo boxes, and AddToRecentUrl records new entries and saves
 * them.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Navigation;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.XPlica;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;


namespace DockitMigrator.View.Planner
{
    /// <summary>
    /// Interaction logic for SPConnect.xaml
    /// </summary>
    public partial class SPConnect : Page
    {
        /// <summary>
        /// Source side of the migration, passed in through the constructor and handed on to
        /// SPPlanner; its IsSiteLevel flag decides whether Next needs a list selection.
        /// </summary>
        public FSSharePointConnection _sourceSP;
        /// <summary>
        /// Connection opened by ButtonFindSP; it is null until a connect attempt succeeds, and Next
        /// uses it to look up the selected list.
        /// </summary>
        public SPClaimsContext _context;
        public ISPListInfo _targetList;
        /// <summary>
        /// When non-null after GetCredentials, the context is opened from these cookies instead of
        /// from netCredential.
        /// </summary>
        public CookieContainer Cookies;
        bool isO365 = false;
        ICredentials netCredential;
        Explorer explorer = new Explorer();
        /// <summary>
        /// One MainViewModel instance is shared by the Explorer's view model and by each
        /// SharePointExplorer created on connect, so both work on the same settings.
        /// </summary>
        MainViewModel mainViewModels = new MainViewModel();
        SharePointExplorer SharePointExplorer;
        SPConnectionViewModel sPConnection;
        /// <summary>
        /// Starts empty and is replaced by the stored list in LoadRecentSites.
        /// </summary>
        RecentSiteUrl recentSiteUrl = new RecentSiteUrl();
        bool planningForFS = true;
        public bool PlanningForFS
        {
            get
            {
                return planningForFS;
            }
            set
            {
                planningForFS = value;
            }
        }
        string targetUrl = string.Empty;
        public SPConnect(FSSharePointConnection sourceSP)
        {
            InitializeComponent();
            _sourceSP = sourceSP;
        }

        public bool IsO365
        {
            get
            {
                return isO365;
            }
            set
            {
                isO365 = value;
            }
        }
        public string TargetUrl
        {
            get
            {
                return targetUrl;
            }
            set
            {
                targetUrl = value;
            }
        }
        public ICredentials Credential
        {
            get
            {
                return netCredential;
            }
            set
            {
                netCredential = value;
            }
        }

        private void ButtonNext_Click(object sender, RoutedEventArgs e)
        {

        }

        private void Button_Back(object sender, RoutedEventArgs e)
        {
            try
            {
                this.ButtonFindSP();
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Constants.SPConnect, Constants.ButtonBack, ex.Message);
            }


        }
        /// <summary>
        /// Connects using the page inputs and swaps the UI from the connect panel to the explorer
        /// view. When validation fails or no context comes back, the search panel and Connect
        /// button are shown again and Next stays hidden, so the user can retry.
        /// </summary>
        private async void ButtonFindSP()
        {
            try
            {
                // Before any work, the search panel is hidden and the progress bar shown, and Next
                // is hidden so a stale connection can't be used while this attempt runs.
                Dispatcher.Invoke(new Action(() =>
                {
                    progressBar.Visibility = Visibility.Visible;
                    searchSubPanel.Visibility = Visibility.Collapsed;
                    connectButton.Visibility = Visibility.Visible;
                    nextButton.Visibility = Visibility.Collapsed;
                }), System.Windows.Threading.DispatcherPriority.Background);
                if (IsInputValid())
                {
                    GetCredentials();
                    // GetCredentials sets Cookies only for authentication choices 2 and 3. For the
                    // other choices the context is built from the network credential.
                    if (Cookies == null)
                    {

                        _context = await SPClaimsContext.CreateContextAsync(TargetUrl, netCredential);
                    }
                    else
                    {

                        _context = await SPClaimsContext.CreateContextAsync(TargetUrl, Cookies);
                    }
                    if (_context != null)
                    {
                        // IsO365 is set on every successful connect, so it always reflects the
                        // most recent site rather than any earlier one.
                        if (_context.VersionFamily == SPVersionFamily.Office365)
                        {
                            IsO365 = true;
                        }
                        else
                        {
                            IsO365 = false;
                        }
                        // The new context is wired into fresh view models on each connect, and the
                        // explorer's job type is marked as Planner before the explorer is shown.
                        sPConnection = new SPConnectionViewModel();
                        sPConnection._spContext = _context;
                        explorer._explorerViewModel.mainViewModel = mainViewModels;
                        SharePointExplorer = new SharePointExplorer();
                        SharePointExplorer._mainViewModel = mainViewModels;
                        var stackpanelViewModel = new SharePointExplorerViewModel();
                        stackpanelViewModel._spContextContainer = new SPContextContainer();
                        stackpanelViewModel._spContextContainer._spContext = _context;
                        SharePointExplorer.DataContext = stackpanelViewModel;
                        SharePointExplorer._mainViewModel._settings.MigrationJobType = Pelvera.DocKIT.Core.Settings.JobType.Planner;
                        // Inserted at index 0, the explorer comes first among the grid's children,
                        // so later children in the same cell draw above it.
                        GridExplorer.Children.Insert(0, SharePointExplorer);
                        Dispatcher.Invoke(new Action(() =>
                        {
                            GridExplorer.Visibility = Visibility.Visible;
                            connectPanel.Visibility = Visibility.Collapsed;
                            progressBar.Visibility = Visibility.Collapsed;
                            connectButton.Visibility = Visibility.Collapsed;
                            nextButton.Visibility = Visibility.Visible;
                            label_connect.Visibility = Visibility.Collapsed;
                            resultPanel.Visibility = Visibility.Visible;
                            gridSplitter.Visibility = Visibility.Visible;
                            label_siteResult.Visibility = Visibility.Visible;
                            label_selectTarget.Visibility = Visibility.Visible;
                            // The site title, URL and full version from the context fill the
                            // result labels once the explorer view is made visible.
                            lblSourceName.Text = _context.Web.Title;
                            lblSourceUrl.Text = _context.Web.Url;
                            lblSourceVersion.Text = _context.FullVersion;
                        }), System.Windows.Threading.DispatcherPriority.Background);
                        SharePointExplorer.Load(sPConnection._context, SharePointExplorerCategory.OnPremises, false);

                    }
                    else
                    {
                        Dispatcher.Invoke(new Action(() =>
                        {
                            searchSubPanel.Visibility = Visibility.Visible;
                            connectButton.Visibility = Visibility.Visible;
                            nextButton.Visibility = Visibility.Collapsed;
                        }), System.Windows.Threading.DispatcherPriority.Background);
                    }
                }
                else
                {
                    Dispatcher.Invoke(new Action(() =>
                    {
                        searchSubPanel.Visibility = Visibility.Visible;
                        connectButton.Visibility = Visibility.Visible;
                        nextButton.Visibility = Visibility.Collapsed;
                    }), System.Windows.Threading.DispatcherPriority.Background);
                }
            }
            catch (Exception ex)
            {
                // This runs directly on the current thread rather than through the dispatcher, so
                // the search panel comes back after any failure.
                searchSubPanel.Visibility = Visibility.Visible;
                ActiveErrorLogWriter.WriteToLog(Constants.SPConnect, Constants.ButtonFindSP, ex.Message);
            }

            // It sits outside the try, so the progress bar is hidden whether the attempt
            // succeeded, failed validation or threw.
            Dispatcher.Invoke(new Action(() =>
            {
                progressBar.Visibility = Visibility.Collapsed;
            }), System.Windows.Threading.DispatcherPriority.Background);
        }
        /// <summary>
        /// Builds the authentication state from the authentication combo. Index 3 gets cookies from
        /// SPOnlineClaimsContext, index 2 signs in with MsOnlineClaimsHelper using the stored user
        /// name and password and keeps its cookie container, and every other index uses the stored
        /// network credential. Failures are logged, not rethrown.
        /// </summary>
        private async void GetCredentials()
        {
            try
            {
                TargetUrl = sourceUrl.Text;
                // For every choice except 3, the credential is looked up from the saved profile
                // for the typed user.
                if (combo_authentication.SelectedIndex != 3)
                {
                    netCredential = ProfileManagerBase.GetNetworkCredential(combo_user.Text);
                    // When the lookup returns the process default credentials object, the typed
                    // password is saved as a profile for that user and the credential is read
                    // back, so later lookups find it.
                    if (netCredential == CredentialCache.DefaultCredentials)
                    {
                        ProfileManagerBase.AddProfile(combo_user.Text, pwd_password.Password);
                        netCredential = ProfileManagerBase.GetNetworkCredential(combo_user.Text);
                    }
                }
                if (combo_authentication.SelectedIndex == 3)
                {
                    Cookies = await SPOnlineClaimsContext.GetCookiesAsync(TargetUrl, true);
                }
                else if (combo_authentication.SelectedIndex == 2)
                {
                    // Index 2 needs a NetworkCredential, because the user name and password are
                    // passed on to MsOnlineClaimsHelper.
                    NetworkCredential cre = (NetworkCredential)netCredential;
                    MsOnlineClaimsHelper malogin = new MsOnlineClaimsHelper(TargetUrl, cre.UserName, cre.Password);
                    Cookies = malogin.CookieContainer;
                }
                else
                {
                    netCredential = ProfileManagerBase.GetNetworkCredential(combo_user.Text);
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Constants.SPConnect, Constants.GetCredentials, ex.Message);
            }
        }
        /// <summary>
        /// The input is valid only when both the site URL and the user are non-empty. The password
        /// is not checked here.
        /// </summary>
        private bool IsInputValid()
        {
            if (sourceUrl.Text == "" || combo_user.Text == "")
            {
                return false;
            }
            return true;
        }

        private void combo_authentication_KeyUp(object sender, KeyEventArgs e)
        {
        }

        private void pwd_password_GotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            // When focus arrives through the Tab key, the whole password is selected, so typing
            // replaces it.
            if (e.KeyboardDevice.IsKeyDown(Key.Tab))
            {
                ((PasswordBox)sender).SelectAll();
            }
        }
        /// <summary>
        /// Handles Next. For a site-level source, a list must be selected in the explorer's list
        /// view, and nothing happens without a selection. Any other source goes straight to
        /// SPPlanner.
        /// </summary>
        private async void OnClickNextButton(object sender, RoutedEventArgs e)
        {
            try
            {
                // The list result label is hidden at the start of each click, so a result from an
                // earlier click doesn't stay on screen.
                Dispatcher.Invoke(new Action(() => { label_listResult.Visibility = Visibility.Collapsed; }), System.Windows.Threading.DispatcherPriority.Background);
                if (_sourceSP.IsSiteLevel)
                {

                    var listviewmodel = SharePointExplorer.listView.DataContext as SharePointExplorerListViewModel;
                    if (listviewmodel.SelectedItem != null)
                    {
                        var item = listviewmodel.SelectedItem as SharePointItemModel;
                        // TargetUrl is overwritten with the selected item's site URL before the
                        // list lookup.
                        TargetUrl = item.SiteUrl;
                        // The list is looked up on the connected web by the item's display name. A
                        // found list only shows label_listResult, and navigation happens only when
                        // no list comes back.
                        _targetList = await _context.Web.GetListAsync(item.DisplayName);
                        if (_targetList != null)
                        {
                            Dispatcher.Invoke(new Action(() => { label_listResult.Visibility = Visibility.Visible; }), System.Windows.Threading.DispatcherPriority.Background);
                        }
                        else
                        {
                            SPPlanner sPPlanner = new SPPlanner(_sourceSP, this);
                            NavigationService.Navigate(sPPlanner);
                            // Validate is called on the planner after navigation has been
                            // requested.
                            sPPlanner.Validate();
                        }
                    }

                }
                else
                {
                    SPPlanner sPPlanner = new SPPlanner(_sourceSP, this);
                    NavigationService.Navigate(sPPlanner);
                    sPPlanner.Validate();
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Constants.SPConnect, Constants.OnClickNextButton, ex.Message);
            }


        }
        /// <summary>
        /// Reads the recent-site file from the projects folder, then fills the URL combo on the UI
        /// dispatcher. Load errors are logged and the combo is left as it was.
        /// </summary>
        public async Task LoadRecentSites()
        {
            try
            {
                var sourceUrlListPath = Path.Combine(Product.ProjectsFolderPath, ProjectSettings.RECENT_SITE_URL);
                recentSiteUrl = await RecentSiteUrl.LoadProjectAsync(sourceUrlListPath);
                await Application.Current.Dispatcher.BeginInvoke(new Action(LoadSource));
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Constants.SPConnect, Constants.LoadRecentSites, ex.Message);
            }
        }
        /// <summary>
        /// Adds each recent source site's URL to the URL combo's items, in stored order.
        /// </summary>
        private void LoadSource()
        {
            foreach (var item in recentSiteUrl.RecentSourceSites)
            {
                sourceUrl.Items.Add(item.SiteUrl);
            }
        }
        /// <summary>
        /// Adds the URL and name pair to the recent list that matches the job type, and then saves
        /// it. Planner entries go to RecentSourceSites, and every other type goes to RecentSites.
        /// </summary>
        public async Task AddToRecentUrl(string url, string name, JobType type)
        {
            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                try
                {
                    if (recentSiteUrl == null)
                        recentSiteUrl = new RecentSiteUrl();

                    // An entry is skipped only when both the URL and the name match an existing
                    // one, ignoring case. For example, adding a URL with the name "docs", when the
                    // same URL is already stored as "Docs", adds nothing, while the same URL with
                    // the name "Archive" is added.
                    if (type == JobType.Planner)
                    {
                        if (recentSiteUrl.RecentSourceSites.FirstOrDefault(a => a.SiteUrl.Equals(url, StringComparison.InvariantCultureIgnoreCase) && a.SiteName.Equals(name, StringComparison.InvariantCultureIgnoreCase))
                            == null)
                        {
                            recentSiteUrl.RecentSourceSites.Add(
                            new RecentSourceSiteItem()
                            {
                                SiteUrl = url,
                                SiteName = name
                            });
                        }
                    }
                    else
                    {
                        if (recentSiteUrl.RecentSites.FirstOrDefault(a => a.SiteName.Equals(name, StringComparison.InvariantCultureIgnoreCase) && a.SiteUrl.Equals(url, StringComparison.InvariantCultureIgnoreCase))
                            == null)
                        {
                            recentSiteUrl.RecentSites.Add(
                            new RecentSiteItem()
                            {
                                SiteUrl = url,
                                SiteName = name
                            });
                        }
                    }

                    var projectFile = Path.Combine(Product.ProjectsFolderPath, ProjectSettings.RECENT_SITE_URL);
                }
                catch (Exception ex)
                {
                    ActiveErrorLogWriter.WriteToLog(Constants.SPConnect, Constants.AddToRecentURL, ex.Message);
                }
            }));
            // The save runs after the dispatcher operation has finished, so it writes the list
            // with any new entry already added.
            await recentSiteUrl.SaveAsync();
        }

        private async void Connect_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                await LoadRecentSites();
                foreach (string user in ProfileManagerBase.GetProfiles(false))
                    combo_user.Items.Add(user);

                string currentUser = Environment.UserDomainName + @"\" + Environment.UserName;
                combo_user.Text = currentUser;
            }
            catch (Exception ex)
            {

                ActiveErrorLogWriter.WriteToLog(Constants.SPConnect, Constants.ConnectLodaded, ex.Message);
            }

        }
    }
}
