/*
 * Collects and checks sign-in details for a SharePoint address in a WPF window, then hands the
 * outcome to the caller through public fields. On load, CredentialDialog_Loaded fills the profile
 * list and picks a user and a sign-in mode from the job type and environment. It may also prefill
 * the password box with a placeholder when a stored or current Windows credential can be reused.
 * Pressing login runs VerifyCredentials, which maps the combo position to a mode through
 * CredentialDialogModes and builds credentials or cookies for that mode. It then fills
 * Credentials, Cookies, _userName, password and Result, and awaits OnSuccess, which must be
 * assigned before login because it is awaited after every attempt.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Linq;
using System.Net;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Collections.ObjectModel;
using Pelvera.DocKIT.Core.SharePoint;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DMS;


namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for CredentialDialog.xaml
    /// </summary>
    public partial class CredentialDialog : Window, IDisposable
    {
        /// <summary>
        /// Address being signed in to; shown in txbSPLocation on load and passed to the claims and
        /// cookie helpers in VerifyCredentials.
        /// </summary>
        private string sourceUrl = string.Empty;
        /// <summary>
        /// Set true by VerifyCredentials when the chosen mode yields a usable credential or
        /// cookies, and set false by its catch; callers read it once OnSuccess runs.
        /// </summary>
        public bool Result { get; set; }

        /// <summary>
        /// Backing list for cmbProfile, rebuilt by GetAllProfiles.
        /// </summary>
        private ObservableCollection<string> Profiles = new ObservableCollection<string>();

        /// <summary>
        /// Mode requested by the caller; CredentialDialogModes.PositionOf turns it into the combo
        /// position chosen on load.
        /// </summary>
        SPAuthenticationMode authenticationMode = SPAuthenticationMode.Default;

        /// <summary>
        /// Callback awaited at the end of each VerifyCredentials call, whether the check succeeded
        /// or not.
        /// </summary>
        public Func<Task<bool>> OnSuccess;

        /// <summary>
        /// Output: the credential chosen by VerifyCredentials in the Default, Forms and MSOnline
        /// modes.
        /// </summary>
        public ICredentials Credentials = null;

        /// <summary>
        /// Output: cookies gathered in the Forms, MSOnline and access-token modes.
        /// </summary>
        public CookieContainer Cookies = null;

        /// <summary>
        /// The values stored here are only read by the Loaded handler, so they take effect when the
        /// window loads; showdialog false with a non-empty userName lets the caller's user and mode
        /// override the choices made there.
        /// </summary>
        public CredentialDialog(string sourceUrl, JobType migrationJobType, SPAuthenticationMode authenticationMode = SPAuthenticationMode.Default, MigrationEnvironmentTypes migrationType = MigrationEnvironmentTypes.Source, string userName = "", bool showdialog = true)
        {
            InitializeComponent();
            this.sourceUrl = sourceUrl;
            this.migrationJobType = migrationJobType;
            this.migrationType = migrationType;
            this._userName = userName;
            this.authenticationMode = authenticationMode;
            this.showdialog = showdialog;
           
        }

        

        private bool showdialog = true;
        public string _userName = string.Empty;
        MigrationEnvironmentTypes migrationType = MigrationEnvironmentTypes.Source;
        JobType migrationJobType;


        /// <summary>
        /// Password of the checked credential, copied out by VerifyCredentials as plain text.
        /// </summary>
        public string password = String.Empty;

        /// <summary>
        /// When non-empty, preselected as the profile on load instead of the current Windows user.
        /// </summary>
        public string _domainUserName = string.Empty;

        /// <summary>
        /// Mode Default, environment Source, an empty user and showdialog true come from the field
        /// initializers.
        /// </summary>
        public CredentialDialog(string sourceUrl, JobType migrationJobType)
        {
            InitializeComponent();
            this.sourceUrl = sourceUrl;
            this.migrationJobType = migrationJobType;
        }

        /// <summary>
        /// migrationJobType keeps the enum's zero value, and the other settings keep their field
        /// initializers.
        /// </summary>
        public CredentialDialog(string sourceUrl)
        {
            InitializeComponent();
            this.sourceUrl = sourceUrl;
        }
        

        /// <summary>
        /// This is the raw combo index, not the enum; CredentialDialogModes.ModeAt gives the mode
        /// that the position names.
        /// </summary>
        public int SPAuth
        {
            get
            {
                return cmbAuthMode.SelectedIndex;
            }
        }

        /// <summary>
        /// Reads and writes tbkSPLocation, a different control from the txbSPLocation filled on
        /// load.
        /// </summary>
        public string URLText
        {
            get
            {
                return tbkSPLocation.Text;
            }
            set
            {
                tbkSPLocation.Text = value;
            }
        }

        public string PasswordText
        {
            get
            {
                return txbPassword.Password.ToString(); ;
            }
            set
            {
                txbPassword.Password = value;
            }
        }

        /// <summary>
        /// Write-only; toggles the same error panel that btnLogin_Click shows and hides.
        /// </summary>
        public Visibility ErrorMessagePanelVisisbility
        {
            set
            {
                stkErrorMessage.Visibility = value;
            }
        }

        public Visibility ProgressBarVisibility
        {
            set
            {
                progressBar.Visibility = value;
            }
        }

        public string ErrorMessageButtonToolTip
        {
            set
            {
                btnLockError.ToolTip = value;
            }
        }

        /// <summary>
        /// Exposes the password box Tag, which carries the prefill marker that GetCredentails
        /// checks.
        /// </summary>
        public string PasswordTag
        {
            get
            {
                return txbPassword.Tag.ToString();
            }
            set
            {
                this.txbPassword.Tag = value;
            }
        }

        public string ProfileText
        {
            get
            {
                return cmbProfile.Text;
            }
            set
            {
                cmbProfile.Text = value;
            }
        }

        /// <summary>
        /// Order matters here: the list is built before the profile text is set, the mode is chosen
        /// before the prefill check, and the caller's override is applied last.
        /// </summary>
        private void CredentialDialog_Loaded(object sender, RoutedEventArgs e)
        {
            GetAllProfiles();
            txbSPLocation.Text = sourceUrl;

            // Current Windows user as DOMAIN\name, used as the fallback profile and to decide on
            // the prefill.
            string Uname = Environment.UserDomainName + @"\" + Environment.UserName;
            if (string.IsNullOrWhiteSpace(_domainUserName))
            {
                cmbProfile.Text = Uname;
            }
            else
            {
                cmbProfile.Text = _domainUserName;
            }
            
            // Office 365 and OneDrive hide the cookie controls and force position 3, which
            // CredentialDialogModes maps to ForAccessToken.
            switch (migrationJobType)
            {
                case JobType.Office365:
                    clmCookie.Visibility = Visibility.Collapsed;
                    frm_cookie.Visibility = Visibility.Collapsed;
                    cmbAuthMode.SelectedIndex = 3;
                    dialogDesc.Text = ResourceStrings.PleaseEnterCrossTenant;
                    break;
                case JobType.OneDrive:
                    clmCookie.Visibility = Visibility.Collapsed;
                    frm_cookie.Visibility = Visibility.Collapsed;
                    cmbAuthMode.SelectedIndex = 3;
                    dialogDesc.Text = ResourceStrings.PleaseEnterOneDriveAdmin;
                    break;
                case JobType.SPOnPremises:
                    if (migrationType == MigrationEnvironmentTypes.Source)
                    {
                        dialogDesc.Text = ResourceStrings.PleaseEnterCrossFarm;
                        cmbAuthMode.SelectedIndex = CredentialDialogModes.PositionOf(authenticationMode);
                    }
                    else
                    {
                        dialogDesc.Text = ResourceStrings.PleaseEnterCrossFarmTarget;
                        cmbAuthMode.SelectedIndex = CredentialDialogModes.PositionOf(authenticationMode);
                        clmCookie.Visibility = Visibility.Collapsed;
                        frm_cookie.Visibility = Visibility.Collapsed;
                        // For a target environment the final selection is position 3
                        // (ForAccessToken), replacing the one just set from authenticationMode.
                        cmbAuthMode.SelectedIndex = 3;
                    }

                    break;
                default:
                    cmbAuthMode.SelectedIndex = CredentialDialogModes.PositionOf(authenticationMode);
                    break;
            }
            
            // The box is prefilled when the profile has a stored credential or is the current
            // Windows user; GetCredentails later recognises the placeholder and never uses it as a
            // password.
            if (ProfileManagerBase.GetNetworkCredential(cmbProfile.Text) != null || string.Equals(Uname, cmbProfile.Text, StringComparison.InvariantCultureIgnoreCase))
            {
                txbPassword.Password = "·········";
                // The marker is set after the password; txtPassword_PasswordChanged empties the
                // Tag, so any later edit of the box drops the marker.
                txbPassword.Tag = "T1000";
            }
            else
            {
                txbPassword.Focus();
            }

            // Applies only when showdialog is false, a user is given and the mode is not
            // ForAccessToken; the prefill decision above was already made from the earlier profile
            // text.
            if (!String.IsNullOrWhiteSpace(_userName) && authenticationMode != SPAuthenticationMode.ForAccessToken && !this.showdialog)
            {
                cmbProfile.Text = _userName;
                cmbAuthMode.SelectedIndex = CredentialDialogModes.PositionOf(authenticationMode);
            }
        }

        /// <summary>
        /// Tabbing into the box selects its text, so typing replaces the placeholder.
        /// </summary>
        void txbPassword_GotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            if (e.KeyboardDevice.IsKeyDown(Key.Tab))
            {
                ((PasswordBox)sender).SelectAll();
            }
        }

        /// <summary>
        /// The catch also receives exceptions from awaiting OnSuccess inside VerifyCredentials,
        /// since that await lies outside VerifyCredentials' own catch.
        /// </summary>
        private async void btnLogin_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                stkErrorMessage.Visibility = Visibility.Collapsed;
                progressBar.Visibility = Visibility.Visible;
                // Disabling the button blocks a second login while a check is running.
                btnLogin.IsEnabled = false;
                await VerifyCredentials();
                btnLogin.IsEnabled = true;
            }
            catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "Dockit365Lib", "btnLogin_Click ExceptionMessage - ", new string[] { ex.Message });
                    progressBar.Visibility = Visibility.Collapsed;
                    stkErrorMessage.Visibility = Visibility.Visible;
                    btnLogin.IsEnabled = true;
                }
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        void txbPassword_KeyDown(object sender, KeyEventArgs e)
        {
            
        }

        /// <summary>
        /// Rebuilds the list from ProfileManagerBase and puts the current Windows user first when
        /// it is absent (compared ignoring case); failures are logged, not thrown.
        /// </summary>
        void GetAllProfiles()
        {
            try
            {             
                    // Kept so the typed or chosen text is put back after ItemsSource is assigned.
                    string currentProfile = cmbProfile.Text;

                    Profiles.Clear();

                    ProfileManagerBase.GetProfiles(false).ToList().ForEach((string profile) =>
                    {
                        Profiles.Add(profile);
                    });

                    string envUname = String.Format(@"{0}\{1}", Environment.UserDomainName, Environment.UserName);
                
                    if (Profiles.Where(p => p.Equals(envUname, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                    {
                        Profiles.Insert(0, envUname);
                    }

                cmbProfile.ItemsSource = Profiles;
                cmbProfile.Text = currentProfile;

            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Dockit365Lib", "GetAllProfiles ExceptionMessage - ", new string[] { exception.Message });
            }
        }

        /// <summary>
        /// Position 3 (ForAccessToken) needs no user or password; every other position needs a
        /// non-empty profile and password, and the placeholder counts as non-empty. An exception
        /// yields false.
        /// </summary>
        bool IsCheckWindows()
        {
            try
            {
                if (cmbAuthMode.SelectedIndex != 3)
                {
                    if (cmbProfile.Text == "")
                    {
                        return false;
                    }
                    else if (txbPassword.Password == "")
                    {
                        return false;
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Dockit365Lib", "IsCheckWindows Method-", new string[] { ex.Message });
                return false;
            }

        }

        /// <summary>
        /// Built anew on each read, so each access makes a fresh SecureString and credential. Three
        /// outcomes: the current Windows user with the placeholder gives DefaultCredentials; a
        /// marked placeholder gives the profile's stored credential; anything else splits the
        /// profile into user and domain and pairs it with the typed password.
        /// </summary>
        ICredentials GetCredentails
        {
            get
            {
                string domain = string.Empty;
                string userName = string.Empty;

                var password = new System.Security.SecureString();

                foreach (var character in txbPassword.Password)
                {
                    password.AppendChar(character);
                }

                string envUname = String.Format(@"{0}\{1}", Environment.UserDomainName, Environment.UserName);

                if (string.Equals(envUname, cmbProfile.Text, StringComparison.InvariantCultureIgnoreCase) && string.Compare("·········", txbPassword.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    return CredentialCache.DefaultCredentials;
                }
                else
                {
                    // Both the marker and the placeholder must still be there; once the password
                    // changes, the Tag is emptied and this branch is skipped.
                    if (string.Compare(txbPassword.Tag.ToString(), "T1000", StringComparison.InvariantCultureIgnoreCase) == 0 && string.Compare("·········", txbPassword.Password, StringComparison.InvariantCultureIgnoreCase) == 0)
                    {
                        var cred = ProfileManagerBase.GetNetworkCredential(cmbProfile.Text);
                        // This is a reference comparison. A profile whose stored credential is
                        // the shared DefaultCredentials instance keeps it, since the box holds
                        // only the prefill value here.
                        if (cred == CredentialCache.DefaultCredentials)
                        {
                            // The name must still split into user and domain, yet both branches
                            // return DefaultCredentials; only a failed split logs a warning.
                            if (ProfileManagerBase.GetUserAndDomainName(cmbProfile.Text.Trim(), ref userName, ref domain))
                            {
                                return cred;
                            }
                            else
                            {
                                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, "Dockit365Lib", ResourceStrings.txtAuthenticationFailed, ResourceStrings.txtUsingDefaultCredentails);
                                return CredentialCache.DefaultCredentials;
                            }
                        }
                        else
                        {
                            return cred;
                        }
                    }
                    else
                    {
                        // When the split fails, the typed password is dropped and the process
                        // credentials are used, with a warning logged.
                        if (ProfileManagerBase.GetUserAndDomainName(cmbProfile.Text.Trim(), ref userName, ref domain))
                        {
                            return new NetworkCredential(userName, password, domain);
                        }
                        else
                        {
                            LogService.ActiveLogWriter.WriteWarning(Guid.Empty, "Dockit365Lib", ResourceStrings.txtAuthenticationFailed, ResourceStrings.txtUsingDefaultCredentails);
                            return CredentialCache.DefaultCredentials;
                        }
                    }
                }
            }
            set
            {
                GetCredentails = value;
            }
        }

        async Task VerifyCredentials()
        {

            try
            {
                if (IsCheckWindows())
                {
                    // Example: position 1 maps to Forms, so the Forms branch fetches a cookie and
                    // keeps the credential.
                    SPAuthenticationMode authMode = CredentialDialogModes.ModeAt(cmbAuthMode.SelectedIndex);

                    if (authMode == SPAuthenticationMode.MSOnline)
                    {
                        var nt = (NetworkCredential)GetCredentails;

                        var msOn = new MsOnlineClaimsHelper(this.sourceUrl, nt.UserName, nt.Password);
                        this.Cookies = msOn.CookieContainer;
                        _userName = nt.UserName;
                        password = nt.Password;

                        // Result depends only on a non-empty user name here; the helper's cookies
                        // are kept either way.
                        if (nt.UserName != "")
                        {
                            Credentials = nt;
                            Result = true;
                        }
                    }
                    else if (authMode == SPAuthenticationMode.Forms)
                    {
                        // GetCredentails is read twice in this branch, once for the cookie request
                        // and once for the kept credential; both reads build from the same box and
                        // profile.
                        var cookie = Utilities.SPClaimsContext.GetCookie(this.sourceUrl, authMode, GetCredentails);
                        Cookies = new CookieContainer();
                        Cookies.Add(cookie);
                        var spCred = (NetworkCredential)GetCredentails;
                        _userName = spCred.UserName;
                        password = spCred.Password;

                        Credentials = spCred;
                        // Forms needs both a user and a password for Result, though Credentials is
                        // set even when they are empty.
                        if (spCred.UserName != "" && spCred.Password != "")
                        {
                            Result = true;
                        }
                    }
                    else if (authMode == SPAuthenticationMode.Default)
                    {
                        var credential = (NetworkCredential)GetCredentails;
                        // The default credentials get an empty name, so no profile is stored.
                        _userName = ReferenceEquals(credential, CredentialCache.DefaultCredentials) ? string.Empty : string.Format(@"{0}\{1}", credential.Domain, credential.UserName);
                        password = credential.Password;
                        Credentials = credential;
                        // The process credentials pass without a name or password; any other
                        // credential needs both.
                        if (ReferenceEquals(credential, CredentialCache.DefaultCredentials) || (credential.UserName != "" && credential.Password != ""))
                        {
                            Result = true;
                        }
                    }
                    else
                    {
                        // Covers ForAccessToken and any mode value the list does not name; success
                        // here means only that a cookie container came back.
                        var cookiess = await Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.GetCookiesAsync(sourceUrl, true);
                        Cookies = cookiess;
                        if (Cookies != null)
                        {
                            Result = true;
                        }

                    }
                }
                else
                {
                    // The message box appears only in an interactive session; otherwise a failed
                    // input check shows nothing and Result is left as it was.
                    if (Environment.UserInteractive)
                    {
                        MessageBox.Show(ResourceStrings.txtEnterUsernamePassword, Product.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "Dockit365Lib", "Error: Enter Username & Password", ResourceStrings.txtEnterUsernamePassword);
                    }
                }
            }
            catch (Exception ex)
            {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "Dockit365Lib", "Error: Enter Username & Password", ex.Message);
                Result = false;
            }

            // Reached on every path, the catch included, so OnSuccess must be set and decides what
            // to do from Result.
            await OnSuccess();
        }

        #region MoveWindow

        private void CredentialBox_MouseDownAction(object sender, MouseEventArgs e)
        {
            DragMove();
        }

        #endregion

        /// <summary>
        /// Only the MSOnline position changes anything: it empties the password box, which removes
        /// the placeholder and, through txtPassword_PasswordChanged, the marker.
        /// </summary>
        private void cmbAuthMode_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            SPAuthenticationMode mode = CredentialDialogModes.ModeAt(cmbAuthMode.SelectedIndex);
            
            switch (mode)
            {
                case SPAuthenticationMode.ForAccessToken:
                    break;
                case SPAuthenticationMode.Default:                    
                    break;
                case SPAuthenticationMode.Forms:
                    break;
                case SPAuthenticationMode.MSOnline:
                    txbPassword.Clear();
                    break;
            }
        }

        /// <summary>
        /// Closes the window, as Cancel does.
        /// </summary>
        private void btnLockError_Click(object sender, RoutedEventArgs e)
        {

            this.Close();
        }

        public void Dispose()
        {

        }

        /// <summary>
        /// Any change to the password, whether typed or set in code, removes the prefill marker, so
        /// GetCredentails then treats the box as a real password.
        /// </summary>
        void txtPassword_PasswordChanged(object sender, RoutedEventArgs e)
        {
             this.txbPassword.Tag = string.Empty;
        }
    }

    /// <summary>
    /// The sign-in mode that each position of the credential dialog's list names (Windows, Claims,
    /// Office 365, Access Token); the modes' own values do not follow the list.
    /// </summary>
    public static class CredentialDialogModes
    {
        /// <summary>
        /// Order must match the items of cmbAuthMode (0 Default, 1 Forms, 2 MSOnline, 3
        /// ForAccessToken), which is why position 3 is used directly in the dialog.
        /// </summary>
        private static readonly SPAuthenticationMode[] Modes = { SPAuthenticationMode.Default, SPAuthenticationMode.Forms, SPAuthenticationMode.MSOnline, SPAuthenticationMode.ForAccessToken };

        /// <summary>The mode at a position; a position off the list (none chosen) stays as it is.</summary>
        public static SPAuthenticationMode ModeAt(int position) => position >= 0 && position < Modes.Length ? Modes[position] : (SPAuthenticationMode)position;

        /// <summary>The position of a mode; -1 (none chosen) for a mode that the list does not name.</summary>
        public static int PositionOf(SPAuthenticationMode mode) => Array.IndexOf(Modes, mode);
    }
}
