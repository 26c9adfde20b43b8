/*
 * Connects a WPF user control to a SharePoint source site by turning a user name and
 * authentication mode into either a cookie container or network credentials, then building a
 * SharePoint context and storing it in a SharePointConnectionViewModel. When the control loads,
 * the profile combo box is filled and preselected, and the password box may be prefilled so that
 * stored or default credentials are used instead of a typed password. ConnectSourceSharePoint
 * reads the URL, user name and mode from the main window, calls GetSourceCredentials and builds
 * the context from whatever that call left in Cookies or _sourceCredentials. ConnectToSource works
 * from the control's own inputs through Validate and the UserCredentials property, and reads
 * _sourceUrl, which is assigned only in ConnectSourceSharePoint.
 */
using MainApp;
using System;
using System.Threading.Tasks;
using System.Windows;
using System.Linq;
using System.Net;
using Pelvera.DMS;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPAuthenticationMode = Pelvera.DocKIT.Utilities.RequestManagement.SPAuthenticationMode;
using Pelvera.Dockit.Planner.ViewModel;
using Pelvera.Dockit.Planner.Core.SharePoint;
using System.Collections.ObjectModel;
using Pelvera.Dockit.Planner.Core.Utilities;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.Dockit.Planner.View
{
    /// <summary>
    /// Interaction logic for SharePointSourceConnection.xaml
    /// </summary>
    public partial class SharePointSourceConnection
    {
        /// <summary>
        /// Observable collection of user profile names
        /// </summary>
        private readonly ObservableCollection<string> userProfiles = [];

        /// <summary>
        /// Username
        /// </summary>
        private string userName = string.Empty;

        /// <summary>
        /// Password
        /// </summary>
        private string password = Constants.DefaultPassword;

        /// <summary>
        /// Domain name
        /// </summary>
        private string domainName = string.Empty;

        /// <summary>
        /// Source site URL
        /// </summary>
        private string _sourceUrl = string.Empty;
        /// <summary>
        /// _domainUserName, when set, is the profile that UserControl_Load preselects; _userName
        /// and _password are written only by the cloud identity branch of ConnectToSource.
        /// </summary>
        public string _userName = string.Empty;
        public string _password = string.Empty;
        public string _domainUserName = string.Empty;

        /// <summary>
        /// Source authentication mode
        /// </summary>
        private SPAuthenticationMode _authenticationMode;

        /// <summary>
        /// SharePoint source network credentials 
        /// </summary>
        private ICredentials _sourceCredentials;

        /// <summary>
        /// SharePoint cookie container
        /// </summary>
        internal CookieContainer Cookies;

        /// <summary>
        /// SharePoint Source network credentials
        /// </summary>
        internal ICredentials Credentials;

        /// <summary>
        ///  Initializes a new instance of the <see cref="SharePointSourceConnection"/> class
        /// </summary>
        public SharePointSourceConnection()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Method to Load user controls
        /// </summary>
        /// <param name="sender">Sender object</param>
        /// <param name="e">Event argument</param>
        private void UserControl_Load(object sender, RoutedEventArgs e)
        {
            // The list is filled before Text is set, so the current Windows account is already an
            // item when it is preselected.
            LoadUserProfiles();
            string DomainName = System.Environment.UserDomainName + Constants.BackSlash + System.Environment.UserName;
            if (string.IsNullOrWhiteSpace(_domainUserName))
            {
                ProfileComboBox.Text = DomainName;
            }
            else
            {
                ProfileComboBox.Text = _domainUserName;
            }
            // When the selected profile has stored credentials or is the logged-on account, the
            // box gets Constants.DefaultPassword and the Constants.Password tag; UserCredentials
            // checks both to pick stored or default credentials instead of the typed text.
            if (ProfileManagerBase.GetNetworkCredential(ProfileComboBox.Text) != null || string.Equals(DomainName, ProfileComboBox.Text, StringComparison.InvariantCultureIgnoreCase))
            {
                this.txtPassword.Password = Constants.DefaultPassword;
                this.txtPassword.Tag = Constants.Password;
            }
            else
            {
                // With no stored or default credential available, focus moves to the password box
                // so the user types one.
                this.txtPassword.Focus();
            }

            // WPF can raise Loaded again when the control re-enters the visual tree, so the
            // handler detaches itself and its prefill runs once.
            this.Loaded -= this.UserControl_Load;
        }

        /// <summary>
        /// Load user profiles
        /// </summary>
        private void LoadUserProfiles()
        {
            try
            {
                // The current entry is saved because the list is rebuilt and ItemsSource
                // reassigned below; it is restored afterwards so the user's text survives the
                // refresh.
                string selectedProfileName = ProfileComboBox.Text;

                this.userProfiles.Clear();

                ProfileManagerBase.GetProfiles(false).ToList().ForEach(profile => this.userProfiles.Add(profile));

                // Builds the logged-on account name with the DomainUserPattern format so it can be
                // matched against the saved profile names.
                string domainUserName = string.Format(Constants.DomainUserPattern, System.Environment.UserDomainName, System.Environment.UserName);

                // Adding default domain name and user name to Profile combo box - Fix for CM51279 and CM51280.
                if (this.userProfiles.Where(m => m.Equals(domainUserName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                {
                    // The account is inserted at the top only when no profile matches it
                    // case-insensitively, so it never appears twice.
                    this.userProfiles.Insert(0, domainUserName);
                }

                ProfileComboBox.ItemsSource = this.userProfiles;
                ProfileComboBox.Text = selectedProfileName;
            }
            catch (Exception ex)
            {
                // Any failure while reading profiles is logged as a warning; the combo box keeps
                // whatever state it reached.
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Constants.Log_SharePointConnection, Constants.Log_LoadUserProfile, [ex.Message]);
            }
        }

        /// <summary>
        /// Gets the absolute path of the given site URL.
        /// </summary>
        /// <param name="url">site Url</param>
        /// <returns>absolute path of the site URL</returns>
        private string GetSourceUrl(string url)
        {
            Uri uri = new(url);

            url = uri.AbsoluteUri;
            url = uri.AbsolutePath;

            return url;
        }

        /// <summary>
        /// Method to connect to SharePoint source site 
        /// </summary>
        /// <param name="connectionViewModel">connection ViewModel</param>
        /// <returns>returns true if connected otherwise false</returns>
        public async Task<bool> ConnectSourceSharePoint(SharePointConnectionViewModel connectionViewModel)
        {
            var mainWindow = Application.Current.MainWindow as MainWindow;

            // The view model URL is taken from the main window's SourceUrl, not from the control's
            // URL box.
            connectionViewModel.SPSourceSiteConnectionUrl = mainWindow.SourceUrl;

            // The local cache folder lies under the main window's FolderPath and is used only on
            // the credentials path below.
            var _localCachePath = System.IO.Path.Combine(mainWindow.FolderPath, Constants.SPLocalCachePath);

            bool returnSuccess = false;

            // _sourceUrl must be set before GetSourceCredentials, because its cookie path requests
            // cookies for this URL.
            this._sourceUrl = mainWindow.SourceUrl;

            SPClaimsContext spContext = new();

            try
            {
                // On success GetSourceCredentials has either filled Cookies (mode value 3) or set
                // _sourceCredentials for all other modes.
                bool credential = await this.GetSourceCredentials();

                if (credential)
                {
                    // Cookies is not cleared in this method, so a container left by an earlier
                    // ConnectToSource or mode 3 call is preferred over the credentials.
                    if (this.Cookies != null)
                    {
                        connectionViewModel._spContext = await SPClaimsContext.CreateContextAsync(connectionViewModel.SPSourceSiteConnectionUrl, this.Cookies);
                    }
                    else
                    {
                        connectionViewModel._spContext = await spContext.GetCreateContextAsync(connectionViewModel.SPSourceSiteConnectionUrl, this._sourceCredentials, _localCachePath, mainWindow.IsSPBatchTask);
                    }

                    // A null context returns false without setting SourceErrorMsg; only rejected
                    // credentials or an exception set that message.
                    if (connectionViewModel._spContext != null)
                    {
                        connectionViewModel.SourceContext = connectionViewModel._spContext;
                        // The context is stored twice, then its web is loaded and its Version
                        // string recorded; returnSuccess becomes true only after all three
                        // succeed.
                        connectionViewModel._sourcerWebCache = await SharePointConnectionViewModel.LoadWebAsync(connectionViewModel._spContext);
                        connectionViewModel.SourceSharePoint = connectionViewModel._spContext.Version.ToString();
                        returnSuccess = true;
                    }

                    return returnSuccess;
                }

                // Reached only when GetSourceCredentials returned false; the message names the URL
                // that failed.
                var ErrorMsg = string.Format(Constants.SharePointErrorMessage, connectionViewModel.SPSourceSiteConnectionUrl);

                connectionViewModel.SourceErrorMsg = ErrorMsg;

                returnSuccess = false;
            }
            catch (Exception ex)
            {
                // Every exception, from credentials, context creation or web loading, is logged as
                // a warning and turned into false with the same error message, so callers never
                // see a throw.
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Constants.Log_SharePointConnection, Constants.Log_ConnectSource, [ex.Message]);

                var ErrorMsg = string.Format(Constants.SharePointErrorMessage, connectionViewModel.SPSourceSiteConnectionUrl);

                connectionViewModel.SourceErrorMsg = ErrorMsg;

                returnSuccess = false;
            }

            return returnSuccess;
        }


        /// <summary>
        /// This method is to connect to SharePoint source site to get context
        /// </summary>
        /// <returns>return true if connected otherwise false</returns>
        private async Task<bool> ConnectToSource()
        {
            // Both are cleared first so a value left by an earlier attempt cannot be used after a
            // failed one.
            this.Cookies = null;

            this.Credentials = null;

            bool Result = false;
            try
            {
                if (this.Validate())
                {
                    // The selected index is cast straight to the enum, so the order of items in
                    // SPConnectionOptions must match the enum order.
                    var mode = (SPAuthenticationMode)SPConnectionOptions.SelectedIndex;

                    if (mode == SPAuthenticationMode.CloudIdentity)
                    {
                        // The cast assumes UserCredentials returns a NetworkCredential; any
                        // exception here is caught below, logged and yields false.
                        NetworkCredential userCredentials = (NetworkCredential)this.UserCredentials;
                        // Cloud identity sign-in goes through MsOnlineClaimsHelper with the
                        // resolved user and password, and only its cookie container is kept.
                        var onlineSharePointClaimsHelper = new MsOnlineClaimsHelper(this._sourceUrl, userCredentials.UserName, userCredentials.Password);
                        this.Cookies = onlineSharePointClaimsHelper.CookieContainer;
                        _userName = userCredentials.UserName;
                        // The stored password is the raw password box text, not the password
                        // inside the credential.
                        _password = txtPassword.Password;
                        // Success here needs only a non-empty user name; whether the cookies are
                        // valid is not checked.
                        if (userCredentials.UserName != "")
                        {
                            Result = true;
                        }
                    }
                    else if (mode == SPAuthenticationMode.Forms)
                    {
                    }
                    else if (mode == SPAuthenticationMode.Windows)
                    {
                        // Repeats the load-time prefill for the current selection: stored or
                        // logged-on account credentials get the default password and tag,
                        // otherwise the password box gets focus.
                        var DomainName = System.Environment.UserDomainName + Constants.BackSlash + System.Environment.UserName;

                        if (ProfileManagerBase.GetNetworkCredential(ProfileComboBox.Text) != null || string.Equals(DomainName, ProfileComboBox.Text, StringComparison.InvariantCultureIgnoreCase))
                        {
                            this.txtPassword.Password = Constants.DefaultPassword;
                            this.txtPassword.Tag = Constants.Password;
                        }
                        else
                        {
                            this.txtPassword.Focus();
                        }

                        this.Loaded -= this.UserControl_Load;
                    }
                    else
                    {

                        // Any mode not matched above requests cookies for _sourceUrl, and only a
                        // non-null container counts as success.
                        this.Cookies = await SPClaimsContext.GetCookiesAsync(this._sourceUrl, true);

                        if (this.Cookies != null)
                        {
                            Result = true;
                        }
                    }
                }
                else
                {
                    // Validate may already have shown inline text for an empty URL; this dialog
                    // appears for every validation failure.
                    MessageBox.Show(Constants.ConnectionValidationErrorMessage, Constants.ValidationErrorTitle, MessageBoxButton.OK, MessageBoxImage.Warning);
                }
            }
            catch (Exception ex)
            {
                // Failures here are logged as errors, while ConnectSourceSharePoint logs as
                // warnings.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.Log_SharePointConnection, Constants.Log_SharePointSourceConnection, [ex.Message]);

                Result = false;
            }

            return Result;
        }


        /// <summary>
        /// This method is to get source SharePoint site credentials
        /// </summary>
        /// <returns>return true if got credentials otherwise false</returns>
        private async Task<bool> GetSourceCredentials()
        {
            var mainWindow = Application.Current.MainWindow as MainWindow;

            // The user name comes from the main window; the control's combo box is not read in
            // this method.
            this.userName = mainWindow.SourceUserName;

            // Because password is reset to Constants.DefaultPassword, every NetworkCredential
            // built below carries that constant as its password.
            this.password = Constants.DefaultPassword;

            // Mode strings are compared exactly and case-sensitively; any other value, including
            // null, falls through to CloudIdentity.
            if (mainWindow.SourceAuthenticationMode == "Windows")
            {
                this._authenticationMode = SPAuthenticationMode.Windows;
            }
            else if (mainWindow.SourceAuthenticationMode == "Forms")
            {
                this._authenticationMode = SPAuthenticationMode.Forms;
            }
            else if (mainWindow.SourceAuthenticationMode == "Federated")
            {
                // "Federated" maps to the raw enum value 3, which is then handled only through
                // cookies.
                this._authenticationMode = (SPAuthenticationMode)3;
            }
            else
            {
                this._authenticationMode = SPAuthenticationMode.CloudIdentity;
            }

            // Mode value 3 leaves _sourceCredentials unchanged and succeeds only when a cookie
            // container is returned.
            if (_authenticationMode == (SPAuthenticationMode)3)
            {
                this.Cookies = await SPClaimsContext.GetCookiesAsync(this._sourceUrl, true);

                if (this.Cookies != null)
                {
                    return true;
                }

                return false;
            }
            else
            {
                // Checking windows domain user credentials
                if (string.Equals(this.userName, System.Environment.UserDomainName + Constants.BackSlash + System.Environment.UserName, StringComparison.InvariantCultureIgnoreCase) && string.Compare(Constants.DefaultPassword, this.password, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    // The logged-on account with the default password uses the process's own
                    // Windows credentials.
                    this._sourceCredentials = CredentialCache.DefaultNetworkCredentials;
                }

                // Checking Profile is available to get credentials
                else if ((string.Compare(Constants.DefaultPassword, this.password, StringComparison.InvariantCultureIgnoreCase) == 0) && (ProfileManagerBase.IsProfileExists(this.userName)))
                {
                    // A saved profile under this user name supplies its stored network credential.
                    this._sourceCredentials = ProfileManagerBase.GetNetworkCredential(this.userName);
                }

                // Checking username using domain name (xxx\useraccount)
                else if (this.userName.Contains(Constants.BackSlash) && !this.userName.StartsWith(Constants.BackSlash) && !this.userName.EndsWith(Constants.BackSlash))
                {
                    // Getting Domain Name
                    this.domainName = this.userName.Substring(0, this.userName.IndexOf(Constants.BackSlash));

                    // Getting User Name
                    this.userName = this.userName.Substring((this.userName.IndexOf(Constants.BackSlash) + 1));

                    // "CORP\svc" gives domain "CORP" and user "svc"; only the first backslash
                    // splits, so "A\b\c" gives user "b\c", and the user name field is overwritten
                    // with the bare name.
                    this._sourceCredentials = new NetworkCredential(this.userName, this.password, this.domainName);
                }
                else
                {
                    // checking domain\username and username\domain
                    if (this.userName.StartsWith(Constants.BackSlash) || this.userName.EndsWith(Constants.BackSlash) || this.userName.StartsWith(Constants.ForwardSlash) || this.userName.EndsWith(Constants.ForwardSlash))
                    {
                        // A name starting or ending with either slash matches no supported form,
                        // so no credential is set and false is returned.
                        return false;
                    }

                    else
                    {
                        // A plain name without a domain gets a credential with no domain.
                        this._sourceCredentials = new NetworkCredential(this.userName, this.password);
                    }
                }
            }

            // Every branch outside mode 3 that did not return false ends here with
            // _sourceCredentials assigned.
            return true;
        }

        #region CredentialBlock

        /// <summary>
        /// Gets or sets object for UserCredential through different authentication modes 
        /// </summary>
        private ICredentials UserCredentials
        {
            get
            {
                // Handles default windows user profile credentials using DefaultCredentials
                string domainName = string.Empty; string userName = string.Empty;

                var password = new System.Security.SecureString();
                // A new SecureString is filled from the password box on each read, so a credential
                // always reflects the current text.
                foreach (char letter in txtPassword.Password)
                {
                    password.AppendChar(letter);
                }

                // The logged-on account together with the default password gives the process's
                // default credentials.
                if ((string.Equals(System.Environment.UserDomainName + Constants.BackSlash + System.Environment.UserName, ProfileComboBox.Text, StringComparison.InvariantCultureIgnoreCase)) && (string.Compare(Constants.DefaultPassword, txtPassword.Password, StringComparison.InvariantCultureIgnoreCase) == 0))
                {
                    return CredentialCache.DefaultCredentials;
                }

                // The Constants.Password tag plus the default password text means the box was
                // prefilled for a stored profile, so the saved credential is looked up.
                if ((string.Compare(txtPassword.Tag.ToString(), Constants.Password, StringComparison.InvariantCultureIgnoreCase) == 0) && string.Compare(Constants.DefaultPassword, txtPassword.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    var getCredential = ProfileManagerBase.GetNetworkCredential(this.ProfileComboBox.Text);

                    // When the lookup yields the default credentials object, the profile text is
                    // split into user and domain and combined with the password box text instead.
                    if (getCredential == CredentialCache.DefaultCredentials)
                    {
                        if (ProfileManagerBase.GetUserAndDomainName(this.ProfileComboBox.Text.Trim(), ref userName, ref domainName))
                        {
                            return new NetworkCredential(userName, password, domainName);
                        }
                        else
                        {
                            LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Constants.Log_ConnectionViewModel, Constants.Log_GetUserandDomainName, Constants.NoValidInput);

                            return CredentialCache.DefaultCredentials;
                        }
                    }
                    return getCredential;
                }

                // Otherwise the typed password is used with the user and domain parsed from the
                // profile text; if that parse fails, a warning is logged and the default
                // credentials are returned.
                if (ProfileManagerBase.GetUserAndDomainName(this.ProfileComboBox.Text.Trim(), ref userName, ref domainName))
                {
                    return new NetworkCredential(userName, password, domainName);
                }
                else
                {
                    LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Constants.Log_ConnectionViewModel, Constants.Log_GetUserandDomainName, Constants.NoValidInput);

                    return CredentialCache.DefaultCredentials;
                }
            }
            set
            {
                this.UserCredentials = value;
            }
        }

        /// <summary>
        /// Validates inputs
        /// </summary>
        /// <returns>true if all inputs are provided</returns>
        private bool Validate()
        {
            try
            {
                // The error text is hidden first so a message from an earlier attempt does not
                // stay visible after a valid retry.
                this.txtErrorMsg.Visibility = Visibility.Collapsed;
                if (string.IsNullOrEmpty(this.txtUrl.Text))
                {
                    this.txtErrorMsg.Visibility = Visibility.Visible;
                    this.txtErrorMsg.Text = Constants.ConnectionURLStringEmptyMessage;
                    return false;
                }
                else if (this.SPConnectionOptions.SelectedIndex != 0)
                {
                    // Index 0 needs only a URL; any other option also needs a profile and a
                    // password, and these failures set no inline message.
                    if (this.ProfileComboBox.Text == string.Empty)
                    {
                        return false;
                    }
                    if (this.txtPassword.Password == string.Empty)
                    {
                        return false;
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                // Any exception during validation is logged as an error and treated as invalid
                // input.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.Log_ConnectionViewModel, Constants.Log_Validate, [ex.Message]);
                return false;
            }
        }

        #endregion
    }
}
