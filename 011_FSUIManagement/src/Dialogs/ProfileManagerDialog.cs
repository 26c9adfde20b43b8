/*
 * Lists stored profiles in a WPF page and lets the user add and remove them in place. Results are
 * reported through two text blocks: txtUserNames for adding and txtUsersNames for removing. The
 * Loaded handler and Load both rebuild ProfileList from ProfileManagerBase.GetProfiles(false).
 * AddButton_Click shows the NewUsr input panel, cmdOK_Click validates the inputs, adds the
 * profile, clears the boxes and reloads, and cmdClose_Click hides the panel again.
 * RemoveButton_Click goes through Invalidate to Remove, which deletes each selected profile from
 * the store and the list, then reloads. BtnClose_Click hides the host page's DialogBorder, using
 * the NavigationPages object passed to the constructor.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Pelvera.Windows.Application.UI;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using FSUIManagement.NavigatePage;
using System.Globalization;
using System.Windows.Media;

namespace FSUIManagement.Dialogs
{
    public partial class ProfileManagerDialog : Page
    {
        #region Fields
        /// <summary>
        /// A local flag on this page, set true only after AddProfile succeeds and tested straight
        /// after in cmdOK_Click.
        /// </summary>
        private bool DialogResult;
        List<string> _removedUserName = new List<string>();
        /// <summary>
        /// Starts empty and is set from the text box in cmdOK_Click once validation passes.
        /// </summary>
        private string _userName = string.Empty;
        private string _password;
        /// <summary>
        /// Host page whose DialogBorder is collapsed by BtnClose_Click. The parameterless
        /// constructor leaves it unset.
        /// </summary>
        NavigationPages _listmovingPage;
        #endregion

        #region ProfileManagerDialog() Constructor
        /// <summary>
        /// Stores the host before InitializeComponent, so the field is ready before any control
        /// event can fire.
        /// </summary>
        public ProfileManagerDialog(NavigationPages listmovingPage)
        {
            _listmovingPage = listmovingPage;
            InitializeComponent();
        }
        public ProfileManagerDialog() { InitializeComponent(); }

        #endregion

        #region OnShown() and OnClosed() Methods

        /// <summary>
        /// Removes the selected profiles when the page is shown.
        /// </summary>
        protected void OnShown(EventArgs e)
        {
            try
            {
                Invalidate();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.ProShownErrLog, ex.Message);
            }
        }

        /// <summary>
        /// Clears the profile list when the page is closed.
        /// </summary>
        protected void OnClosed(EventArgs e)
        {
            try
            {
                ClearList();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.ProClosedErrLog, ex.Message);
            }
        }
        #endregion

        #region ClearList() Method

        /// <summary>
        /// To clears the profile list.
        /// </summary>
        private void ClearList()
        {
            try
            {
                // This empties only the displayed list; the stored profiles are untouched.
                ProfileList.Items.Clear();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.ProClearlistErrLog, ex.Message);
            }
        }
        #endregion

        #region Validate() Method

        /// <summary>
        /// To validate the user name, password and confirm password.
        /// </summary>
        /// <returns></returns>
        private bool Validate()
        {
            // Failures here are shown in red in txtUserNames instead of a message box. A name made
            // only of spaces fails this check.
            if (this.txtUserName.Text.Trim() == "")
            {
                txtUserNames.Foreground = System.Windows.Media.Brushes.Red;
                txtUserNames.Text = Pelvera.Dockit.DockitResources.UsernameEmptyMsg;
                if (!this.txtUserName.Focus())
                {
                    this.txtUserName.Focus();
                }
                return false;
            }

            // As in the window version, this only catches both boxes empty; a single empty box is
            // caught by the comparison below.
            if (txtPassword.Password == "" && this.txtConfirmPassword.Password == "")
            {
                txtUserNames.Foreground = System.Windows.Media.Brushes.Red;
                txtUserNames.Text = Pelvera.Dockit.DockitResources.PasswordEmptyMsg;
                if (!txtPassword.Focus())
                {
                    this.txtPassword.Focus();
                }
                return false;
            }

            // Compares the PasswordBox contents with case taken into account, so the two entries
            // must match exactly.
            if (String.Compare(txtPassword.Password, this.txtConfirmPassword.Password, false, CultureInfo.InvariantCulture) != 0)
            {
                txtUserNames.Foreground = System.Windows.Media.Brushes.Red;
                txtUserNames.Text = Pelvera.Dockit.DockitResources.ConfirmPwdMsg;
                if (!txtPassword.Focus())
                {
                    this.txtPassword.Focus();
                }
                return false;
            }
            return true;
        }
        #endregion

        #region Events
        //Event handler for Exit button.
        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            // Hides the host's border and clears both feedback lines but leaves the input boxes
            // filled, unlike cmdClose_Click.
            _listmovingPage.DialogBorder.Visibility = Visibility.Collapsed;
            txtUserNames.Text = "";
            txtUsersNames.Text = "";
        }
        //Event handler for OK button.
        private void cmdOK_Click(object sender, RoutedEventArgs e)
        {
            if (Validate())
            {
                // The name is copied to the field here so it can still be shown in the success
                // message after the text box is cleared.
                _userName = this.txtUserName.Text;
                _password = this.txtPassword.Password;

                try
                {
                    // An existing name is reported in red with the typed name and nothing is
                    // added.
                    if (!ProfileManagerBase.IsProfileExists(_userName))
                    {
                        if (ProfileManagerBase.AddProfile(_userName, _password))
                        {
                            // The flag is set and then tested immediately, so the block always
                            // runs after a successful add.
                            DialogResult = true;
                            if (DialogResult == true)
                            {
                                // The inputs are cleared and Load is called, so the new profile
                                // appears in the list at once.
                                txtPassword.Clear();
                                txtUserName.Clear();
                                txtConfirmPassword.Clear();
                                Load();
                                txtUserNames.Foreground = System.Windows.Media.Brushes.Green;
                                // Builds the success message from _userName, which still holds the
                                // added name although txtUserName was just cleared.
                                txtUserNames.Text = Pelvera.Dockit.DockitResources.ProfileUserNameLog1 + _userName + Pelvera.Dockit.DockitResources.ProfileUserNameLog2;
                            }
                        }
                        else
                        {
                            txtUserNames.Foreground = System.Windows.Media.Brushes.Red;
                            txtUserNames.Text = Pelvera.Dockit.DockitResources.EditProfileMsg;
                        }
                    }
                    else
                    {
                        txtUserNames.Foreground = System.Windows.Media.Brushes.Red;
                        txtUserNames.Text = Pelvera.Dockit.DockitResources.ProfileUserNameLog1 + _userName + Pelvera.Dockit.DockitResources.EditProfileMsg2;
                    }
                }
                catch (Exception ex)
                {
                    // Only the log is written; txtUserNames keeps whatever message it showed
                    // before.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.ProDlgAddErrLog, ex.Message);
                }
            }
        }
        /// <summary>
        /// Forwards to Remove and discards its success flag.
        /// </summary>
        private void Invalidate()
        {
            Remove();
        }

        //Event handler for new user button.
        private void AddButton_Click(object sender, RoutedEventArgs e)
        {
            // When the panel is visible, this hides it and resets the button to "+". Otherwise it
            // shows the panel and disables the button, which only cmdClose_Click enables again.
            if (NewUsr.Visibility == System.Windows.Visibility.Visible)
            {
                NewUsr.Visibility = System.Windows.Visibility.Collapsed;
                AddProfileButton.ToolTip = Pelvera.Dockit.DockitResources.SaveTips;
                AddProfileButton.Content = "+";
            }
            else
            {
                    NewUsr.Visibility = System.Windows.Visibility.Visible;
                    AddProfileButton.IsEnabled = false;
            }
            // Both feedback lines are cleared whichever branch ran.
            txtUserNames.Text = "";
            txtUsersNames.Text = "";
        }
        //Event fired when a profile process starts.
        private void processStatusUpdater_ProcessStart(object sender, ProcessStartEventArgs e)
        {
            // The list is reloaded only when the process name equals the resource string for the
            // profile manager; other processes are ignored.
            string _ProfileManager = e.ProcessName;
            if (_ProfileManager == Pelvera.Dockit.DockitResources.LoadProfileManager)
            {
                Load();
            }
        }
        //Event handler for exit button.
        private void CloseButton_Click(object sender, System.EventArgs e)
        {

        }
        #endregion
        /// <summary>
        /// Rebuilds ProfileList from the store. GetProfiles runs before Clear, so if it throws, the
        /// previous list stays in place. Clearing first means repeated calls never add duplicates.
        /// </summary>
        private void Load()
        {
            try
            {
                string[] users = ProfileManagerBase.GetProfiles(false);                                 
                ProfileList.Items.Clear();
                    
                foreach (string strUserName in users)
                {                    
                    this.ProfileList.Items.Add(strUserName);
                }

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.ProLoadErrLog, ex.Message);
            }
        }
        /// <summary>
        /// Returns true when nothing is selected or every removal succeeds. A failure on one
        /// profile is logged and the loop goes on. Example: with a, b and c selected and b
        /// throwing, a and c are removed, the flag turns false, and the finally block reloads the
        /// list from the store.
        /// </summary>
        private bool Remove()
        {
            bool bRemove = true;
            try
            {
                if (ProfileList.SelectedItems.Count > 0)
                {
                    // Iterates a copy of the selection, since removing an item from Items changes
                    // SelectedItems; the outer catch logs other errors.
                    string[] selected = new string[ProfileList.SelectedItems.Count];
                    ProfileList.SelectedItems.CopyTo(selected, 0);
                    foreach (string strValue in selected)
                    {
                        try
                        {
                            // The store is changed before the list, so a throwing RemoveProfile
                            // leaves that entry visible.
                            ProfileManagerBase.RemoveProfile(strValue);
                            ProfileList.Items.Remove(strValue);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.ProRemoveErrLog, ex.Message);
                            bRemove = false;
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.ProInvalidateErrLog, ex.Message);
                bRemove = false;
            }
            finally
            {
                // Runs even after the outer catch, so any failure resyncs the list with the store.
                if (!bRemove)
                {
                    Load();
                }
            }
            return bRemove;
        }

        #region Events
        private void Button_Click(object sender, RoutedEventArgs e)
        {
           
        }

        /// <summary>
        /// Fills the list the same way as Load when the page loads, and logs with the same
        /// resource.
        /// </summary>
        private void ProfileManagerDialog_loaded(object sender, RoutedEventArgs e)
        {           
            try
            {
                string[] users = ProfileManagerBase.GetProfiles(false);                
                ProfileList.Items.Clear();
                foreach (string s in users)
                {
                    ProfileList.Items.Add(s);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.ProLoadErrLog, ex.Message);
            }
          
        }

        private void RemoveButton_Click(object sender, RoutedEventArgs e)
        {
            // The count is read before Invalidate, because removing items changes the selection.
            // Example: with three selected, the plural message SelectedUsersMsg is shown.
            if (ProfileList.SelectedItems.Count > 0)
            {
                int count = ProfileList.SelectedItems.Count;
                Invalidate();
                if (count == 1)
                {
                    txtUsersNames.Text = Pelvera.Dockit.DockitResources.SelectedUser;
                }
                else
                {
                    txtUsersNames.Text = Pelvera.Dockit.DockitResources.SelectedUsersMsg;
                }
                Load();
            }
            else
            {
                txtUsersNames.Foreground = Brushes.Red;
                txtUsersNames.Text = Pelvera.Dockit.DockitResources.SelectUsers;
            }
             
        }
        private void cmdClose_Click(object sender, RoutedEventArgs e)
        {
             // Cancels adding: hides the panel, enables the add button again, and clears both
             // feedback lines and all three input boxes.
             NewUsr.Visibility = System.Windows.Visibility.Collapsed;
             AddProfileButton.IsEnabled = true;
             txtUserNames.Text = "";
             txtUsersNames.Text = "";
             txtPassword.Clear();
             txtUserName.Clear();
             txtConfirmPassword.Clear();
            
        }

        #endregion
    }
}
