/*
 * Collects a target SharePoint site URL, an authentication mode, a user name and a password, turns
 * them into cookies or credentials, opens a site context and shows the connected site in a results
 * view. The Connect button picks one of two ConnectToTargetSharePoint overloads from Tag. Each
 * overload copies the URL, calls OpenSharePointConnection, which validates the fields and fills
 * the shared Cookies, Credentials, _userName and _password fields through EnteredCredentials. It
 * then builds the context from Cookies when present, saves the profile through ProfileManagerBase
 * and fills the view's labels. The Loaded handler fills the user list and masks the password for
 * known accounts, and any password edit clears the mask marker in txtPassword.Tag.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Net;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Runtime.InteropServices;
using System.Data;
using System.Data.SqlClient;
using System.Data.OleDb;

using System.Security;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;
using Application = System.Windows.Application;
using ComboBox = System.Windows.Controls.ComboBox;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for SharePointTargetConnection.xaml
    /// </summary>
    public partial class SharePointTargetConnection : UserControl
    {

        #region Private Members

        /// <summary>
        /// Reset to null at the start of every OpenSharePointConnection call and set again only in
        /// Forms and Windows modes, so it never carries a value over from an earlier attempt.
        /// </summary>
        public System.Net.ICredentials Credentials; // Holds SharePoint credentials to get SharePoint context.
        /// <summary>
        /// When this is still null after OpenSharePointConnection, as in Windows mode, both connect
        /// methods skip creating a context and keep whatever viewModel._context already holds.
        /// </summary>
        public CookieContainer Cookies;

        /// <summary>
        /// Bound to cmbUserName as its ItemsSource and rebuilt from the profile store by every
        /// DomainLoad call.
        /// </summary>
        ObservableCollection<string> _profiles = new ObservableCollection<string>(); // Holds available SharePoint credentials. 
        /// <summary>
        /// Copy of the URL text taken at the start of each connect, and read by
        /// OpenSharePointConnection for the cookie helpers, so it must be assigned before that
        /// call.
        /// </summary>
        string prevTargetSite = string.Empty;

        /// <summary>
        /// _userName and _password are written by OpenSharePointConnection and then passed to
        /// AddProfile and UpdateProfile; _domainUserName, when not blank, replaces the current
        /// Windows account as the name prefilled on load.
        /// </summary>
        public string _userName = string.Empty;
        public string _password = string.Empty;
        public string _domainUserName = string.Empty;

        #endregion

        #region Constructors

        public SharePointTargetConnection()
        {
            // Initiates the user control.
            this.InitializeComponent();
        }

        /// <summary>
        /// Clicked event of connect button.
        /// </summary>
        /// <param name="sender">Object sender of the event.</param>
        /// <param name="e">Event arguments.</param>
        private async void ConnectClicked(object sender, RoutedEventArgs e)
        {
            // Tag decides which overload runs: a ConnectionBase goes to the IConnectionResults
            // overload, and anything else, including a null Tag, is cast with 'as' to
            // SPConnectionDetailView, which yields null for any other type.
            if(Tag != null)
            {
                if (Tag is ConnectionBase)
                {
                    ConnectionBase connectionBase = Tag as ConnectionBase;
                    await ConnectToTargetSharePoint(connectionBase);
                }
                else 
                {
                    SPConnectionDetailView connectionBase = Tag as SPConnectionDetailView;
                    await ConnectToTargetSharePoint(connectionBase);
                }
                
            }
            else
            {
                SPConnectionDetailView connectionBase = Tag as SPConnectionDetailView;
                await ConnectToTargetSharePoint(connectionBase);
            }
            
        }

        #endregion


        #region Public methods

        /// <summary>
        /// Connects and fills an IConnectionResults view without the site-admin or migration-type
        /// checks of the other overload, and it shows tblkTargetSiteErrorMessage on every failure
        /// path.
        /// </summary>
        public async System.Threading.Tasks.Task<bool> ConnectToTargetSharePoint(IConnectionResults connectionBase)
        {
            // Taken before the try block so the catch can still format its error with the URL.
            var viewModel = DataContext as SPConnectionViewModel;

            try
            {
                btnConnect.IsEnabled = false;
                viewerGrid.Visibility = Visibility.Visible;
                // The URL goes to both the view model and prevTargetSite, because
                // OpenSharePointConnection reads prevTargetSite, not the combo box.
                viewModel.SPSiteConnectionUrl = cmbSiteUrl.Text;
                prevTargetSite = cmbSiteUrl.Text;

                bool flagForCredential = await OpenSharePointConnection();

                if (flagForCredential)
                {
                    if (Cookies != null)
                    {
                        var contextOfSP = await SPOnlineClaimsContext.CreateContextAsync(viewModel.SPSiteConnectionUrl, Cookies);
                        viewModel._context = contextOfSP;
                    }

                    // The combo box index is cast straight to the enum, so the order of its items
                    // must match the enum's value order.
                    viewModel._settings.profileManager.TargetAuthenticationMode = (SPAuthenticationMode)cmbAuthenticationMode.SelectedIndex;
                    viewModel._settings.profileManager.TargetProfileName = cmbUserName.Text;

                    // If user wants to create profile for the target, the profile will be created here.
                    if (viewModel._settings.profileManager.TargetAuthenticationMode != SPAuthenticationMode.ForAccessToken)
                    {

                        // In Windows mode _userName is the domain-qualified name built in
                        // OpenSharePointConnection, so the profile is stored under that form.
                        ProfileManagerBase.AddProfile(_userName, _password);

                    }
                    else
                        viewModel._settings.profileManager.TargetProfileName = "";

                    connectionBase.lblsiteTitle.Text = viewModel._context.Web.Title;
                    connectionBase.lblsiteUrl.Text = viewModel._context.Web.Url;
                    connectionBase.lblSiteversion.Text = viewModel._context.FullVersion;
                    connectionBase.lblTargetCredentialValue.Text = viewModel._settings.profileManager.TargetProfileName;
                    // On success the error text is hidden, the button is re-enabled, the progress
                    // grid is hidden and the site panel is shown.
                    connectionBase.tblkTargetSiteErrorMessage.Visibility = Visibility.Hidden;
                    btnConnect.IsEnabled = true;
                    viewerGrid.Visibility = Visibility.Hidden;
                    connectionBase.pnlTargetSite.Visibility = Visibility.Visible;

                    // The profile update has its own try block, so a failure here is only logged
                    // and the connection still reports success.
                    try
                    {
                        // Updates only when the password box holds a typed password: not blank,
                        // not the mask text, and Tag not the mask tag. For example, after load
                        // with a saved profile the box holds MASK_PASSWORD and MASK_PASSWORD_TAG,
                        // so the update is skipped until the user types. This check reads
                        // SourceAuthenticationMode.
                        if (viewModel._settings.profileManager.SourceAuthenticationMode != SPAuthenticationMode.ForAccessToken && !String.IsNullOrWhiteSpace(txtPassword.Password) && !String.Equals(txtPassword.Password, CommonConstants.MASK_PASSWORD, StringComparison.InvariantCultureIgnoreCase) && !String.Equals(txtPassword.Tag.ToString(), CommonConstants.MASK_PASSWORD_TAG, StringComparison.InvariantCultureIgnoreCase))
                        {
                            ProfileManagerBase.UpdateProfile(_userName, _password);
                        }
                    }
                    catch (Exception exc)
                    {
                        LogService.ActiveLogWriter.WriteError(
                    Guid.Empty,
                    SPConstants.CATEGORY_SPCLIENT,
                    MessageConstants.ERR_SAVE_SP_CONFIG,
                    new string[] { SPConstants.FUNCTION_SAVECONFIGURATION, exc.Message });
                    }

                    return true;
                }
                else
                {
                    // The failure text is built from TargetSPConnectFailStatusMessage with the URL
                    // filled in, and the view's error block is made visible.
                    string errormessage = string.Format(CommonConstants.TargetSPConnectFailStatusMessage, viewModel.SPSiteConnectionUrl);

                    viewModel.TargetErrorMsg = errormessage;
                    btnConnect.IsEnabled = true;
                    viewerGrid.Visibility = Visibility.Hidden;
                    connectionBase.tblkTargetSiteErrorMessage.Visibility = Visibility.Visible;
                    return false;
                }
            }
            catch (Exception exc)
            {
                // Any exception in the connect path is logged and ends in the same UI state as the
                // failure branch.
                LogService.ActiveLogWriter.WriteError(
                        Guid.Empty,
                        SPConstants.CATEGORY_SPUI_CONNECTION,
                        MessageConstants.ERR_CONNECT_TO_TARGET_SP,
                        new string[] { exc.Message });

                string errormessage = string.Format(CommonConstants.TargetSPConnectFailStatusMessage, viewModel.SPSiteConnectionUrl);
                viewModel.TargetErrorMsg = errormessage;
                btnConnect.IsEnabled = true;
                viewerGrid.Visibility = Visibility.Hidden;
                connectionBase.tblkTargetSiteErrorMessage.Visibility = Visibility.Visible;
                return false;

            }

            

        }

        /// <summary>
        /// Connects for an SPConnectionDetailView and adds checks on top of the other overload.
        /// Each rejection clears viewModel._context, sets TargetErrorMsg, re-enables the button and
        /// returns false before any label is filled.
        /// </summary>
        public async System.Threading.Tasks.Task<bool> ConnectToTargetSharePoint(SPConnectionDetailView connectionBase)
        {
            try
            {
                btnConnect.IsEnabled = false;
                viewerGrid.Visibility = Visibility.Visible;
                var viewModel = DataContext as SPConnectionViewModel;
                viewModel.SPSiteConnectionUrl = cmbSiteUrl.Text;
                prevTargetSite = cmbSiteUrl.Text;

                bool flagForCredential = await OpenSharePointConnection();

                if (flagForCredential)
                {
                    if (Cookies != null)
                    {
                        var contextOfSP = await SPOnlineClaimsContext.CreateContextAsync(viewModel.SPSiteConnectionUrl, Cookies);
                        viewModel._context = contextOfSP;
                        // For MSOnline the context also gets the mode and a fresh read of
                        // EnteredCredentials, which rebuilds credentials from the boxes and may
                        // query the profile store; a failure here is only logged.
                        viewModel._settings.profileManager.TargetAuthenticationMode = (SPAuthenticationMode)cmbAuthenticationMode.SelectedIndex;
                        if (viewModel._settings.profileManager.TargetAuthenticationMode == SPAuthenticationMode.MSOnline)
                        {
                            try
                            {
                                viewModel._context._authenticationMode = SPAuthenticationMode.MSOnline;
                                viewModel._context._credentials = EnteredCredentials;
                            }catch(Exception ex)
                            {
                                LogService.ActiveLogWriter.WriteError(
                                Guid.Empty,
                                SPConstants.CATEGORY_SPAPPLICATION_DESIGN,
                                MessageConstants.INVALID_CREDENTIALS,
                                new string[] { ex.Message });
                            }
                            
                        }
                    }
                    // A site whose WebTemplate equals TENANTADMINURL passes without IsSiteAdmin,
                    // and any other site needs IsSiteAdmin to be true.
                    if (!string.Equals(viewModel._context.Web.WebTemplate, CommonConstants.TENANTADMINURL) && !viewModel._context.IsSiteAdmin)
                    {
                        viewModel.TargetErrorMsg = CommonConstants.NO_ADMIN_ACCESS;
                        viewModel._context = null;
                        viewerGrid.Visibility = Visibility.Hidden;
                        btnConnect.IsEnabled = true;
                        return false;
                    }
                    // Set again here because the assignment above only runs when Cookies is not
                    // null.
                    viewModel._settings.profileManager.TargetAuthenticationMode = (SPAuthenticationMode)cmbAuthenticationMode.SelectedIndex;
                    viewModel._settings.profileManager.TargetProfileName = cmbUserName.Text;
                    // The profile name is trimmed before it is stored, so surrounding spaces typed
                    // in the combo box do not reach the profile or the label.
                    viewModel._settings.profileManager.TargetProfileName = viewModel._settings.profileManager.TargetProfileName.Trim();

                    // If user wants to create profile for the target, the profile will be created here.
                    if (viewModel._settings.profileManager.TargetAuthenticationMode != SPAuthenticationMode.ForAccessToken)
                    {

                        // Here the update check below runs only when the target mode is not
                        // ForAccessToken, because it sits inside this branch.
                        ProfileManagerBase.AddProfile(_userName, _password);
                        try
                        {
                            if (viewModel._settings.profileManager.SourceAuthenticationMode != SPAuthenticationMode.ForAccessToken && !String.IsNullOrWhiteSpace(txtPassword.Password) && !String.Equals(txtPassword.Password.ToString(), CommonConstants.MASK_PASSWORD, StringComparison.InvariantCultureIgnoreCase) && !String.Equals(txtPassword.Tag.ToString(), CommonConstants.MASK_PASSWORD_TAG, StringComparison.InvariantCultureIgnoreCase))
                            {
                                ProfileManagerBase.UpdateProfile(_userName, _password);
                            }
                        }
                        catch (Exception exc)
                        {
                            LogService.ActiveLogWriter.WriteError(
                        Guid.Empty,
                        SPConstants.CATEGORY_SPAPPLICATION_DESIGN,
                        MessageConstants.ERR_SAVE_SP_CONFIG,
                        new string[] { SPConstants.FUNCTION_SAVECONFIGURATION, exc.Message });
                        }

                    }
                    else
                        viewModel._settings.profileManager.TargetProfileName = "";
                    // The web template decides the user type: TENANTADMINURL gives TENANTADMIN,
                    // MYSITEhOSTURL gives PERSONAL, and anything else gives OTHER.
                    string tenantWebUrl = viewModel._context.Web.WebTemplate;
                    if (string.Equals(tenantWebUrl, CommonConstants.TENANTADMINURL))
                    {
                        viewModel._mainViewModel.UserType = MainViewModel.SiteUserType.TENANTADMIN;
                    }
                    else if (string.Equals(tenantWebUrl, CommonConstants.MYSITEhOSTURL))
                    {
                        viewModel._mainViewModel.UserType = MainViewModel.SiteUserType.PERSONAL;
                    }
                    else
                    {
                        viewModel._mainViewModel.UserType = MainViewModel.SiteUserType.OTHER;
                    }
                    // Office365 rejects a tenant admin site. OneDrive with CurrentUser needs a
                    // PERSONAL site, and OneDrive for any other user type needs TENANTADMIN. For
                    // example, OneDrive with CurrentUser on a tenant admin site fails with
                    // NO_ONEDRIVE_ACCESS, and other migration types are not checked.
                    if (viewModel.TypeOfMigration == MigrationType.Office365)
                    {
                        if (viewModel._mainViewModel.UserType == MainViewModel.SiteUserType.TENANTADMIN)
                        {
                            viewModel.TargetErrorMsg = CommonConstants.NO_TENANT_ACCESS;
                            viewModel._context = null;
                            viewerGrid.Visibility = Visibility.Hidden;
                            btnConnect.IsEnabled = true;
                            return false;

                        }
                    }
                    else if (viewModel.TypeOfMigration == MigrationType.OneDrive)
                    {
                        if (viewModel.TypeOfUser == MigrationUserType.CurrentUser)
                        {
                            if (viewModel._mainViewModel.UserType != MainViewModel.SiteUserType.PERSONAL)
                            {
                                viewModel.TargetErrorMsg = CommonConstants.NO_ONEDRIVE_ACCESS;
                                viewModel._context = null;
                                viewerGrid.Visibility = Visibility.Hidden;
                                btnConnect.IsEnabled = true;
                                return false;
                            }
                        }
                        else
                        {
                            if (viewModel._mainViewModel.UserType != MainViewModel.SiteUserType.TENANTADMIN)
                            {
                                viewModel.TargetErrorMsg = CommonConstants.NO_TENANT_ADMIN_ACCESS;
                                viewModel._context = null;
                                viewerGrid.Visibility = Visibility.Hidden;
                                btnConnect.IsEnabled = true;
                                return false;
                            }
                        }

                    }

                    // Reached only after every check passes, so the labels always describe an
                    // accepted context.
                    connectionBase.lblsiteTitle.Text = viewModel._context.Web.Title;
                    connectionBase.lblsiteUrl.Text = viewModel._context.Web.Url;
                    connectionBase.lblSiteversion.Text = viewModel._context.FullVersion;
                    connectionBase.lblTargetCredentialValue.Text = viewModel._settings.profileManager.TargetProfileName.Trim();
                    connectionBase.tblkTargetSiteErrorMessage.Visibility = Visibility.Hidden;
                    btnConnect.IsEnabled = true;
                    viewerGrid.Visibility = Visibility.Hidden;
                    connectionBase.pnlTargetSite.Visibility = Visibility.Visible;

                    return true;
                }
                else
                {
                    // This failure branch sets only TargetErrorMsg and leaves the detail view's
                    // text blocks untouched.
                    string errormessage = string.Format(CommonConstants.TargetSPConnectFailStatusMessage, viewModel.SPSiteConnectionUrl);

                    viewModel.TargetErrorMsg = errormessage;

                    btnConnect.IsEnabled = true;
                    viewerGrid.Visibility = Visibility.Hidden;
                    return false;
                }
            }
            catch (Exception exc)
            {
                // This catch restores btnConnect and hides the progress indicator, like the
                // failure branch above.
                LogService.ActiveLogWriter.WriteError(
                        Guid.Empty,
                        SPConstants.CATEGORY_SPUI_CONNECTION,
                        MessageConstants.ERR_CONNECT_TO_TARGET_SP,
                        new string[] { exc.Message });

                btnConnect.IsEnabled = true;
                viewerGrid.Visibility = Visibility.Hidden;
                return false;

            }
        }

        /// <summary>
        /// Reloads saved profile names into _profiles and puts the current account at the top when
        /// no saved name matches it case-insensitively. For example, if the store lacks the current
        /// domain user, that name is inserted at index 0. Errors are only logged.
        /// </summary>
        private void DomainLoad()
        {
            try
            {
                // The typed name is captured before the list is cleared and ItemsSource is reset,
                // then written back, so reloading does not lose what the user entered.
                string selectedUser = cmbUserName.Text;
                _profiles.Clear();
                ProfileManagerBase.GetProfiles(false).ToList().ForEach(profile => _profiles.Add(profile));

                // Built with DOMAIN_USER_NAME_FORMAT, while KeepTextIfDomainAvailable and
                // EnteredCredentials join the same parts with DOMAIN_SEPARATOR; the names match
                // only when the format and the separator produce the same text.
                string domainUserName = string.Format(CommonConstants.DOMAIN_USER_NAME_FORMAT,Environment.UserDomainName,Environment.UserName);

                if (_profiles.Where(x => x.Equals(domainUserName, StringComparison.InvariantCultureIgnoreCase)) == null
                    || _profiles.Where(x => x.Equals(domainUserName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                { 
                    _profiles.Insert(0, domainUserName);
                }

                cmbUserName.ItemsSource = _profiles;
                cmbUserName.Text = selectedUser;
            }
            catch (Exception exc)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SPConstants.CATEGORY_SPUI_DESIGN, SPConstants.PROFILEMANAGER_LOADPROFILES, new string[] { exc.Message });
            }


        }



        /// <summary>
        /// Checks all the required fields are fill proper values.
        /// </summary>
        /// <returns>True if all the required field are fill with proper values otherwise false.</returns>
        private bool ValidateInputFields()
        {
            // The URL is required and shows ENTER_TARGET_URL when missing. For any mode index
            // other than 3, an empty user name or password also returns false but sets no status
            // text. So index 3 with a URL passes even with both boxes empty.
            try
            {
                // Hidden first so a message from an earlier attempt disappears once the inputs are
                // valid.
                tblkStatus.Visibility = Visibility.Hidden;
                if (string.IsNullOrEmpty(cmbSiteUrl.Text))
                {
                    tblkStatus.Visibility = Visibility.Visible;
                    tblkStatus.Text = CommonConstants.ENTER_TARGET_URL;
                    return false;
                }
                else if (cmbAuthenticationMode.SelectedIndex != 3)
                {
                    if (cmbUserName.Text == "")
                    {
                        return false;
                    }
                    if (txtPassword.Password == "")
                    {
                        return false;
                    }
                }

                return true;
            }
            catch (Exception exc)
            {
                LogService.ActiveLogWriter.WriteError(
                            Guid.Empty,
                            SPConstants.CATEGORY_SPUI_DESIGN,
                            MessageConstants.USERCONTROL_VALIDATION_FAILED,
                            new string[] { exc.Message });

                return false;
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Produces cookies or credentials for the selected mode and returns true only when that
        /// mode's required values are present; any exception is logged and gives false.
        /// </summary>
        private async System.Threading.Tasks.Task<bool> OpenSharePointConnection()
        {
            try
            {
                // Cleared first so a failed or switched-mode attempt cannot reuse cookies or
                // credentials from an earlier one.
                Cookies = null;
                Credentials = null;
                if (ValidateInputFields())
                {
                    SPAuthenticationMode SPAuthenticationMode = (SPAuthenticationMode)cmbAuthenticationMode.SelectedIndex;
                    if (SPAuthenticationMode == SPAuthenticationMode.MSOnline)
                    {
                        NetworkCredential networkCredential = (NetworkCredential)EnteredCredentials;
                        // The claims helper is built from the site URL and the entered user name
                        // and password, and its CookieContainer becomes the cookies used for the
                        // context.
                        MsOnlineClaimsHelper msOnlineClaimsHelper = new MsOnlineClaimsHelper(
                            prevTargetSite,
                            networkCredential.UserName,
                            networkCredential.Password);

                        Cookies = msOnlineClaimsHelper.CookieContainer;

                        _userName = networkCredential.UserName;
                        // The credential's password is kept, not the raw box text, so with a
                        // masked entry the saved profile password is what goes through AddProfile.
                        _password = networkCredential.Password;

                        // MSOnline needs only a non-empty user name to count as success.
                        if (networkCredential.UserName != "")
                        {
                            return true;
                        }
                    }
                    else if (SPAuthenticationMode == SPAuthenticationMode.Forms)
                    {
                        // Forms mode wraps the single cookie from GetCookie in a new container and
                        // also keeps the credential in Credentials.
                        System.Net.Cookie cookie = SPClaimsContext.GetCookie(prevTargetSite, SPAuthenticationMode, EnteredCredentials);

                        Cookies = new System.Net.CookieContainer();
                        Cookies.Add(cookie);

                        NetworkCredential networkCredential = (NetworkCredential)EnteredCredentials;
                        _userName = networkCredential.UserName;
                        _password = networkCredential.Password;
                        Credentials = networkCredential;

                        if (networkCredential.UserName != "" && networkCredential.Password != "")
                        {
                            return true;
                        }
                    }
                    else if (SPAuthenticationMode == SPAuthenticationMode.Windows)
                    {
                        // Windows mode sets no cookies, so the connect methods do not build a new
                        // context from this attempt.
                        NetworkCredential networkCredential = (NetworkCredential)EnteredCredentials;
                        _userName = string.Format(CommonConstants.DOMAIN_USER_NAME_FORMAT, networkCredential.Domain, networkCredential.UserName);
                        _password = networkCredential.Password;
                        Credentials = networkCredential;

                        if (networkCredential.UserName != "" && networkCredential.Password != "")
                        {
                            return true;
                        }
                    }
                    else
                    {
                        // Get cookies of SharePoint Online
                        Cookies = await SPOnlineClaimsContext.GetCookiesAsync(prevTargetSite, true);

                        if (Cookies != null) return true;
                    }


                }
                // Reached when validation fails or when a mode's user name or password check
                // fails.
                return false;
            }
            catch (Exception exc)
            {
                LogService.ActiveLogWriter.WriteError(
                    Guid.Empty,
                    SPConstants.CATEGORY_SPUI_DESIGN,
                    MessageConstants.ERR_CONNECT_TO_SPONLINE,
                    new string[] { exc.Message });
            }

            return false;
        }

        /// <summary>
        /// Builds the credentials from the entered user name and password.
        /// </summary>
        private System.Net.ICredentials EnteredCredentials
        {
            // Each read builds new credentials from the current boxes, checking three cases in
            // order. First, the current account with the mask text gives the default credentials.
            // Second, the mask tag with the mask text gives the profile's saved credentials.
            // Otherwise, the typed name is split into user and domain and paired with the typed
            // password.
            get
            {
                string domain = string.Empty;
                string userName = string.Empty;
                // The SecureString is filled from the box before any branch runs, but it is only
                // used when a new NetworkCredential is returned.
                SecureString securePassword = new SecureString();
                string password = txtPassword.Password;
                foreach (char character in password)
                {
                    securePassword.AppendChar(character);
                }

                // Comparing to the current account uses DOMAIN_SEPARATOR and ignores case, so an
                // entered name differing from the current account only in letter case still gets
                // the default credentials.
                if (string.Equals(Environment.UserDomainName + CommonConstants.DOMAIN_SEPARATOR + Environment.UserName, cmbUserName.Text, StringComparison.InvariantCultureIgnoreCase)
                    && string.Compare(CommonConstants.MASK_PASSWORD, txtPassword.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    return CredentialCache.DefaultCredentials;
                }

                if (string.Compare(txtPassword.Tag.ToString(), CommonConstants.MASK_PASSWORD_TAG, StringComparison.InvariantCultureIgnoreCase) == 0
                    && string.Compare(CommonConstants.MASK_PASSWORD, txtPassword.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    ICredentials savedCredentials = ProfileManagerBase.GetNetworkCredential(cmbUserName.Text);
                    // The cast to object makes this a reference check against the
                    // DefaultCredentials instance, not a value comparison.
                    if ((object)savedCredentials == (object)CredentialCache.DefaultCredentials)
                    {
                        // A saved profile holding the default credentials is turned into explicit
                        // credentials by splitting the entered name, with the box contents as
                        // password; if the name cannot be split, a warning is logged and the
                        // default credentials are returned.
                        if (ProfileManagerBase.GetUserAndDomainName(cmbUserName.Text.Trim(), ref userName, ref domain))
                        {
                            return new NetworkCredential(userName, securePassword, domain);
                        }
                        LogService.ActiveLogWriter.WriteWarning(Guid.Empty, SPConstants.CATEGORY_SPUI_DESIGN, MessageConstants.WARN_INVALID_USER_NAME, new string[] { CommonConstants.USER_NAME_FORMAT_HINT });
                        return CredentialCache.DefaultCredentials;
                    }
                    return savedCredentials;
                }

                // When the name splits into user and domain, they are paired with the typed
                // password. Otherwise a warning with the expected-format hint is logged and the
                // default credentials are returned.
                if (ProfileManagerBase.GetUserAndDomainName(cmbUserName.Text.Trim(), ref userName, ref domain))
                {
                    return new NetworkCredential(userName, securePassword, domain);
                }
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, SPConstants.CATEGORY_SPUI_DESIGN, MessageConstants.WARN_INVALID_USER_NAME, new string[] { CommonConstants.USER_NAME_FORMAT_HINT });
                return CredentialCache.DefaultCredentials;
            }
        }


        #endregion

        private void cmbById_GotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            // Only focus that arrives through the Tab key selects the whole password, so typing
            // replaces it.
            if (e.KeyboardDevice.IsKeyDown(Key.Tab))
            {
                (sender as PasswordBox).SelectAll();
            }
        }

        /// <summary>
        /// The Loaded handler fills the user list, prefills the user name from _domainUserName or
        /// the current account, and either masks the password or focuses the box. It unsubscribes
        /// itself so this setup runs only on the first load.
        /// </summary>
        private void KeepTextIfDomainAvailable(object sender, RoutedEventArgs e)
        {
            DomainLoad();

            string domainUserName = Environment.UserDomainName + CommonConstants.DOMAIN_SEPARATOR + Environment.UserName;

            if (string.IsNullOrWhiteSpace(_domainUserName))
            {
                cmbUserName.Text = domainUserName;
            }
            else
            {
                cmbUserName.Text = _domainUserName;
            }


            // The mask is shown when the profile store has credentials for the name or when the
            // name is the current account.
            if (ProfileManagerBase.GetNetworkCredential(cmbUserName.Text) != null || string.Equals(domainUserName, cmbUserName.Text, StringComparison.InvariantCultureIgnoreCase))
            {
                // Setting Password raises PasswordChanged, which clears Tag, so Tag must be set
                // after Password or the mask marker would be lost.
                txtPassword.Password = CommonConstants.MASK_PASSWORD;
                txtPassword.Tag = CommonConstants.MASK_PASSWORD_TAG;
            }
            else
            {
                txtPassword.Focus();
            }

            this.Loaded -= KeepTextIfDomainAvailable;
            // The site URL is always cleared on first load, so a connect needs a freshly entered
            // URL.
            cmbSiteUrl.Text = string.Empty;
        }                   

        private void cmbSiteUrl_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Clears the stale status text and the view model's error only when the combo box
            // holds some text.
            if (!string.IsNullOrEmpty(cmbSiteUrl.Text))
            {
                tblkStatus.Visibility = Visibility.Hidden;
                (DataContext as SPConnectionViewModel).TargetErrorMsg = string.Empty;
            }
        }              

        private void txtPassword_PasswordChanged(object sender, RoutedEventArgs e)
        {
            // Any change to the password, including one made by code, clears the mask marker, so
            // EnteredCredentials and the update checks treat the box as a typed password.
            txtPassword.Tag = string.Empty;
        }
    }
}
