/*
 * A WPF page connects to a SharePoint site and hands one of its lists to an export page.
 * Page_Loaded must run first: it builds the export and status pages and the settings object,
 * starts logging, and fills the profile and recent-site lists. On Connect, ConnectToSource turns
 * the chosen authentication mode and profile into the Credentials or Cookies fields, and
 * ConnectSourceSharePoint uses them to build a client context on the view model. btnConnect_Click
 * then sends the list URL to the export page over REST, or, when the server reports SharePoint
 * 2010 or older, tries the legacy remoting organizer with the same credentials.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security;
using System.Windows;
using System.Windows.Controls;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Threading;
using System.Net;

using Pelvera.SharePoint.Core;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.WPF;
using Pelvera.DMS;
using Pelvera.DocKIT.Core.Logging;
using ListMetadataCollator.Native;


namespace ListMetadataCollator.View
{
    public partial class SPConnectionPageView : Page
    {
        /// <summary>
        /// Folder passed to the export and status pages and to the legacy organizer.
        /// </summary>
        string _tempFolderPath = string.Empty;
        /// <summary>
        /// Set only by the legacy path, from the list the organizer returns.
        /// </summary>
        internal ListCache _list;
        /// <summary>
        /// Credentials and Cookies are both cleared at the start of every connect attempt;
        /// ConnectSourceSharePoint picks one of them when it builds the context.
        /// </summary>
        internal ICredentials Credentials = null;
        internal CookieContainer Cookies = null;
        /// <summary>
        /// Filled by ConnectToSource and passed to ProfileManagerBase.AddProfile once a
        /// non-federated connect succeeds.
        /// </summary>
        public string _userName = string.Empty;
        public string _password = string.Empty;
        public string _domainUserName = string.Empty;
        string _sourceUrl = string.Empty;
        internal SPOrganizer _organizer = null;
        /// <summary>
        /// Shared with the status page, which receives this same source in Page_Loaded.
        /// </summary>
        internal CancellationTokenSource _cts = new CancellationTokenSource();
        public Application Window;
        /// <summary>
        /// A second instance of this page, built in Page_Loaded with the same view model, for the
        /// status page.
        /// </summary>
        internal SPConnectionPageView _spConnectionPage;
        internal ExportView _exportPage;
        internal StatusPageView _statusPageView;
        internal ListMetadataCollatorSettings _settings;

        /// <summary>
        /// Replaced by the loaded file in LoadRecentSites; AddtoRecentUrl re-creates it if it is
        /// null.
        /// </summary>
        internal RecentSiteUrl RecentSiteUrl = new RecentSiteUrl();

        /// <summary>
        /// Bound to the profile combo as its ItemsSource, so edits to it show in the drop-down.
        /// </summary>
        ObservableCollection<string> userProfiles = new ObservableCollection<string>();

        /// <summary>
        /// The SPConnection set here is the view model that the other methods read back with an
        /// "as" cast.
        /// </summary>
        public SPConnectionPageView(string tempfolderPath)
        {
            InitializeComponent();
            DataContext = new SPConnection();
            _tempFolderPath = tempfolderPath;
        }
        /// <summary>
        /// Selecting all only when focus arrives by Tab means typing replaces the masked
        /// placeholder instead of adding to it.
        /// </summary>
        private void PasswordBox_GotKeyboardFocus(object sender, System.Windows.Input.KeyboardFocusChangedEventArgs e)
        {
            if (e.KeyboardDevice.IsKeyDown(System.Windows.Input.Key.Tab))
                ((PasswordBox)sender).SelectAll();
        }

        /// <summary>
        /// Returns false at once when Validate fails, and false after logging when any step throws.
        /// The auth mode comes from the option control's index cast to SPAuthenticationMode, and
        /// each branch decides which of Cookies and Credentials it fills.
        /// </summary>
        async Task<bool> ConnectToSource()
        {

            Cookies = null;
            Credentials = null;
            bool Result = false;

            try
            {
                if (this.Validate())
                {
                    var AuthenticationMode = (SPAuthenticationMode)SPConnectionOptions.SelectedIndex;

                    if (AuthenticationMode == SPAuthenticationMode.CloudIdentity)
                    {

                        NetworkCredential Credential = UserCredentials as NetworkCredential;

                        // Online claims sign in with the claims helper, whose cookie container
                        // becomes Cookies; Credentials stays null, so ConnectSourceSharePoint uses
                        // the cookies unless the option index is 0.
                        MsOnlineClaimsHelper organizer = new MsOnlineClaimsHelper(_sourceUrl, Credential.UserName, Credential.Password);

                        Cookies = organizer.CookieContainer;
                        _userName = Credential.UserName;
                        _password = Credential.Password;

                        // For online claims only a non-empty user name is checked. The password is
                        // taken from the resolved credential so that it can be saved with the profile
                        // later.
                        if (Credential.UserName != "")
                            Result = true;
                    }
                    else if (AuthenticationMode == SPAuthenticationMode.Forms)
                    {

                        // Forms mode fetches one claims cookie and wraps it in a new container,
                        // and also keeps the credential, so both fields are set.
                        Cookie WebClaimCookie = SPClaimsContext.GetCookie(_sourceUrl, AuthenticationMode, UserCredentials);

                        Cookies = new CookieContainer();
                        Cookies.Add(WebClaimCookie);
                        NetworkCredential Credential = UserCredentials as NetworkCredential;

                        _userName = Credential.UserName;
                        _password = Credential.Password;
                        Credentials = Credential;

                        if (Credential.UserName != "" && Credential.Password != "")
                            Result = true;
                    }
                    else if (AuthenticationMode == SPAuthenticationMode.Windows)
                    {
                        NetworkCredential Credential = UserCredentials as NetworkCredential;
                        // The default credentials get an empty name, so no profile is stored.
                        _userName = Credential == CredentialCache.DefaultCredentials ? string.Empty : String.Format(@"{0}\{1}", Credential.Domain, Credential.UserName);
                        _password = Credential.Password;
                        Credentials = Credential;

                        if (Credential == CredentialCache.DefaultCredentials || (Credential.UserName != "" && Credential.Password != ""))
                            Result = true;
                    }
                    else
                    {
                        // Any other mode fetches cookies with no user name or password; success
                        // only means a non-null container came back.
                        Cookies = await SPClaimsContext.GetCookiesAsync(_sourceUrl, true);

                        if (Cookies != null)
                            Result = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged with an empty Guid and the method then returns false.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "ConnectToSource", "ConnectToSource", ex.Message);
                Result = false;
            }

            return Result;
        }

        /// <summary>
        /// Resolves the credential from the profile combo and the password box. The current Windows
        /// account with the masked placeholder gives the default credentials. A box tagged "User"
        /// with the placeholder gives the profile's stored credential. Otherwise the profile name
        /// is split into user and domain and paired with the box text. When the split fails, a
        /// warning is logged and the default credentials are returned.
        /// </summary>
        ICredentials UserCredentials
        {
            get
            {

                string domain = string.Empty;
                string user = string.Empty;
                // The box text is copied into a SecureString up front; only the branches that
                // build a NetworkCredential use it.
                System.Security.SecureString password = new SecureString();

                var passwords = tbPassword.Password;

                foreach (char c in passwords)
                {
                    password.AppendChar(c);
                }

                // Environment "DOM" and "user" match a combo text of "dom\USER", since the
                // comparison ignores case.
                if (String.Equals(Environment.UserDomainName + "\\" + Environment.UserName, ProfileComboBox.Text, StringComparison.InvariantCultureIgnoreCase)
                     && (String.Compare("********", tbPassword.Password, StringComparison.InvariantCultureIgnoreCase) == 0))
                {
                    return CredentialCache.DefaultCredentials;
                }
                else if ((String.Compare(tbPassword.Tag.ToString(), "User", StringComparison.InvariantCultureIgnoreCase) == 0) && (String.Compare("********", tbPassword.Password, StringComparison.InvariantCultureIgnoreCase) == 0))
                {
                    // If the store gives back the default credentials, the profile name is split
                    // into user and domain instead, so a named account is still used when that
                    // split works.
                    ICredentials Credential = ProfileManagerBase.GetNetworkCredential(ProfileComboBox.Text);
                    if (Credential == CredentialCache.DefaultCredentials)
                    {
                        if (ProfileManagerBase.GetUserAndDomainName(ProfileComboBox.Text.Trim(), ref user, ref domain))
                        {
                            return new NetworkCredential(user, password, domain);
                        }

                        LogService.ActiveLogWriter.WriteWarning(Guid.Empty, "UserCredentials", "Null than Default", "");
                        return CredentialCache.DefaultCredentials;
                    }
                    return Credential;

                }

                if (ProfileManagerBase.GetUserAndDomainName(ProfileComboBox.Text.Trim(), ref user, ref domain))
                {
                    return new NetworkCredential(user, password, domain);
                }

                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, "UserCredentials", "Else than Default", "");
                return CredentialCache.DefaultCredentials;
            }
            set
            {
                UserCredentials = value;
            }
        }

        /// <summary>
        /// Fails on a blank source URL. For every option index except 3 it also needs a profile
        /// name and a non-empty password box. Any exception is logged and counts as a failure.
        /// </summary>
        private bool Validate()
        {
            try
            {
                if (string.IsNullOrWhiteSpace(_sourceUrl))
                {
                    return false;
                }

                if (SPConnectionOptions.SelectedIndex != 3)
                {
                    if (ProfileComboBox.Text == "")
                    {
                        return false;
                    }

                    if (tbPassword.Password == "")
                    {
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Validate", "ErrorOccuredInValidate", ex.Message);

                return false;
            }
            return true;
        }

        internal async Task<bool> ConnectSourceSharePoint(SPConnection connectionViewModel)
        {
            bool Result = false;

            try
            {
                connectionViewModel.SharePointOnPremisesErrorMsg = string.Empty;
                connectionViewModel.SPSiteConnectionUrl = connectionViewModel.SPOConnectionTextBoxValue;
                _sourceUrl = connectionViewModel.SPSiteConnectionUrl;

                if (_sourceUrl != null)
                {
                    _sourceUrl = _sourceUrl.TrimEnd('/');
                }

                // The profile manager keeps the mode so that the federated check after connecting
                // reads the same mode.
                _settings.profileManager.AuthenticationMode = (SPAuthenticationMode)SPConnectionOptions.SelectedIndex;

                var isValid = await ConnectToSource();

                if (isValid)
                {
                    // Index 0 always builds the context from Credentials, even when cookies exist;
                    // the other indexes prefer cookies when they are set.
                    if (Cookies != null && SPConnectionOptions.SelectedIndex != 0)
                    {
                        connectionViewModel._context = await SPClaimsContext.CreateContextAsync(connectionViewModel.SPSiteConnectionUrl, Cookies);
                    }
                    else
                    {
                        connectionViewModel._context = await SPClaimsContext.CreateContextAsync(connectionViewModel.SPSiteConnectionUrl, Credentials);
                    }


                    // The connect counts as good only if the context loaded a web with both a
                    // title and a URL.
                    if (connectionViewModel._context != null && connectionViewModel._context.Web != null
                        && connectionViewModel._context.Web.Title != null && connectionViewModel._context.Web.Url != null)
                    {
                        _settings.UserName = _userName;
                        // The profile is stored only for non-federated modes; a federated connect
                        // clears the profile name instead.
                        if (_settings.profileManager.AuthenticationMode != SPAuthenticationMode.Federated)
                        {
                            ProfileManagerBase.AddProfile(_userName, _password);
                            btnConnect.IsEnabled = true;
                            Result = true;
                        }
                        else
                        {
                            _settings.profileManager.ProfileName = "";
                            Result = true;
                        }

                    }
                    else
                    {
                        string errorMessage = string.Format("{0} Did not connect to the site ", connectionViewModel.SPSiteConnectionUrl);
                        connectionViewModel.SharePointOnPremisesErrorMsg = errorMessage;
                        btnConnect.IsEnabled = true;
                        Result = false;
                        errormsgPanel.Visibility = Visibility.Visible;
                        loadingProgressBar.Visibility = Visibility.Collapsed;
                    }
                }
                else
                {
                    string errorMessage = string.Format("{0} Did not connect to the site ", connectionViewModel.SPSiteConnectionUrl);
                    connectionViewModel.SharePointOnPremisesErrorMsg = errorMessage;
                    btnConnect.IsEnabled = true;
                    Result = false;
                    errormsgPanel.Visibility = Visibility.Visible;
                    loadingProgressBar.Visibility = Visibility.Collapsed;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "ConnectSourceSharePoint", "ConnectSourceSharePoint", ex.Message);
                string errorMessage = string.Format("{0} Did not connect to the site ", connectionViewModel.SPSiteConnectionUrl);
                connectionViewModel.SharePointOnPremisesErrorMsg = errorMessage;
                btnConnect.IsEnabled = true;
                Result = false;
                errormsgPanel.Visibility = Visibility.Visible;
                loadingProgressBar.Visibility = Visibility.Collapsed;
            }

            return Result;
        }

        /// <summary>
        /// The order matters here. The settings object and CommonUserDataFolderPath must exist
        /// before InitializeLoggingService creates folders under that path, and the profiles are
        /// loaded before the combo text is set. Errors are logged, and the page stays usable with
        /// whatever has been loaded.
        /// </summary>
        private async void Page_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                btnConnect.IsEnabled = true;
                loadingProgressBar.Visibility = Visibility.Collapsed;

                // Makes sure Application.Current is not null, because AddtoRecentUrl queues its
                // work on that application's dispatcher.
                if (Application.Current == null)
                {
                    Application Application = new System.Windows.Application();
                }

                // The status page gets the second page instance and the shared cancellation
                // source; the export page gets this page itself.
                _spConnectionPage = new SPConnectionPageView(_tempFolderPath);
                _spConnectionPage.DataContext = DataContext;
                _exportPage = new ExportView(this, _tempFolderPath);
                _statusPageView = new StatusPageView(_cts, _spConnectionPage);
                _settings = new ListMetadataCollatorSettings();

                // For example, the common Documents folder combined with APP_DATA_FOLDER; logs go
                // in a Logs folder below it.
                ListMetadataCollatorSettings.CommonUserDataFolderPath = System.IO.Path.Combine(
                                                                            Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments),
                                                                            ListMetadataCollatorSettings.APP_DATA_FOLDER);

                InitializeLoggingService();
                LoadProfiles();
                await LoadRecentSites();

                string domainUserName = Environment.UserDomainName + @"\" + Environment.UserName;
                {
  
                    if (_settings != null && !string.IsNullOrEmpty(_settings.UserName))
                    {
                        ProfileComboBox.Text = _settings.UserName;
                    }
                    else
                    {
                        ProfileComboBox.Text = domainUserName;
                    }
                }
                ProfileComboBox.Text = domainUserName;

                // The masked placeholder and the "User" tag tell UserCredentials to use the stored
                // or default credentials instead of the box text.
                if (ProfileManagerBase.GetNetworkCredential(ProfileComboBox.Text) != null || String.Equals(domainUserName, ProfileComboBox.Text, StringComparison.InvariantCultureIgnoreCase))
                {
                    tbPassword.Password = "********";
                    tbPassword.Tag = "User";

                }
                else
                {
                    ProfileComboBox.Focus();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Page_Loaded", "ErrorOccuredInPage_Loaded", ex.Message);
            }
        }

        /// <summary>
        /// Creates the common data folder and its Logs subfolder if they are missing, registers
        /// both paths under fixed keys, and opens the log writer. Returns true only when all of
        /// these steps succeed; an exception is reported through whatever log writer is already
        /// active.
        /// </summary>
        public static bool InitializeLoggingService()
        {

            bool Result = false;
            try
            {
                if(!Directory.Exists(ListMetadataCollatorSettings.CommonUserDataFolderPath))
                {
                    Directory.CreateDirectory(ListMetadataCollatorSettings.CommonUserDataFolderPath);
                }


                string logFolderPath = System.IO.Path.Combine(ListMetadataCollatorSettings.CommonUserDataFolderPath, "Logs");

                if (!Directory.Exists(logFolderPath))
                {
                    Directory.CreateDirectory(logFolderPath);
                }

                Dictionary<string, string> LogFileMapping = new Dictionary<string, string>();
                LogFileMapping.Add("ApplicationCommonFolder", ListMetadataCollatorSettings.CommonUserDataFolderPath);
                LogFileMapping.Add("LogFolder", logFolderPath);

                LogService.CreateLogWriter(logFolderPath, "MigrationManager.Log", LogFileMapping);


                Result = true;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "InitializeLoggingService", "ErrorOccuredInInitializeLoggingService", ex.Message);
            }

            return Result;
        }

        /// <summary>
        /// The file is loaded outside the try block, so a failure there goes up to Page_Loaded's
        /// handler. Source sites are merged first and then recent sites; empty URLs are skipped,
        /// and duplicates are dropped with a case-sensitive Contains.
        /// </summary>
        internal async Task LoadRecentSites()
        {
            string RecentSiteUrlFilePath = System.IO.Path.Combine(ListMetadataCollatorSettings.ProjectsFolderPath, ListMetadataCollatorSettings.RECENT_SITE_URL);
            RecentSiteUrl = await RecentSiteUrl.LoadProjectAsync(RecentSiteUrlFilePath);

            try
            {

                SPConnection dataContext = this.DataContext as SPConnection;
                foreach (RecentSourceSiteItem item in RecentSiteUrl.RecentSourceSites)
                {
                    if (!string.IsNullOrEmpty(item.SiteUrl))
                    {
                        if (!dataContext.SPORecentItems.Contains(item.SiteUrl))
                        {
                            dataContext.SPORecentItems.Add(item.SiteUrl);
                        }
                    }
                }

                foreach (RecentSiteItem item in RecentSiteUrl.RecentSites)
                {
                    if (!string.IsNullOrEmpty(item.SiteUrl))
                    {
                        if (!dataContext.SPORecentItems.Contains(item.SiteUrl))
                        {
                            dataContext.SPORecentItems.Add(item.SiteUrl);
                        }
                    }
                }

                      }

            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "LoadRecentSites", "ErrorOccurredInLoadRecentSites", ex.Message); ;
            }
        }

        /// <summary>
        /// The combo text is saved first and put back last, because replacing the ItemsSource can
        /// change the text.
        /// </summary>
        private void LoadProfiles()
        {
            try
            {
                string selectedItem = ProfileComboBox.Text;

                userProfiles.Clear();
                ProfileManagerBase.GetProfiles(false).ToList().ForEach(profile => userProfiles.Add(profile));

                string domainUserName = String.Format(@"{0}\{1}", Environment.UserDomainName, Environment.UserName);
                // The current Windows account goes first in the list when no stored profile
                // matches it, ignoring case.
                if (userProfiles.Where(m=>m.Equals(domainUserName,StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                {
                    userProfiles.Insert(0, domainUserName);
                }
                ProfileComboBox.ItemsSource = userProfiles;
                ProfileComboBox.Text = selectedItem;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "LoadProfiles", "ErrorOccuredInLoadProfiles", ex.Message);
            }
        }

        /// <summary>
        /// This async void handler also runs when Enter is pressed in the password box. The button
        /// stays disabled while work is in progress and is re-enabled on each failure branch.
        /// Exceptions are only logged.
        /// </summary>
        private async void btnConnect_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                errormsgPanel.Visibility = Visibility.Collapsed;
                btnConnect.IsEnabled = false;

                SPConnection connectionViewModel = this.DataContext as SPConnection;
                connectionViewModel.ListItems.Clear();
                this.loadingProgressBar.Visibility = Visibility.Visible;

                // The list is found and read over REST (/_api), which SharePoint 2010 and older
                // do not have; such a site takes the legacy path below.
                if (await ConnectSourceSharePoint(connectionViewModel) && SPClaimsContext.IsRestApiAvailable(connectionViewModel._context.Web))
                {
                    connectionViewModel.SPOConnectionTextBoxValue = connectionViewModel.SPSiteConnectionUrl;
                    if (connectionViewModel._context != null && connectionViewModel._context.Web != null && connectionViewModel._context.Web.Title != null
                        && connectionViewModel._context.Web.Url != null)
                    {


                        var webcache =await connectionViewModel._context.GetWebAsync(connectionViewModel._context.Web.Url);

                        var url = connectionViewModel.SPSiteConnectionUrl.Replace(webcache.Url, "");
                        url = url.TrimEnd('/');
                        if (string.IsNullOrEmpty(url))
                        {
                            MessageBox.Show("Provide atleast one list or library folder");
                            loadingProgressBar.Visibility = Visibility.Collapsed;
                            return;
                        }
                       
                        // The export page sets IsExport when it finds and reads the list; only
                        // then does navigation happen.
                        await _exportPage.ExportSharePointLibraryAsync(connectionViewModel, url);

                        if (_exportPage.IsExport)
                        {
                            this.NavigationService.Navigate(_exportPage);
                            _exportPage.CheckAllColumns(connectionViewModel);

                            if (!string.IsNullOrWhiteSpace(url))
                            {
                                if(connectionViewModel.listCache.BaseType == SPBaseType.DocumentLibrary )
                                {
                                    url = connectionViewModel.listCache.ServerRelativeUrl.Replace(connectionViewModel.listCache.ParentWebUrl, "");
                                }

                                // The trimmed source URL is recorded with the web title and the
                                // file is saved; IsExport is reset so that the next click starts
                                // from false.
                                await this.AddtoRecentUrl(_sourceUrl, connectionViewModel._context.Web.Title);
                                await this.RecentSiteUrl.SaveAsync();
                                _exportPage.IsExport = false;

                                
                            }

                            url = null;

                        }
                        else
                        {
                            btnConnect.IsEnabled = true;
                        }

                    }
                }
                else
                {
                    // When the normal connect fails or finds no REST API, and the server reports
                    // SharePoint 2010 or older, the legacy remoting path is tried with the same
                    // credentials.
                    if ((int)connectionViewModel._context.VersionFamily <= (int)SPVersionFamily.SharePoint2010)
                    {
                        errormsgPanel.Visibility = Visibility.Collapsed;

                        ListCache list = await ConnectLegacySourceSharePoint(connectionViewModel);

                        if (list != null)
                        {
                            await _exportPage.ExportLegacySharePointLibraryAsync(connectionViewModel, list);

                            if (_exportPage.IsExport)
                            {
                                this.NavigationService.Navigate(_exportPage);
                                _exportPage.CheckAllColumns(connectionViewModel);
                                _exportPage.IsExport = false;
                            }
                            else
                            {
                                btnConnect.IsEnabled = true;
                            }
                        }
                        else
                        {
                            btnConnect.IsEnabled = true;
                        }
                    }
                    else
                    {
                        btnConnect.IsEnabled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "btnConnect_Click", "btnConnect_Click", ex.Message);
            }
        }

        /// <summary>
        /// Uses the Credentials field left by ConnectToSource, which is null in the cookie-only
        /// modes. The blocking remoting connect runs on a pool thread. Returns the list when the
        /// organizer connects, and null when it does not or when any exception occurs.
        /// </summary>
        internal async Task<ListCache> ConnectLegacySourceSharePoint(SPConnection connectionViewModel)
        {
            ListCache result = null;

            try
            {
                SPOrganizerSettings organizerSettings = new SPOrganizerSettings();
                SPOrganizer organizer = new SPOrganizer();
                organizerSettings.ConnectionSettings = new Dictionary<string, string>();
                organizerSettings.Credentials = (NetworkCredential)Credentials;
                organizer.Connect(organizerSettings);
                _organizer = organizer;

                // The index is read here on the UI thread, because the pool thread below must not
                // touch the control.
                int auth = SPConnectionOptions.SelectedIndex;

                Task processDisplayTask = Task.Factory.StartNew(() =>
                {
                    // The option index is cast by its number to the remoting enum, and the STS
                    // provider is fixed to the 2007 one.
                    if (organizer.ConnectSourceSharePoint(connectionViewModel.SPSiteConnectionUrl,
                        Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Sts2007,
                        (Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode)auth, _tempFolderPath))
                    {
                        result = organizer.GetList();
                        _list = result;
                    }
                });

                // The progress bar is hidden through the dispatcher whether the task succeeds or
                // fails.
                processDisplayTask.ContinueWith((T) => {

                    this.Dispatcher.Invoke(() =>
                    {
                        loadingProgressBar.Visibility = Visibility.Collapsed;
                    });
                });


                await processDisplayTask;
            }
            catch (Exception)
            {
            }

            return result;
        }

        /// <summary>
        /// The change runs on the application's dispatcher, and awaiting the operation waits until
        /// it has run. An entry is added only if none has the same name and URL, ignoring case.
        /// Saving is left to the caller.
        /// </summary>
        internal async Task AddtoRecentUrl(string url, string name)
        {
            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                try
                {
                    if (this.RecentSiteUrl == null)
                    {
                        this.RecentSiteUrl = new RecentSiteUrl();
                    }

                    if (this.RecentSiteUrl.RecentSites.Where(m => m.SiteName.Equals(name, StringComparison.InvariantCultureIgnoreCase) && m.SiteUrl.Equals(url, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                    {
                        this.RecentSiteUrl.RecentSites.Add(new RecentSiteItem() { SiteUrl = url, SiteName = name });
                    }

                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "AddtoRecentUrl", "SaveRecentSourceUrl", ex.Message);
                }
            }));
        }

        /// <summary>
        /// Enter in the password box runs the same connect handler as the button.
        /// </summary>
        private void tbPassword_PreviewKeyUp(object sender, System.Windows.Input.KeyEventArgs e)
        {
            if (e.Key == System.Windows.Input.Key.Return)
            {
                btnConnect_Click(this, e);
            }
        }
    }
}
