/*
 * Dialog window that collects the account and SharePoint authentication mode used for a
 * connection. Its public properties read and write the window's controls: UserName, Authentication
 * and RunTaskName fill it, and Credentials builds an ICredentials from it. On load the profile
 * combo is filled from stored profiles. The password box then either shows a masked placeholder or
 * waits for a typed password. A placeholder whose Tag holds the profile marker means the password
 * comes from a saved profile or from the current Windows login. OK closes the window only after
 * Validate passes.
 */
using Microsoft.SharePoint.Client;
using SPUIManagement.SPUIPage;
using System;
using System.Net;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.SharePoint.Remoting.RequestManagement;
using SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode;
using StsProvider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica;
using System.Runtime.ExceptionServices;

namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for SPUIDestinationCredentialPage.xaml
    /// </summary>
    public partial class SourceCredentialPage : Window
    {

        NetworkCredential _credentials;
        private SPAuthenticationMode _authenticationMode;
        private StsProvider _provider;


        public SourceCredentialPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// With shareCredential false this matches the parameterless constructor; true relabels the
        /// window for sharing.
        /// </summary>
        public SourceCredentialPage(bool shareCredential = false)
        {
            InitializeComponent();
            if (shareCredential)
            {
                // Only the window title changes, so the banner update below stays on screen.
                this.Title = "Share Credential";
                BannerTxtBlk.Text = DockitMigrator.Languages.LanguageResources.DestinationCredentialPage_ShareCredential;
            }
        }

        /// <summary>
        /// By Default Check for Use current user Context.
        /// If Current User Name means return true. else return false;
        /// </summary>
        public bool UseCurrentUserContext
        {
            get
            {
                if (string.Compare(Environment.UserDomainName + @"\" + Environment.UserName, this.UserName, StringComparison.InvariantCultureIgnoreCase) == 0 && string.Compare(PasswordTextBox.Tag.ToString(), Pelvera.DMS.ProfileManagerBase.ProfileNameAsPassword, StringComparison.InvariantCultureIgnoreCase) == 0)
                    return true;
                return false;
            }
            set
            {
                // True puts a fixed mask in the box and tags it with the profile marker, so the
                // mask text is never used as a password. False only empties the box.
                if (value == true)
                {
                    PasswordTextBox.Password = "***************";
                    PasswordTextBox.Tag = Pelvera.DMS.ProfileManagerBase.ProfileNameAsPassword;
                }
                else
                {
                    PasswordTextBox.Password = string.Empty;
                }
            }
        }

        /// <summary>
        /// Get and Set user name ( Domain\Username or Username.userdomain
        /// </summary>
        public string UserName
        {
            get
            {
                // Reads the editable profile combo trimmed; Credentials reads ProfileList.Text
                // directly, untrimmed.
                return ProfileList.Text.Trim();
            }
            set { ProfileList.Text = value; }
        }

        public string RunTaskName
        {
            set
            {
                // A blank value gives the default title with the share banner; any other value
                // becomes the title and switches the banner to the destination profile text.
                if (string.IsNullOrWhiteSpace(value))
                {
                    this.Title = "Source Credential";
                    BannerTxtBlk.Text = DockitMigrator.Languages.LanguageResources.DestinationCredentialPage_ShareCredential;
                }
                else
                {
                    this.Title = value;
                    BannerTxtBlk.Text = DockitMigrator.Languages.LanguageResources.DestinationCredentialPage_DestinationCredentialProfile;
                }
            }
        }

        public ICredentials Credentials
        {
            get
            {
                // Checked in order. Current-user context yields the process's default credentials.
                // A profile-marked password resolves the stored credential by profile name.
                // Otherwise the typed name is split into user and domain and paired with the typed
                // password. If the split fails, this is logged and default credentials are
                // returned.
                if (UseCurrentUserContext)
                    return CredentialCache.DefaultCredentials;

                string UserDomainName = string.Empty;
                string UserName = string.Empty;
                string Password = PasswordTextBox.Password;

                if (string.Compare(PasswordTextBox.Tag.ToString(), Pelvera.DMS.ProfileManagerBase.ProfileNameAsPassword, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    return Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(ProfileList.Text);
                }
                else if (Pelvera.XPlica.TaskManagerBase.GetUserAndDomainName(ProfileList.Text, ref UserName, ref UserDomainName))
                {
                    return new NetworkCredential(UserName, Password, UserDomainName);
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().Name, "UserName", "DestinationCredentialPage UserName is null with selected profile");
                    return CredentialCache.DefaultCredentials;
                }

            }
        }


        public SPAuthenticationMode Authentication
        {
            get
            {
                // Positions 0 to 3 map to NTLM, FBA, O365Claims and Claims; any other index,
                // including -1 for no selection, yields ESPS.
                if (AuthenticationModeCombo.SelectedIndex == 0)
                {
                    return SPAuthenticationMode.NTLM;
                }


                else if (AuthenticationModeCombo.SelectedIndex == 1)
                {
                    return SPAuthenticationMode.FBA;
                }
                else if (AuthenticationModeCombo.SelectedIndex == 2)
                {
                    return SPAuthenticationMode.O365Claims;
                }

                else if (AuthenticationModeCombo.SelectedIndex == 3)
                {
                    return SPAuthenticationMode.Claims;
                }
                else
                {
                    return SPAuthenticationMode.ESPS;
                }

            }
            set
            {
                // Uses the enum's number as the index, so a written mode reads back unchanged only
                // when its number equals its position in the getter's mapping.
                AuthenticationModeCombo.SelectedIndex = Convert.ToInt32(value);

            }
        }


        private void FindAndSelectProfile(ComboBox sender, string find)
        {
            try
            {
                // IndexOf gives -1 for an unknown name, and SelectedIndex -1 clears the selection;
                // an empty list is left alone. Exceptions are logged, not rethrown.
                var index = sender.Items.IndexOf(find);
                if (sender.Items.Count > 0)
                {
                    sender.SelectedIndex = index;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().Name, "", ex.Message);
            }
        }

        private void LoadProfiles()
        {
            // Rebuilt from the stored profiles on each call, so profiles added elsewhere show up.
            ProfileList.Items.Clear();
            var source = ProfileManagerBase.GetProfiles(false);
            ProfileList.Items.Clear();
            foreach (var p in source)
            {
                ProfileList.Items.Add(p);
            }
        }

        public bool Validate()
        {
            var UserFullName = ProfileList.Text.Trim();

            if (string.IsNullOrEmpty(UserFullName))
            {
                MessageBox.Show(DockitMigrator.Languages.LanguageResources.DestinationCredentialPage_MessageBox1, DockitMigrator.Languages.LanguageResources.messageTitle, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                return false;
            }
            else if (UserFullName.StartsWith(@"\") || UserFullName.EndsWith("\\") || UserFullName.StartsWith("/") || UserFullName.EndsWith("/"))
            {
                MessageBox.Show(DockitMigrator.Languages.LanguageResources.DestinationCredentialPage_MessageBox2, DockitMigrator.Languages.LanguageResources.DestinationCredentialPage_MessageBox3, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                return false;
            }


            else if (string.IsNullOrEmpty(PasswordTextBox.Password))
            {
                MessageBox.Show(DockitMigrator.Languages.LanguageResources.DestinationCredentialPage_MessageBox4, DockitMigrator.Languages.LanguageResources.messageTitle, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                return false;
            }
            else
            {
                return true;
            }

        }

        private void SourceProfileManagerButton_Click(object sender, RoutedEventArgs e)
        {
            // ShowDialog blocks until the profile dialog closes. Its UserName, when set, is
            // reselected; otherwise the typed name is kept. The list is reloaded first so a
            // profile created there can be found.
            ProfilePage dialog = new ProfilePage();
            dialog.ShowDialog();

            string selectedProfile;
            if (dialog.UserName != null)
                selectedProfile = dialog.UserName;
            else
                selectedProfile = ProfileList.Text;

            LoadProfiles();
            FindAndSelectProfile(ProfileList, selectedProfile);
        }

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            // On failure the window stays open with the message already shown.
            if (Validate())
            {
                this.Close();
            }
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void ProfileList_DropDownOpened(object sender, EventArgs e)
        {
            LoadProfiles();
        }

        private void AuthenticationModeCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        private void ProfileList_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        private void SourceCredentialPage_Loaded(object sender, RoutedEventArgs e)
        {
            // An empty name or the current Windows account selects current-user context.
            // Otherwise, a name matching a stored profile is selected and masked with the profile
            // marker, so Credentials loads that profile. An unknown name stays as typed and focus
            // moves to the password box.
            LoadProfiles();
            if (string.Compare(Environment.UserDomainName + @"\" + Environment.UserName, UserName.ToString(), StringComparison.InvariantCultureIgnoreCase) == 0 || string.IsNullOrEmpty(UserName.ToString()))
            {
                UseCurrentUserContext = true;
            }
            else
            {
                UseCurrentUserContext = false;
                if (Pelvera.DMS.ProfileManagerBase.IsProfileExists(ProfileList.Text))
                {
                    FindAndSelectProfile(ProfileList, UserName);
                    PasswordTextBox.Password = "***************";
                    PasswordTextBox.Tag = Pelvera.DMS.ProfileManagerBase.ProfileNameAsPassword;
                }
                else
                {
                    ProfileList.Text = UserName;
                    PasswordTextBox.Focus();
                }
            }
            // After the checks above, a missing name defaults to the current Windows user and a
            // missing mode to NTLM.
            if (string.IsNullOrEmpty(UserName))
                UserName = Environment.UserDomainName + @"\" + Environment.UserName;
            if (AuthenticationModeCombo.SelectedIndex < 0)
                Authentication = SPAuthenticationMode.NTLM;
        }
    }
}
