/*
 * A WPF window that collects a site URL, a profile name, a password and an authentication mode,
 * and turns them into network credentials or cookies for a SharePoint connection. The constructors
 * store the URL, job type, environment and mode. WindowLoaded then fills the profile list, sets
 * the prompt text and combo index for the job type, and may prefill the password box with a marker
 * pair. Connect runs GetSharePointInformation, which checks the input with ValidateConnection,
 * resolves CurrentCredentials or online cookies for the selected index, and leaves the outcome in
 * the public fields Result, Credentials, Cookies, _userName and password.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Net;
using System.Security;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Utilities.RequestManagement;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;

namespace DockitMigrator.View.Planner
{
    /// <summary>
    /// Credential Dialog Box for Enter the password to site connection.
    /// </summary>
    public partial class CredentialDialog : Window
    {
        #region Public Members

        /// <summary>
        /// Authentication mode value
        /// </summary>
        public SPAuthenticationMode _authenticationMode;

        /// <summary>
        /// Gets or sets value result
        /// </summary>
        public bool Result { get; set; }

        /// <summary>
        /// Set from showdialog in the first constructor and true otherwise. The last block of
        /// WindowLoaded applies the passed user name and mode only when this is false.
        /// </summary>
        private bool closeCloseWindow = true;
        private bool isSource = true;

        /// <summary>
        /// Current user name.
        /// </summary>
        public string _userName = string.Empty;

        /// <summary>
        /// Credential password.
        /// </summary>
        public string password = string.Empty;

        /// <summary>
        /// domain user name
        /// </summary>
        public string _domainUserName = string.Empty;

        /// <summary>
        /// Credentials resolved on connect.
        /// </summary>
        public ICredentials Credentials;

        /// <summary>
        /// Cookies resolved on connect.
        /// </summary>
        public CookieContainer Cookies;

        /// <summary>
        /// Result chosen by the user.
        /// </summary>
        public new bool DialogResult;
        #endregion

        #region Private Members

        /// <summary>
        /// Selects the branch of the switch in WindowLoaded that sets the prompt text, the visible
        /// options and the authentication index.
        /// </summary>
        private JobType jobType;
        /// <summary>
        /// Bound as the ItemsSource of ProfileCombo and rebuilt from scratch on each ImportProfiles
        /// call.
        /// </summary>
        private ObservableCollection<string> profiles = new ObservableCollection<string>();
        /// <summary>
        /// Chooses between the Source and Target prompt texts inside the DataMigration, OnBoarding
        /// and DataExport branches of WindowLoaded.
        /// </summary>
        private MigrationEnvironmentTypes migrateType;
        /// <summary>
        /// Copied into URLTextBox on load. If it is still empty when Connect runs,
        /// ValidateConnection fills it from the box.
        /// </summary>
        private string SiteURL = string.Empty;
        /// <summary>
        /// Only the four-argument constructor sets this, and it makes WindowLoaded use
        /// _authenticationPlanner as the combo index.
        /// </summary>
        private bool isPlannerAuthentication;

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the CredentialDialog class.
        /// </summary>
        public CredentialDialog(string sourceUrl, JobType migrationJobType, SPAuthenticationMode authenticationMode = default, MigrationEnvironmentTypes migrationType = MigrationEnvironmentTypes.Source, String userName = "", bool showdialog = true)
        {
            // Optional arguments default to the zero value of SPAuthenticationMode and to the
            // Source environment, so a call with only a URL and job type shows the Source prompt.
            InitializeComponent();
            SiteURL = sourceUrl;
            jobType = migrationJobType;
            migrateType = migrationType;
            _userName = userName;
            _authenticationMode = authenticationMode;
            closeCloseWindow = showdialog;
        }

        /// <summary>
        /// Initializes a new instance of the CredentialDialog class.
        /// </summary>
        public CredentialDialog(string sourceUrl, JobType migrationJobType)
        {
            // migrateType and _authenticationMode keep their default values, and WindowLoaded uses
            // them as they are.
            InitializeComponent();
            SiteURL = sourceUrl;
            jobType = migrationJobType;
        }

        /// <summary>
        /// Initializes a new instance of the CredentialDialog class.
        /// </summary>
        public CredentialDialog(string sourceUrl)
        {
            // jobType keeps its default value, so WindowLoaded takes whichever switch branch
            // matches that value.
            InitializeComponent();
            SiteURL = sourceUrl;
        }

        /// <summary>
        /// Initializes a new instance of the CredentialDialog class.
        /// </summary>
        public CredentialDialog(bool isFromPlanner)
        {
            // SiteURL stays empty here, so ValidateConnection takes the URL from the text box.
            InitializeComponent();
            // No URL is passed here, so the box stays editable for the user to enter it.
            URLTextBox.IsReadOnly = false;
        }

        /// <summary>
        /// Initializes a new instance of the CredentialDialog class.
        /// </summary>
        public CredentialDialog(string url, int authentication, bool isSource, bool isSPPlanner)
        {
            // Every branch sets DataMigration. Only the environment varies: Source when
            // isSPPlanner and isSource are both true, and Target otherwise. For example, (url, 1,
            // true, false) gives Target with combo index 1.
            InitializeComponent();
            URLTextBox.IsReadOnly = true;
            SiteURL = url;
            _authenticationPlanner = authentication;
            isPlannerAuthentication = true;
            _domainUserName = string.Empty;
            if (isSPPlanner)
            {
                if (isSource)
                {
                    migrateType = MigrationEnvironmentTypes.Source;
                    jobType = JobType.DataMigration;
                }
                else
                {
                    migrateType = MigrationEnvironmentTypes.Target;
                    jobType = JobType.DataMigration;
                }
            }
            else
            {
                migrateType = MigrationEnvironmentTypes.Target;
                jobType = JobType.DataMigration;
            }
        }

        #endregion

        #region PublicMembers

        /// <summary>
        /// Instance of SPAuthenticationMode
        /// </summary>
        public Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode _authenticationModeOnPremise;

        /// <summary>
        /// Integer value of planner
        /// </summary>
        public int _authenticationPlanner;

        /// <summary>
        /// Gets the authentication mode value
        /// </summary>
        public int SPAuth
        {
            get
            {
                // GetSharePointInformation casts this same index to SPAuthenticationMode, so the
                // item order in the combo has to follow the enum order.
                return AuthenticationCombo.SelectedIndex;
            }
        }

        /// <summary>
        /// Gets or sets text of the url
        /// </summary>
        public string URLText
        {
            set
            {
                SiteUrlTextBlock.Text = value;
            }

            get
            {
                return SiteUrlTextBlock.Text;
            }
        }

        /// <summary>
        /// Password text of the source server
        /// </summary>
        public string PasswordText
        {
            set
            {
                PasswordBoxAuthentication.Password = value;

            }

            get
            {
                return PasswordBoxAuthentication.Password.ToString();
            }
        }

        /// <summary>
        /// Erorr message panel visibility
        /// </summary>
        public Visibility ErrorMessagePanelVisisbility
        {
            set
            {
                ErrorMessagePanel.Visibility = value;
            }
        }

        /// <summary>
        /// Erorr message button tool tip
        /// </summary>
        public String ErrorMessageButtonToolTip
        {
            set
            {
                DetailErrorMessageButton.ToolTip = value;
            }
        }

        /// <summary>
        /// Tag of the PasswordBoxAuthentication
        /// </summary>
        public string PasswordTag
        {
            get
            {
                // The Tag holds a marker value while the password box contains the prefilled text.
                // CurrentCredentials compares against it, and PasswordChanged clears it.
                return PasswordBoxAuthentication.Tag.ToString();
            }
            set
            {
                PasswordBoxAuthentication.Tag = value;
            }
        }

        /// <summary>
        /// Gets or sets ProfileName
        /// </summary>
        public string ProfileText
        {
            get
            {
                return ProfileCombo.Text;
            }
            set
            {
                ProfileCombo.Text = value;
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Handles the window loaded event.
        /// </summary>
        /// <param name="sender">
        /// Sender element
        /// </param>
        /// <param name="e">
        /// Event arguments
        /// </param>
        private void WindowLoaded(object sender, RoutedEventArgs e)
        {
            // ImportProfiles runs first because it restores whatever text the combo held before.
            // The profile text set just below therefore stays in place.
            ImportProfiles();
            URLTextBox.Text = SiteURL;
            // Built from the environment domain and user names joined by a HiddenStrings value. It
            // is the same concatenation that CurrentCredentials compares the profile against.
            string username = Environment.UserDomainName + HiddenStrings.bcv.ш() + Environment.UserName;
            if (string.IsNullOrWhiteSpace(_domainUserName))
            {
                ProfileCombo.Text = username;
            }
            else
            {
                ProfileCombo.Text = _domainUserName;
            }

            // Index 3 is the mode that ValidateConnection exempts from the user and password
            // checks, and it sends CurrentCredentials to its default case. Analyzing and
            // Statistics always end on 3, OnBoarding ends on 3 in both branches, and DataExport
            // ends on 3 only for Target. DataMigration changes only the prompt text and leaves the
            // current combo selection as it is.
            switch (jobType)
            {
                case JobType.Analyzing:
                    OfficeSubContractor.Visibility = Visibility.Collapsed;
                    oauthAuth.Visibility = Visibility.Collapsed;
                    AuthenticationCombo.SelectedIndex = 3;
                    MessageZone.Text = HiddenStrings.bcv.qwq();
                    break;
                case JobType.Statistics:
                    OfficeSubContractor.Visibility = Visibility.Collapsed;
                    oauthAuth.Visibility = Visibility.Collapsed;
                    AuthenticationCombo.SelectedIndex = 3;
                    MessageZone.Text = HiddenStrings.bcv.qwr();
                    break;
                case JobType.DataMigration:
                    if (migrateType == MigrationEnvironmentTypes.Source)
                        MessageZone.Text = HiddenStrings.bcv.qws();
                    else
                        MessageZone.Text = HiddenStrings.bcv.qwt();
                    break;
                case JobType.OnBoarding:
                    if (migrateType == MigrationEnvironmentTypes.Source)
                    {
                        MessageZone.Text = HiddenStrings.bcv.qwu();
                        // This assignment is replaced by index 3 three lines below, so an
                        // OnBoarding source always ends with index 3.
                        AuthenticationCombo.SelectedIndex = (int)_authenticationMode;
                        OfficeSubContractor.Visibility = Visibility.Collapsed;
                        oauthAuth.Visibility = Visibility.Collapsed;
                        AuthenticationCombo.SelectedIndex = 3;
                    }
                    else
                    {
                        MessageZone.Text = HiddenStrings.bcv.qwv();
                        AuthenticationCombo.SelectedIndex = (int)_authenticationMode;
                        OfficeSubContractor.Visibility = Visibility.Collapsed;
                        oauthAuth.Visibility = Visibility.Collapsed;
                        AuthenticationCombo.SelectedIndex = 3;
                    }
                    break;
                case JobType.DataExport:
                    if (migrateType == MigrationEnvironmentTypes.Source)
                    {
                        MessageZone.Text = HiddenStrings.bcv.qws();
                        AuthenticationCombo.SelectedIndex = (int)_authenticationMode;
                    }
                    else
                    {
                        MessageZone.Text = HiddenStrings.bcv.qwv();
                        AuthenticationCombo.SelectedIndex = (int)_authenticationMode;
                        OfficeSubContractor.Visibility = Visibility.Collapsed;
                        oauthAuth.Visibility = Visibility.Collapsed;
                        AuthenticationCombo.SelectedIndex = 3;
                    }
                    break;
                default:
                    AuthenticationCombo.SelectedIndex = (int)_authenticationMode;
                    break;
            }
            // This assignment runs after the switch, so the index chosen there is replaced by
            // _authenticationPlanner. Only the four-argument constructor sets that field, so the
            // assignment is made only for that constructor.
            if (isPlannerAuthentication)
                AuthenticationCombo.SelectedIndex = _authenticationPlanner;

            // The password is prefilled when the profile has a stored network credential or equals
            // the current Windows user, compared case-insensitively. Password is set before Tag
            // because PasswordChanged clears Tag, so the reverse order would lose the marker
            // whenever that handler runs.
            if ((ProfileManagerBase.GetNetworkCredential(ProfileCombo.Text) != null) || (string.Equals(username, ProfileCombo.Text, StringComparison.InvariantCultureIgnoreCase)))
            {
                PasswordBoxAuthentication.Password = HiddenStrings.bcv.ooe();
                PasswordBoxAuthentication.Tag = HiddenStrings.bcv.oof();
            }
            else
            {
                // With no stored credential there is nothing to prefill, so focus goes to the
                // password box for typing.
                PasswordBoxAuthentication.Focus();
            }
            // This block runs last and so replaces the profile and index chosen above. The
            // password prefill decision was already made for the earlier profile text and is not
            // repeated here.
            if (!string.IsNullOrWhiteSpace(_userName) && _authenticationMode != SPAuthenticationMode.ForAccessToken && !closeCloseWindow)
            {
                ProfileCombo.Text = _userName;
                AuthenticationCombo.SelectedIndex = (int)_authenticationMode;
            }
        }

        private void PasswordKeyboardFocusChanged(object sender, KeyboardFocusChangedEventArgs e)
        {
            // Selecting all on Tab entry means typing replaces the prefilled marker text instead
            // of appending to it.
            if (e.KeyboardDevice.IsKeyDown(Key.Tab))
                ((PasswordBox)sender).SelectAll();
        }

        /// <summary>
        /// Result and the credential fields are filled by GetSharePointInformation. The window
        /// stays open, and the button stays disabled until that call finishes.
        /// </summary>
        private async void Connect(object sender, RoutedEventArgs e)
        {
            try
            {
                ErrorMessagePanel.Visibility = Visibility.Collapsed;
                ConnectButton.IsEnabled = false;
                await GetSharePointInformation();
                ConnectButton.IsEnabled = true;
            }
            catch (Exception)
            {
            }
        }

        private void CancelBtnClick(object sender, RoutedEventArgs e)
        {
            // Closes without writing the DialogResult field, unlike CancelButtonClick, so the
            // field keeps whatever value it had.
            Close();
        }

        private void PasswordBoxAuthentication_KeyDown(object sender, KeyEventArgs e)
        {
        }

        /// <summary>
        /// Import Profiles
        /// </summary>
        private void ImportProfiles()
        {
            try
            {
                // Assigning ItemsSource can change the combo text, so the current text is saved
                // here and written back at the end.
                var currentUserName = ProfileCombo.Text;

                profiles.Clear();

                ProfileManagerBase.GetProfiles(false).ToList().ForEach(profile => profiles.Add(profile));

                // The current user is formatted from the environment domain and user names with a
                // HiddenStrings template. It is inserted at position 0 only when no
                // case-insensitive match is already in the list, so it never appears twice.
                var currentUser = string.Format(HiddenStrings.bcv.ouo(), Environment.UserDomainName, Environment.UserName);

                if (profiles.Where(profile => profile.Equals(currentUser, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                {
                    profiles.Insert(0, currentUser);
                }

                ProfileCombo.ItemsSource = profiles;

                ProfileCombo.Text = currentUserName;
            }
            catch (Exception ex)
            {
                // On failure the error is only logged, and the list may be left partly filled.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.bcv.oup(), HiddenStrings.bcv.pzn(), ex.Message);
            }

        }

        private async System.Threading.Tasks.Task GetSharePointInformation()
        {
            try
            {
                // On invalid input the method returns without assigning Result, Credentials or
                // Cookies. The error is logged only in an interactive session.
                if (!ValidateConnection())
                {
                    if (Environment.UserInteractive)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.bcv.oup(), HiddenStrings.bcv.ouq(), HiddenStrings.bcv.our());
                    return;
                }

                // Forms and Windows both go through CurrentCredentials. Every other index,
                // including 3, fetches online cookies with no credentials.
                SPAuthenticationMode authenticationMode = (SPAuthenticationMode)AuthenticationCombo.SelectedIndex;
                if (authenticationMode == SPAuthenticationMode.Forms)
                {
                    // CurrentCredentials builds a fresh SecureString from the password box on each
                    // read, so the cookie request and the cast below each get their own credential
                    // object.
                    Cookie cookies = SPClaimsContext.GetCookie(SiteURL, authenticationMode, CurrentCredentials);
                    Cookies = new CookieContainer();

                    Cookies.Add(cookies);
                    NetworkCredential credential = (NetworkCredential)CurrentCredentials;

                    // The Forms path keeps only the bare user name. The Windows path below
                    // combines the domain and the user with the same template ImportProfiles uses.
                    this._userName = credential.UserName;
                    this.password = credential.Password;
                    this.Credentials = credential;
                    // Result becomes true for the default credentials, or when both the user name
                    // and the password are non-empty.
                    if (ReferenceEquals(credential, CredentialCache.DefaultCredentials) || (credential.UserName != "" && credential.Password != ""))
                        Result = true;
                }
                else if (authenticationMode == SPAuthenticationMode.Windows)
                {
                    NetworkCredential credential = (NetworkCredential)CurrentCredentials;

                    // For example, a credential with domain D and user U gives the ouo template
                    // filled with D and U, which is the same form as the profile entry
                    // ImportProfiles adds for the current user.
                    this._userName = string.Format(HiddenStrings.bcv.ouo(), credential.Domain, credential.UserName);
                    this.password = credential.Password;
                    this.Credentials = credential;
                    if (ReferenceEquals(credential, CredentialCache.DefaultCredentials) || (credential.UserName != "" && credential.Password != ""))
                        Result = true;
                }
                else
                {
                    // Credentials is not assigned on this path. Result becomes true only when a
                    // cookie container comes back, and a null result leaves Result unchanged.
                    Cookies = await Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.GetCookiesAsync(SiteURL, true);
                    if (Cookies != null)
                        Result = true;
                }
            }
            catch (Exception Ex)
            {
                // Any failure in the paths above forces Result to false, even if an earlier
                // attempt had set it to true.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.bcv.oup(), HiddenStrings.bcv.ouq(), Ex.Message);
                Result = false;
            }
        }


        /// <summary>
        /// Validate the inputs entered by the user
        /// </summary>
        /// <returns>True is succeeded, False otherwise.</returns>
        private bool ValidateConnection()
        {
            try
            {
                // The text box is read only when a URL came from the constructor, so a passed URL
                // always wins over edits in the box.
                if (String.IsNullOrEmpty(SiteURL))
                    SiteURL = URLTextBox.Text;

                if (String.IsNullOrEmpty(SiteURL))
                    return false;

                // Index 3 needs only a URL. Every other index also requires a non-empty profile
                // and password. For example, index 0 with an empty password returns false, while
                // the prefilled marker counts as non-empty and passes.
                if (AuthenticationCombo.SelectedIndex != 3)
                {
                    if (ProfileCombo.Text == "")
                        return false;
                    if (PasswordBoxAuthentication.Password == "")
                        return false;

                }

                return true;
            }
            catch (Exception Ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.bcv.oup(), HiddenStrings.bcv.qdd(), Ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Gets the current credentials
        /// </summary>
        private ICredentials CurrentCredentials
        {
            get
            {
                // Filled only by GetUserAndDomainName when the profile text is parsed.
                string domain = String.Empty;
                string user = String.Empty;
                var secureString = new SecureString();

                // The secure string is built on every read, even when the branch taken returns
                // stored or default credentials.
                foreach (char c in PasswordBoxAuthentication.Password)
                {
                    secureString.AppendChar(c);
                }

                // Indices 0 to 2 choose among three paths, and any other index returns the process
                // default credentials.
                switch (AuthenticationCombo.SelectedIndex)
                {
                    case 0:
                    case 1:
                    case 2:
                        {
                            // The first path applies when the profile equals the current user and
                            // the box still holds the prefill text, compared case-insensitively.
                            // It returns the default credentials of the process and uses no
                            // password.
                            if (string.Equals(Environment.UserDomainName + global::HiddenStrings.bcv.ш() + Environment.UserName, ProfileCombo.Text, StringComparison.InvariantCultureIgnoreCase) && string.Compare(global::HiddenStrings.bcv.ooe(), PasswordBoxAuthentication.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                            {
                                return CredentialCache.DefaultCredentials;
                            }
                            else if (string.Compare(PasswordBoxAuthentication.Tag.ToString(), global::HiddenStrings.bcv.oof(), StringComparison.InvariantCultureIgnoreCase) == 0 && string.Compare(global::HiddenStrings.bcv.ooe(), PasswordBoxAuthentication.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                            {

                                // The second path applies when the Tag marker is intact, which
                                // means the box was prefilled and not edited since. The stored
                                // credential for the profile is then used in place of the box
                                // contents.
                                ICredentials credentials = ProfileManagerBase.GetNetworkCredential(ProfileCombo.Text);

                                // This is a reference comparison. A profile that resolves to the
                                // default credentials keeps them, since the box holds only the
                                // prefill value here.
                                if (credentials == CredentialCache.DefaultCredentials)
                                {
                                    // Only the success of the parse matters here. The parsed user
                                    // and domain are discarded, and the stored credential is
                                    // returned as it is.
                                    if (ProfileManagerBase.GetUserAndDomainName(ProfileCombo.Text.Trim(), ref user, ref domain))
                                    {
                                        return credentials;
                                    }
                                    else
                                    {
                                        LogService.ActiveLogWriter.WriteWarning(Guid.Empty, global::HiddenStrings.bcv.oup(), global::HiddenStrings.bcv.qwo(), global::HiddenStrings.bcv.qwp());
                                        return CredentialCache.DefaultCredentials;
                                    }
                                }
                                else
                                    return credentials;
                            }
                            else
                            {

                                // The third path is for a typed password. The profile is split
                                // into user and domain and paired with the secure string. For
                                // example, a profile that parses to user U and domain D gives
                                // NetworkCredential(U, password, D).
                                if (ProfileManagerBase.GetUserAndDomainName(ProfileCombo.Text.Trim(), ref user, ref domain))
                                {
                                    return new NetworkCredential(user, secureString, domain);
                                }
                                else
                                {
                                    // An unparsable profile is logged as a warning, and the
                                    // default credentials are returned instead of a typed-password
                                    // credential.
                                    LogService.ActiveLogWriter.WriteWarning(Guid.Empty, global::HiddenStrings.bcv.oup(), global::HiddenStrings.bcv.qwo(), global::HiddenStrings.bcv.qwp());
                                    return CredentialCache.DefaultCredentials;
                                }
                            }
                        }
                    default:
                        {
                            return CredentialCache.DefaultCredentials;

                        }
                }
            }
            set
            {
                // Writes the public Credentials field, which GetSharePointInformation also assigns
                // directly.
                Credentials = value;
            }
        }

        /// <summary>
        /// Mouse left button down event.
        /// </summary>
        /// <param name="sender">Sender element</param>
        /// <param name="e">Event arguments</param>
        private void MouseDown(object sender, MouseEventArgs e)
        {
            // Lets the user drag the window by pressing on it.
            this.DragMove();
        }


        /// <summary>
        /// Selection change event
        /// </summary>
        /// <param name="sender">Sender element</param>
        /// <param name="e">Event arguments</param>
        private void ComboBoxSelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }


        private void CancelButtonClick(object sender, RoutedEventArgs e)
        {
            // DialogResult here is a plain field that hides the Window property. Setting it does
            // not close the dialog, so Close is called explicitly.
            DialogResult = false;
            this.Close();
        }

        public void Dispose()
        {
        }

        private void PasswordChanged(object sender, RoutedEventArgs e)
        {
            // Any edit to the box clears the marker. CurrentCredentials then stops using the
            // stored profile credential and falls back to the current-user or typed-password path.
            PasswordBoxAuthentication.Tag = string.Empty;
        }

        private void OKButtonClickClick(object sender, RoutedEventArgs e)
        {
            // Sets the hiding field rather than Window.DialogResult, then closes the window
            // explicitly.
            DialogResult = true;
            this.Close();
        }


        #endregion
    }
}
