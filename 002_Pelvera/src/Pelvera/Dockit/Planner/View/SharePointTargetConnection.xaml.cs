/*
 * Connects the planner to a target SharePoint site and gathers the credentials for it from a WPF
 * user control. When the control loads, it fills a profile combo box with the saved profiles plus
 * the current Windows logon and preselects one. ConnectTargetSharePoint reads the target URL and
 * authentication mode from the main window. It gets either an ICredentials object or, for
 * federated mode, a cookie container through GetTargetCredentials, then builds a claims context
 * and stores it with its web cache on the view model. When source and target URLs match, it reuses
 * the source context instead. The Credentials, Cookies and _sourceUrl fields carry state between
 * these methods, so ConnectTargetSharePoint must set _sourceUrl before GetTargetCredentials reads
 * it.
 */
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DMS;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPAuthenticationMode = Pelvera.DocKIT.Utilities.RequestManagement.SPAuthenticationMode;
using Pelvera.Dockit.Planner.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.SharePoint;
using Pelvera.Dockit.Planner.Core.Utilities;
using Pelvera.Dockit.Planner.ViewModel;

namespace Pelvera.Dockit.Planner.View
{
    /// <summary>
    /// Interaction logic for SharePointTargetConnection.xaml
    /// </summary>
    public partial class SharePointTargetConnection : UserControl
    {
        /// <summary>
        /// Backing list for ProfileComboBox; LoadUserProfiles clears and refills this same instance
        /// instead of replacing it.
        /// </summary>
        ObservableCollection<string> userProfiles = new ObservableCollection<string>();

        private string userName = string.Empty;

        /// <summary>
        /// GetTargetCredentials resets this to SharePointDefaultValues.Empty on every call, so its
        /// branches that compare against that value always match on the password side.
        /// </summary>
        private string password = SharePointDefaultValues.Empty;

        private string domainName = string.Empty;
        /// <summary>
        /// ConnectTargetSharePoint stores the main window's TargetUrl here, and both cookie
        /// requests for federated sign-in read it.
        /// </summary>
        private string _sourceUrl = string.Empty;
        public string _userName = string.Empty;
        public string _password = string.Empty;
        /// <summary>
        /// Read once in UserControl_Loaded to preselect a profile; when blank, the current Windows
        /// logon is preselected instead.
        /// </summary>
        public string _domainUserName = string.Empty;
        /// <summary>
        /// Set by GetTargetCredentials from the main window's authentication mode string.
        /// </summary>
        private SPAuthenticationMode _authenticationMode;
        /// <summary>
        /// ConnectTargetSharePoint uses Cookies whenever they are non-null and passes Credentials
        /// only otherwise.
        /// </summary>
        internal ICredentials Credentials;
        internal CookieContainer Cookies;
        public SharePointTargetConnection()
        {
            this.InitializeComponent();

        }

        private void SPConnect_Click(object sender, RoutedEventArgs e)
        {
        }
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            this.LoadUserProfiles();

            string logonName = Environment.UserDomainName + "\\" + Environment.UserName;

            if (string.IsNullOrWhiteSpace(this._domainUserName))
            {
                this.ProfileComboBox.Text = logonName;
            }
            else
            {
                this.ProfileComboBox.Text = this._domainUserName;
            }

            // A stored credential for the selected profile, or the current logon, needs no typed
            // password. The box is given the placeholder value and tagged DefaultMarker, and
            // UserCredentials later checks that tag to pick the stored profile; any other profile
            // gets focus for typing.
            if (ProfileManagerBase.GetNetworkCredential(this.ProfileComboBox.Text) != null)
            {
                this.txtPassword.Password = SharePointDefaultValues.Empty;
                this.txtPassword.Tag = SharePointDefaultValues.DefaultMarker;
            }
            else if (string.Equals(logonName, this.ProfileComboBox.Text, StringComparison.InvariantCultureIgnoreCase))
            {
                this.txtPassword.Password = SharePointDefaultValues.Empty;
                this.txtPassword.Tag = SharePointDefaultValues.DefaultMarker;
            }
            else
            {
                this.txtPassword.Focus();
            }

            // Loaded can fire again when the control re-enters the visual tree, so the handler
            // unsubscribes itself to run its setup only once.
            this.Loaded -= this.UserControl_Loaded;
        }
        private void LoadUserProfiles()
        {
            try
            {
                // Clearing the bound list can reset the combo box text, so the selection is saved
                // here and restored at the end.
                string lastSelectedProfile = this.ProfileComboBox.Text;

                this.userProfiles.Clear();

                ProfileManagerBase.GetProfiles(false).ToList().ForEach(profile => { this.userProfiles.Add(profile); });

                string domainUserName = string.Format("{0}\\{1}", Environment.UserDomainName, Environment.UserName);

                string userExists = this.userProfiles.Where(m => (m.Equals(domainUserName, StringComparison.InvariantCultureIgnoreCase))).FirstOrDefault();

                if (userExists == null)
                {
                    this.userProfiles.Insert(0, domainUserName);
                }
                this.ProfileComboBox.ItemsSource = this.userProfiles;

                this.ProfileComboBox.Text = lastSelectedProfile;
            }
            catch (Exception ex)
            {
                // Errors are logged and not rethrown, so after a failure the list may be left
                // empty or partly filled.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SharePointConnection", "LoadUserProfiles()", new string[] { ex.Message });
            }
        }
        internal string GetTargetUrl()
        {
            var url = txtUrl.Text.Trim();
            return url;
        }
        /// <summary>
        /// Returns true only when a usable target context ends up on the view model; on any failure
        /// it sets TargetErrorMsg and returns false.
        /// </summary>
        internal async Task<bool> ConnectTargetSharePoint(SharePointConnectionViewModel connectionVieModel)
        {

            MainApp.MainWindow window = System.Windows.Application.Current.MainWindow as MainApp.MainWindow;
            connectionVieModel.SPTargetSiteConnectionUrl = window.TargetUrl;
            bool result = false;
            SPClaimsContext context = new SPClaimsContext();
            // Each call gets a fresh GUID-named subfolder under the main window's folder path,
            // used as the local cache path when creating a credential-based context.
            string _localCachePath = Path.Combine(window.FolderPath, Guid.NewGuid().ToString());

            _sourceUrl = window.TargetUrl;
            try
            {
                // The case-insensitive comparison means a target that differs from the source only
                // by letter case reuses the source connection.
                if (!string.Equals(connectionVieModel.SPSourceSiteConnectionUrl, connectionVieModel.SPTargetSiteConnectionUrl, StringComparison.InvariantCultureIgnoreCase))
                {
                    var res = await GetTargetCredentials();
                    if (res)
                    {
                        // Non-null Cookies mean federated sign-in; otherwise the context is built
                        // from Credentials.
                        if (Cookies != null)
                        {
                            (connectionVieModel._spContext) = await SPClaimsContext.CreateContextAsync(connectionVieModel.SPTargetSiteConnectionUrl, Cookies);
                        }
                        else
                        {
                            (connectionVieModel._spContext) = await context.GetCreateContextAsync(connectionVieModel.SPTargetSiteConnectionUrl, Credentials, _localCachePath, window.IsSPBatchTask);
                        }
                        // A null context leaves result false without setting TargetErrorMsg.
                        if (connectionVieModel._spContext != null)
                        {
                            connectionVieModel.TargetContext = connectionVieModel._spContext;
                            connectionVieModel._targetWebCache = await SharePointConnectionViewModel.LoadWebAsync(connectionVieModel._spContext);
                            connectionVieModel.TargetSharePoint = connectionVieModel._spContext.Version.ToString();
                            result = true;
                        }
                    }
                    else
                    {
                        // GetTargetCredentials returns false only for a user name it cannot parse,
                        // such as one starting or ending with a backslash.
                        string Message = string.Format("{0} : Invalid credentials", connectionVieModel.SPTargetSiteConnectionUrl);
                        connectionVieModel.TargetErrorMsg = Message;
                        result = false;
                    }
                }
                else
                {
                    // If the source and the target URLs are same, Set the source context object as to the target context object.
                    connectionVieModel.TargetContext = connectionVieModel.SourceContext;
                    connectionVieModel._targetWebCache = connectionVieModel.SourceWebCache;
                    connectionVieModel.TargetSharePoint = connectionVieModel.SourceContext.Version.ToString();
                    result = true;
                }
            }
            catch (Exception ex)
            {
                // Any exception, including from context creation or web loading, is logged as a
                // warning and reported with the same invalid-credentials message.
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, "SharePointConnection", "ConnectTargetSharePoint()", new string[] { ex.Message });
                string Message = string.Format("{0} : Invalid credentials", connectionVieModel.SPTargetSiteConnectionUrl);
                connectionVieModel.TargetErrorMsg = Message;
                result = false;
            }
            return result;
        }
        /// <summary>
        /// Maps the main window's mode string to SPAuthenticationMode and fills Credentials, or
        /// Cookies for federated mode.
        /// </summary>
        async private Task<bool> GetTargetCredentials()
        {
            MainApp.MainWindow window = System.Windows.Application.Current.MainWindow as MainApp.MainWindow;
            userName = window.TargetUserName;
            password = SharePointDefaultValues.Empty;
            // Any mode string other than the three named ones falls through to CloudIdentity.
            if (window.TargetAuthenticationMode == SharePointDefaultValues.AuthenticationModeWindows)
            {
                _authenticationMode = SPAuthenticationMode.Windows;
            }
            else if (window.TargetAuthenticationMode == SharePointDefaultValues.AuthenticationModeForms)
            {
                _authenticationMode = SPAuthenticationMode.Forms;
            }
            else if (window.TargetAuthenticationMode == SharePointDefaultValues.AuthenticationModeFederatedIdentity)
            {
                _authenticationMode = SPAuthenticationMode.Federated;
            }
            else
            {
                _authenticationMode = SPAuthenticationMode.CloudIdentity;
            }

            if (_authenticationMode != SPAuthenticationMode.Federated)
            {
                // Checks run in this order: current logon with the default password uses the
                // process's network credentials; a saved profile uses its stored credential;
                // otherwise the name is parsed. For example, "CORP\jdoe" splits at the first
                // backslash into domain "CORP" and user "jdoe".
                if (string.Equals(userName, Environment.UserDomainName + "\\" + Environment.UserName, StringComparison.InvariantCultureIgnoreCase) && string.Compare(SharePointDefaultValues.Empty, password, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    Credentials = (ICredentials)CredentialCache.DefaultNetworkCredentials;
                }
                else if (string.Compare(SharePointDefaultValues.Empty, password, StringComparison.InvariantCultureIgnoreCase) == 0 && ProfileManagerBase.IsProfileExists(userName))
                {
                    Credentials = ProfileManagerBase.GetNetworkCredential(userName);
                }
                else if (userName.Contains("\\") && !userName.StartsWith("\\") && !userName.EndsWith("\\"))
                {
                    domainName = userName.Substring(0, userName.IndexOf("\\"));
                    userName = userName.Substring(userName.IndexOf("\\") + 1);

                    Credentials = new NetworkCredential(userName, password, domainName);
                }
                else if (!userName.StartsWith("\\") && !userName.EndsWith("\\") && !userName.StartsWith(SharePointDefaultValues.DomainNameSeparator2) && !userName.EndsWith(SharePointDefaultValues.DomainNameSeparator2))
                {
                    Credentials = new NetworkCredential(userName, password);
                }
                else
                {
                    // The only false return; a malformed name never reaches context creation.
                    return false;
                }
            }
            else
            {
                // Federated sign-in needs no user name; the cookies are fetched for the URL in
                // _sourceUrl.
                Cookies = await SPClaimsContext.GetCookiesAsync(_sourceUrl, true);
                return true;
            }
            return true;
        }
        /// <summary>
        /// Clears both Credentials and Cookies first so an earlier connection attempt cannot leak
        /// into this one, then builds them from the form fields.
        /// </summary>
        async private Task<bool> ConnectToSource()
        {
            Cookies = null;
            Credentials = null;
            bool Result = false;
            try
            {
                if (this.Validate())
                {
                    // The combo box index is cast straight to the enum, so the option order in the
                    // control must match the enum values.
                    var SPConnectionOption = (SPAuthenticationMode)this.SPConnectionOptions.SelectedIndex;
                    if (SPConnectionOption == SPAuthenticationMode.CloudIdentity)
                    {
                        var credentials = (NetworkCredential)this.UserCredentials;
                        // Cloud identity gets a cookie container from MsOnlineClaimsHelper and
                        // succeeds when the user name is non-empty.
                        MsOnlineClaimsHelper helper = new MsOnlineClaimsHelper(_sourceUrl, credentials.UserName, credentials.Password);
                        Cookies = helper.CookieContainer;
                        _userName = credentials.UserName;
                        _password = this.txtPassword.Password;
                        if (credentials.UserName != "")
                        {
                            Result = true;
                        }
                    }
                    else if (SPConnectionOption == SPAuthenticationMode.Windows)
                    {
                        var credentials = (NetworkCredential)this.UserCredentials;
                        _userName = string.Format("{0}\\{1}", credentials.Domain, credentials.UserName);
                        _password = credentials.Password;
                        Credentials = credentials;
                        if (credentials.UserName != "" && credentials.Password != "")
                        {
                            Result = true;
                        }

                        // These assignments replace the values set just above, so _userName and
                        // _password end up holding the combo box text and the typed password.
                        // Result is true if either pair is non-empty.
                        _userName = this.ProfileComboBox.Text;
                        _password = this.txtPassword.Password;
                        if (_userName != "" && _password != "")
                            Result = true;
                    }
                    else
                    {
                        // Any other option requests federated cookies and succeeds when some are
                        // returned.
                        Cookies = await SPClaimsContext.GetCookiesAsync(_sourceUrl, true);
                        if (Cookies != null)
                            Result = true;
                    }
                }
                else
                {
                    // Validate returns false without a message for a missing profile or password,
                    // so this message box is the user's only notice in that case.
                    MessageBox.Show("Please enter credentials.", "Error Submitting", MessageBoxButton.OK, MessageBoxImage.Warning);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "ConnectionControl", "ConnectToSourceSite", new string[] { ex.Message });
                Result = false;
            }
            return Result;
        }
        /// <summary>
        /// Builds credentials from the profile combo box and password box; the typed password is
        /// copied character by character into a SecureString.
        /// </summary>
        private ICredentials UserCredentials
        {
            get
            {
                string domainName = string.Empty; ;
                string userName = string.Empty;
                SecureString securePassword = new SecureString();
                string password = txtPassword.Password;
                for (int i = 0; i < password.Length; i++)
                {
                    char c = password[i];
                    securePassword.AppendChar(c);
                }
                string logonName = Environment.UserDomainName + "\\" + Environment.UserName;
                // The current logon with the default password maps to the process's own
                // credentials.
                if (string.Equals(logonName, this.ProfileComboBox.Text, StringComparison.InvariantCultureIgnoreCase) && string.Compare(SharePointDefaultValues.Empty, this.txtPassword.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    return CredentialCache.DefaultCredentials;
                }
                else
                {
                    // DefaultMarker tag plus an empty password means the stored profile is used;
                    // only if it yields the default credentials is the combo text parsed into
                    // domain and user.
                    if (string.Compare(this.txtPassword.Tag.ToString(), SharePointDefaultValues.DefaultMarker, StringComparison.InvariantCultureIgnoreCase) == 0 && string.Compare(SharePointDefaultValues.Empty, this.txtPassword.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                    {
                        //Default profil
                        ICredentials credentials = ProfileManagerBase.GetNetworkCredential(ProfileComboBox.Text);
                        if (credentials == CredentialCache.DefaultCredentials)
                        {
                            if (ProfileManagerBase.GetUserAndDomainName(ProfileComboBox.Text.Trim(), ref domainName, ref userName))
                            {
                                return new NetworkCredential(domainName, securePassword, userName);
                            }
                            else
                            {
                                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, "SharePointConnection", "GetCredentials()", new string[] { SharePointDefaultValues.InvalidCredentialsMessage });
                                return CredentialCache.DefaultCredentials;
                            }
                        }
                        else
                            return credentials;

                    }
                    else
                    {
                        // A typed password is paired with the domain and user parsed from the
                        // combo text; if parsing fails, a warning is logged and default
                        // credentials are returned.
                        if (ProfileManagerBase.GetUserAndDomainName(ProfileComboBox.Text.Trim(), ref domainName, ref userName))
                        {
                            return new NetworkCredential(domainName, securePassword, userName);
                        }
                        LogService.ActiveLogWriter.WriteWarning(Guid.Empty, "SharePointConnection", "GetCredentials()", new string[] { SharePointDefaultValues.InvalidCredentialsMessage });
                        return CredentialCache.DefaultCredentials;
                    }
                }
            }
            set { UserCredentials = value; }

        }
        private bool Validate()
        {
            try
            {
                // The error text is hidden first so a message from an earlier attempt does not
                // stay on screen.
                this.txtErrorMsg.Visibility = Visibility.Collapsed;
                if (string.IsNullOrEmpty(this.txtUrl.Text))
                {
                    this.txtErrorMsg.Visibility = Visibility.Visible;
                    this.txtErrorMsg.Text = "Please enter URL";
                    return false;
                }
                else
                {
                    // For any option index other than 3, both a profile and a password are
                    // required; index 3 needs only the URL.
                    if (this.SPConnectionOptions.SelectedIndex != 3)
                    {
                        if (this.ProfileComboBox.Text == "")
                        {
                            return false;
                        }
                        else
                        {
                            if (this.txtPassword.Password == "")
                            {
                                return false;
                            }
                            else
                            {
                                return true;
                            }
                        }
                    }
                    else
                        return true;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SharePointConnection", "Validate()", new string[] { ex.Message });
                return false;
            }
        }
    }
}
