/*
 * A WPF user control that collects a SharePoint site URL, an authentication mode, a user name and
 * a password, turns them into credentials or cookies, and opens a claims context for the site. The
 * connect button, or an outside caller, runs ConnectSourceSharePoint, which calls
 * GetCredentialsAndCookies; that validates the form and picks a path from the combo box index cast
 * to SPAuthenticationMode. The path fills the shared Cookies, Credentials, _userName and _password
 * fields. ConnectSourceSharePoint then builds the context, fills the view model in DataContext and
 * the ConnectionBase it is given, and saves the profile. On load the password box shows a mask for
 * known accounts, and its Tag records whether that mask is still untouched.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Net;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.DocKIT.Core.Logging;
using System.Linq;
using System.Collections.ObjectModel;
using Pelvera.DocKIT.Core.SharePoint;
using System.Security;
using System.Security.Cryptography;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;


namespace Pelvera.DocKIT.UX.View
{
    public partial class SharePointConnection : UserControl
    {
        /// <summary>
        /// Items source for the user name combo box, rebuilt by LoadKnownUsers from the saved
        /// profiles plus the current Windows account.
        /// </summary>
        private ObservableCollection<string> _knownUsers = new ObservableCollection<string>();
        /// <summary>
        /// Site URL copied from the text box at the start of each connect; the credential and
        /// cookie helpers read it instead of the view model.
        /// </summary>
        private string _resulUrl = string.Empty;

        /// <summary>
        /// GetCredentialsAndCookies resets Credentials and Cookies to null on every attempt.
        /// ConnectSourceSharePoint uses Cookies whenever it is non-null and Credentials otherwise,
        /// so the mode that filled them decides how the context is built.
        /// </summary>
        public System.Net.ICredentials Credentials;
        public CookieContainer Cookies;
        /// <summary>
        /// _userName and _password hold what the last credential pass resolved, and they are what
        /// AddProfile and UpdateProfile store after a successful connect.
        /// </summary>
        public string _userName = string.Empty;
        public string _password = string.Empty;
        /// <summary>
        /// When set before the control loads, this name replaces the current Windows account as the
        /// user name first shown in the combo box.
        /// </summary>
        public string _domainUserName = string.Empty;
        public SharePointConnection()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Focus that arrives by the Tab key selects the whole password, so typing replaces the
        /// text, the mask included, instead of adding to it.
        /// </summary>
        private void HandleTabKeyFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            if (e.KeyboardDevice.IsKeyDown(Key.Tab))
            {
                (sender as PasswordBox).SelectAll();
            }
        }
        
        /// <summary>
        /// Reloads the stored profiles into the list, then puts the current domain account at the
        /// top if no profile already equals it. A failure is only logged.
        /// </summary>
        private void LoadKnownUsers()
        {
            try
            {
                // The user's entry is saved before the list is rebuilt and rebound, and it is
                // written back at the end so the rebinding does not lose it.
                string currentKnownUsers = txtS_conn_username.Text;
                _knownUsers.Clear();
                ProfileManagerBase.GetProfiles(false).ToList().ForEach(p => _knownUsers.Add(p));
                string domainUserName = String.Format(SR.S_Conn_Username, Environment.UserDomainName, Environment.UserName);
                // The match ignores case, so the current account is added at most once even when a
                // profile stores it with different casing.
                if (_knownUsers.Where(p => p.Equals(domainUserName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                {
                    _knownUsers.Insert(0, domainUserName);
                }
                txtS_conn_username.ItemsSource = _knownUsers;
                txtS_conn_username.Text = currentKnownUsers;
                
            }
            catch (Exception exp)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.GEN_Conn_Source, SR.S_Conn_FailedGetKnownUser, exp.Message);
            }

        }


        /// <summary>
        /// The control's Tag is passed as the ConnectionBase, so Tag must hold that panel before
        /// the button is clicked; the bool result is not used here.
        /// </summary>
        private async void btnS_Conn_Connect_Click(object sender, RoutedEventArgs e)
        {
            await ConnectSourceSharePoint(this.Tag as ConnectionBase);
        }

        /// <summary>
        /// Returns true only when login data was obtained, a context was created, and the site is
        /// not of the SharePoint 2007 family. Every outcome turns the button back on and hides the
        /// progress bar, and each failure sets SourceErrorMsg and shows the error grid on
        /// connectionBase. A null context takes the success branch, where reading its Web throws
        /// and the outer catch reports the site as unreachable.
        /// </summary>
        public async System.Threading.Tasks.Task<bool> ConnectSourceSharePoint(IConnectionResults connectionBase)
        {
            try
            {
                SPConnectionViewModel spConnectionViewModel = this.DataContext as SPConnectionViewModel;
                // The button is turned off and the progress bar shown before any await, so a
                // second click cannot start a parallel attempt while this one runs.
                btnS_Conn_Connect.IsEnabled = false;
                this.progress_spo.Visibility = Visibility.Visible;
                // The URL goes to the view model, for context creation and error text, and to
                // _resulUrl, for the credential and cookie helpers.
                spConnectionViewModel.SPOSiteConnectionUrl = txtS_Conn_SiteUrl.Text;
                _resulUrl = txtS_Conn_SiteUrl.Text;
                bool connected = await GetCredentialsAndCookies();
                if (connected)
                {
                    // MSOnline, Forms and the default modes set Cookies. Forms also sets
                    // Credentials, but the cookie still wins here; NTLM leaves Cookies null, so
                    // its credential is used.
                    if (Cookies != null)
                    {
                        spConnectionViewModel._spContext = await SPClaimsContext.CreateContextAsync(spConnectionViewModel.SPOSiteConnectionUrl, Cookies);
                    }
                    else
                    {
                        spConnectionViewModel._spContext = await SPClaimsContext.CreateContextAsync(spConnectionViewModel.SPOSiteConnectionUrl, Credentials);
                    }
                    if (spConnectionViewModel._spContext != null && spConnectionViewModel._spContext.VersionFamily == SPVersionFamily.SharePoint2007)

                    {
                        spConnectionViewModel.SourceErrorMsg = string.Format(SR.S_Conn_Version2007, spConnectionViewModel.SPOSiteConnectionUrl);
                        this.btnS_Conn_Connect.IsEnabled = true;
                        this.progress_spo.Visibility = Visibility.Hidden;
                        connectionBase.gridSourceErrorMessge.Visibility = Visibility.Visible;
                        return false;
                    }
                    else
                    {
                        // The combo index is cast straight to the enum, so the order of items in
                        // the combo box must match the SPAuthenticationMode values.
                        spConnectionViewModel._settings.profileManager.SourceAuthenticationMode = (SPAuthenticationMode)this.cmb_Authen_Options.SelectedIndex;
                        spConnectionViewModel._settings.profileManager.SourceProfileName = txtS_conn_username.Text;
                        spConnectionViewModel._settings.profileManager.SourceProfileName = spConnectionViewModel._settings.profileManager.SourceProfileName.Trim();
                        // With no authentication the profile name is cleared and nothing is
                        // stored; otherwise the name and password resolved by
                        // GetCredentialsAndCookies are added as a profile.
                        if (spConnectionViewModel._settings.profileManager.SourceAuthenticationMode != SPAuthenticationMode.None)
                        {
                            ProfileManagerBase.AddProfile(_userName, _password);
                        }
                        else
                        {
                            spConnectionViewModel._settings.profileManager.SourceProfileName = "";
                        }
                        // Site title, URL, full version and profile name from the new context fill
                        // the info panel on connectionBase, which replaces the error grid.
                        connectionBase.txtSiteTitle.Text = spConnectionViewModel._spContext.Web.Title;
                        connectionBase.txtSiteUrl.Text = spConnectionViewModel._spContext.Web.Url;
                        connectionBase.txtSPVersion.Text = spConnectionViewModel._spContext.FullVersion;
                        connectionBase.txtProfileName.Text = spConnectionViewModel._settings.profileManager.SourceProfileName;
                        connectionBase.gridSourceErrorMessge.Visibility = Visibility.Collapsed;
                        this.btnS_Conn_Connect.IsEnabled = true;
                        this.progress_spo.Visibility = Visibility.Hidden;
                        connectionBase.gridSourceConnInfo.Visibility = Visibility.Visible;
                        
                        try
                        {
                            // A second write through UpdateProfile happens only when the box holds
                            // a typed password: not blank, not the mask text, and a Tag that no
                            // longer marks the untouched mask. A failure here is logged, and the
                            // connection still counts as a success.
                            if (spConnectionViewModel._settings.profileManager.SourceAuthenticationMode != SPAuthenticationMode.None && !string.IsNullOrWhiteSpace(txtPass_pwd.Password) && !string.Equals(txtPass_pwd.Password.ToString(), SR.S_Conn_PwdMask, StringComparison.InvariantCultureIgnoreCase) && !string.Equals(txtPass_pwd.Tag.ToString(), SR.S_Conn_EnableClearSrcPwd, StringComparison.InvariantCultureIgnoreCase))
                            {
                                ProfileManagerBase.UpdateProfile(_userName, _password);
                            }
                        }
                        catch (Exception excp)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.GEN_Conn_Source, SR.S_Conn_FailedToConnectToSharePoint, SR.S_Conn_CheckInternetAccessibilityProvideValidUrl, excp.Message);
                        }

                        return true;
                    }
                }
                else
                {
                    // Reached when validation failed, the chosen mode produced no usable login
                    // data, or GetCredentialsAndCookies caught and logged an exception.
                    string errMsg = string.Format(SR.GEN_SP_UnaccessibleMSG, spConnectionViewModel.SPOSiteConnectionUrl);
                    spConnectionViewModel.SourceErrorMsg = errMsg;
                    btnS_Conn_Connect.IsEnabled = true;
                    this.progress_spo.Visibility = Visibility.Hidden;
                    connectionBase.gridSourceErrorMessge.Visibility = Visibility.Visible;
                    return false;
                }
            }
            catch (Exception excp)
            {
                // Any exception, including one thrown while the context is built, ends with the
                // same unreachable-site message; the view model is read again through a cast of
                // DataContext.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.GEN_Conn_Source, SR.S_Conn_FailedToConnectToSharePoint, excp.Message);
                string errMsg = string.Format(SR.GEN_SP_UnaccessibleMSG, ((SPConnectionViewModel)this.DataContext).SPOSiteConnectionUrl);
                ((SPConnectionViewModel)this.DataContext).SourceErrorMsg = errMsg;
                btnS_Conn_Connect.IsEnabled = true;
                this.progress_spo.Visibility = Visibility.Hidden;
                connectionBase.gridSourceErrorMessge.Visibility = Visibility.Visible;
                return false;
            }
        }


        /// <summary>
        /// Builds credentials from the user name and password controls in three cases, checked in
        /// order: the current Windows account with the mask shown, the untouched mask for a saved
        /// profile, and a typed password. Each read builds a new object, so callers that read it
        /// twice get two separate credentials.
        /// </summary>
        private ICredentials SourceCredential
        {
            get
            {
                string domain = string.Empty;
                string username = string.Empty;
                // The box text is copied one character at a time into a SecureString, which every
                // NetworkCredential built below receives.
                SecureString securepwd = new SecureString();
                if (txtPass_pwd.Password != null)
                {
                    foreach (char c in txtPass_pwd.Password)
                    {
                        securepwd.AppendChar(c);
                    }
                }
                // The current account, written as domain, separator and user, together with the
                // unchanged mask means no password was typed, so the process's default credentials
                // are used.
                if (string.Equals(Environment.UserDomainName + SR.GEN_DomainUserSeparator + Environment.UserName, txtS_conn_username.Text, StringComparison.InvariantCultureIgnoreCase) && string.Compare(SR.S_Conn_PwdMask, txtPass_pwd.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    return CredentialCache.DefaultCredentials;
                }
                else if (string.Compare(txtPass_pwd.Tag.ToString(), SR.S_Conn_EnableClearSrcPwd, StringComparison.InvariantCultureIgnoreCase) == 0 && string.Compare(SR.S_Conn_PwdMask, txtPass_pwd.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    // The Tag still marks the untouched mask, so the credential saved for this
                    // name is used. Only when that lookup returns the default credentials is a new
                    // one built from the parsed name and the box's current text.
                    ICredentials ncProfle = ProfileManagerBase.GetNetworkCredential(txtS_conn_username.Text);
                    if (ncProfle == CredentialCache.DefaultCredentials)
                    {
                        if (ProfileManagerBase.GetUserAndDomainName(txtS_conn_username.Text.Trim(), ref username, ref domain))
                        {
                            return new System.Net.NetworkCredential(username, securepwd, domain);
                        }
                        else
                        {
                            LogService.ActiveLogWriter.WriteWarning(Guid.Empty, SR.GEN_Conn_Source, SR.GEN_GivenCredentialIsNotSpecified, SR.GEN_LoginProcessMayFailed);
                            return CredentialCache.DefaultCredentials;
                        }
                    }
                    else
                    {
                        return ncProfle;
                    }
                }
                else
                {
                    // A typed password: GetUserAndDomainName splits the trimmed name into user and
                    // domain. If it cannot, a warning is logged and the default credentials are
                    // returned.
                    if (ProfileManagerBase.GetUserAndDomainName(txtS_conn_username.Text.Trim(), ref username, ref domain))
                    {
                        return new System.Net.NetworkCredential(username, securepwd, domain);
                    }
                    else
                    {
                        LogService.ActiveLogWriter.WriteWarning(Guid.Empty, SR.GEN_Conn_Source, SR.GEN_GivenCredentialIsNotSpecified, SR.GEN_LoginProcessMayFailed);
                        return CredentialCache.DefaultCredentials;
                    }
                }

            }
            set
            {
                SourceCredential = value;
            }
        }

        /// <summary>
        /// Returns false when an authenticated mode has an empty user name or password, or when
        /// reading the controls throws. An empty site URL shows the inline error label under the
        /// URL box.
        /// </summary>
        private bool ValidateForm()
        {
            try
            {
                // The label is hidden first, so an earlier error disappears once a URL has been
                // entered.
                txtS_conn_lbl_site_error.Visibility = Visibility.Hidden;
                if (string.IsNullOrEmpty(txtS_Conn_SiteUrl.Text))
                {
                    txtS_conn_lbl_site_error.Visibility = Visibility.Visible;
                    txtS_conn_lbl_site_error.Text = SR.GEN_SP_EmptySiteURL;
                }
                else
                {
                    SPAuthenticationMode SourceAuthenticationMode = (SPAuthenticationMode)this.cmb_Authen_Options.SelectedIndex;
                    switch (SourceAuthenticationMode)
                    {
                        // No authentication needs no user or password. For saved profiles the mask
                        // fills the password box, so the empty-password check passes without
                        // typing.
                        case SPAuthenticationMode.None:
                            break;
                        default:
                            if (txtS_conn_username.Text == "")
                            {
                                return false;
                            }
                            else if (txtPass_pwd.Password == "")
                            {
                                return false;
                            }
                            break;
                    }
                }
            }
            catch (Exception excp)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.GEN_Conn_Source, SR.GEN_FormValidFailed, excp.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Clears both login fields first so nothing from an earlier attempt carries over, then
        /// returns true only when the chosen mode produced usable data. Failed validation shows a
        /// message box; exceptions are logged; both return false.
        /// </summary>
        private async System.Threading.Tasks.Task<bool> GetCredentialsAndCookies()
        {
            this.Cookies = null;
            this.Credentials = null;
            bool returnValue = false;
            try
            {
                if (ValidateForm())
                {
                    SPAuthenticationMode SourceAuthenticationMode = (SPAuthenticationMode)this.cmb_Authen_Options.SelectedIndex;
                    switch (SourceAuthenticationMode)
                    {
                        case SPAuthenticationMode.MSOnline:
                         {
                        // The MS Online helper is built from the URL, user name and password, and
                        // its CookieContainer becomes Cookies. Success depends only on a non-empty
                        // user name, and Credentials stays null.
                        NetworkCredential nwCredential = (NetworkCredential)this.SourceCredential;
                        
                        MsOnlineClaimsHelper msolclaims = new MsOnlineClaimsHelper(this._resulUrl, nwCredential.UserName, nwCredential.Password);
                        
                        this.Cookies = msolclaims.CookieContainer;
                        _userName = nwCredential.UserName;
                        // nwCredential.Password is kept rather than the raw box text, so with a
                        // masked entry the saved profile password is what goes through
                        // AddProfile.
                        _password = nwCredential.Password;
                        if (nwCredential.UserName != "")
                        {
                            returnValue = true;
                        }
                        break;
                    }
                        case SPAuthenticationMode.Forms:
                        {
                            // SourceCredential is read once for the cookie request and again for
                            // the stored name and password; both reads use the same controls.
                            // Success needs both user name and password to be non-empty.
                            Cookie cookie = SPClaimsContext.GetCookie(this._resulUrl, SourceAuthenticationMode, this.SourceCredential);
                            this.Cookies = new CookieContainer();
                            this.Cookies.Add(cookie);
                            NetworkCredential nwCredential = (NetworkCredential)this.SourceCredential;
                            _userName = nwCredential.UserName;
                            _password = nwCredential.Password;
                            this.Credentials = nwCredential;
                            if (nwCredential.UserName != "" && nwCredential.Password != "")
                            {
                                returnValue = true;
                            }
                            break;
                        }
                        case SPAuthenticationMode.Ntlm:
                        {
                            NetworkCredential nwCredential = (NetworkCredential)this.SourceCredential;
                            // NTLM profiles are stored as a domain-qualified name using the
                            // S_Conn_Username format, the same format LoadKnownUsers uses for the
                            // current account, so saved and default names match. The default
                            // credentials get an empty name, so no password-less profile is stored
                            // and later look-ups keep the default credentials.
                            _userName = nwCredential == CredentialCache.DefaultCredentials ? string.Empty : String.Format(SR.S_Conn_Username, nwCredential.Domain, nwCredential.UserName);
                            _password = nwCredential.Password;
                            this.Credentials = nwCredential;
                            // The default credentials count as success even though their name and
                            // password are empty.
                            if ((nwCredential.UserName != "" && nwCredential.Password != "") || nwCredential == CredentialCache.DefaultCredentials)
                            {
                                returnValue = true;
                            }
                            break;
                        }
                        default:
                    {
                        // Every mode without its own case, None included, gets cookies from the
                        // URL alone, and any non-null container counts as success.
                        Cookies = await SPOnlineClaimsContext.GetCookiesAsync(this._resulUrl, true);
                        if (Cookies != null)
                        {
                            returnValue = true;
                        }
                        break;
                    }
                    }
                }
                else
                {
                    MessageBox.Show(SR.S_Conn_ForceUserNameAndPassword, Product.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                }
            }
            catch (Exception exp)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.GEN_Conn_Source, SR.GEN_FormValidFailed, exp.Message);
                returnValue = false;
            }
            return returnValue;
        }


        /// <summary>
        /// Fills the known users, then starts with _domainUserName or, if that is blank, the
        /// current account. When that name has a saved credential or is the current account, the
        /// mask is shown; otherwise the password box gets focus for typing. The handler unhooks
        /// itself from Loaded so it runs once.
        /// </summary>
        private void txtPass_pwd_Loaded(object sender, RoutedEventArgs e)
        {
            LoadKnownUsers();
            string defUserName = Environment.UserDomainName + SR.GEN_DomainUserSeparator + Environment.UserName;
            if (string.IsNullOrWhiteSpace(_domainUserName))
            {
                txtS_conn_username.Text = defUserName;
            }
            else
            {
                txtS_conn_username.Text = _domainUserName;
            }
            if (ProfileManagerBase.GetNetworkCredential(txtS_conn_username.Text) != null || string.Equals(defUserName, txtS_conn_username.Text, StringComparison.InvariantCultureIgnoreCase))
            {
                txtPass_pwd.Password = SR.S_Conn_PwdMask; ;
                // The Tag must be set after the Password, because setting the Password raises
                // PasswordChanged, which clears the Tag.
                txtPass_pwd.Tag = SR.S_Conn_EnableClearSrcPwd; ;
            }
            else
            {
                txtPass_pwd.Focus();
            }
            this.Loaded -= new RoutedEventHandler(txtPass_pwd_Loaded);
        }

        /// <summary>
        /// Any edit clears the Tag, so SourceCredential uses the typed password as entered instead
        /// of the saved profile's credential.
        /// </summary>
        private void txtPass_pwd_PasswordChanged(object sender, RoutedEventArgs e)
        {
            txtPass_pwd.Tag = string.Empty;
        }
    }
}
