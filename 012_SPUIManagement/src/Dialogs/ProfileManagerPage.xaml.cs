/*
 * Manages login profiles from a page shown inside a MovingPage dialog border. It lists the profile
 * names returned by ProfileManagerBase, removes the selected ones, and adds new ones from a panel
 * that AddButton_Click opens and cmdClose_Click closes. After each add or removal through the
 * buttons, the store is changed first and ProfileList is then rebuilt through Load, so the list
 * mirrors the store. Removal reports in txtUsersNames and the new-profile panel reports in
 * txtUserNames. Exceptions from the store are caught and written to the error log under the
 * profile category.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Interop;
using Pelvera.Dockit.AllList;
using Pelvera.DMS;
using Pelvera.Windows.Application.UI;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Logging;
using SPUIManagement.Properties;
using SPUIManagement.SPUIPage;

namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for ProfileManagerPage.xaml
    /// </summary>
    public partial class ProfileManagerPage : Page
        {

            #region Private variables
        private bool DialogResult;

        private List<string> _removedUserName = new List<string>();
        /// <summary>
        /// _userName and _password keep the values from the last cmdOK_Click that passed Validate,
        /// whether or not the add then succeeded.
        /// </summary>
        private string _userName = string.Empty;
        private string _password;
     #endregion


     /// <summary>
     /// User defined constructor
     /// </summary>
     public ProfileManagerPage(SPUIManagement.SPUIPage.MovingPage listmovingPage)
     {
            // BtnClose_Click needs this host; a page built with the parameterless constructor
            // leaves _listmovingPage null.
            this._listmovingPage = listmovingPage;
            InitializeComponent();
        }

     public ProfileManagerPage() {
            InitializeComponent();
        }

      private SPUIManagement.SPUIPage.MovingPage _listmovingPage;

    private void BtnClose_Click(object sender, RoutedEventArgs e)
    {          
       
            // This is a Page hosted by the MovingPage given to the constructor, so closing means
            // hiding the host's DialogBorder.
            _listmovingPage.DialogBorder.Visibility = Visibility.Collapsed;
        }

    private void Button_Click(object sender, RoutedEventArgs e)
    {
                       
    }
        
        /// <summary>
        /// Remove the selected item from the profile
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void RemoveButton_Click(object sender, RoutedEventArgs e)
        {
            if (ProfileList.SelectedItems.Count > 0)
            {
                // The count is taken before Invalidate because Remove takes the selected items out
                // of ProfileList, which empties the selection. The count then picks the singular
                // message for one profile and the plural one for two or more.
                int count = ProfileList.SelectedItems.Count;
                Invalidate();               
                if (count == 1)
                {
                    this.txtUsersNames.Text = Properties.Resources.Profiles_HC_MSG_USER_IS_REMOVED;
                }
                else
                {
                    this.txtUsersNames.Text = Properties.Resources.Profiles_HC_MSG_USERS_ARE_REMOVED;
                }
                // Rebuilds the list from the store so it matches whatever Remove actually deleted.
                Load();
            }
            else
            {
                // With nothing selected, no store call is made and only a red prompt is shown.
                this.txtUsersNames.Foreground = Brushes.Red;
                this.txtUsersNames.Text = Properties.Resources.Profiles_HC_MSG_NO_USER;
            }
        }

        
        /// <summary>
        /// Close the dialog box
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void cmdClose_Click(object sender, RoutedEventArgs e)
        {
            NewUsr.Visibility = Visibility.Collapsed;
            AddProfileButton.IsEnabled = true;
            // Both status lines and all three inputs are cleared as well, so the next time the
            // panel opens it starts blank.
            txtUserNames.Text = "";
            txtUsersNames.Text = "";
            txtPassword.Clear();
            txtUserName.Clear();
            txtConfirmPassword.Clear();
        }


        private void ProfileManagerPage_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // GetProfiles runs before Items.Clear, so if it throws, the list keeps its
                // previous entries. Clearing first keeps a reload from duplicating names. The body
                // is the same as Load.
                string[] profiles = ProfileManagerBase.GetProfiles(false);
                ProfileList.Items.Clear();
                foreach (string profile in profiles)
                {
                    ProfileList.Items.Add(profile);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Profile_HC_EXCEPTION_CATEGORY, Properties.Resources.Profile_HC_EXCEPTION_SUBCATEGORY_FILL_USERS, ex.Message);
            }
        }

        /// <summary>
        /// Shown event
        /// </summary>
        /// <param name="e"></param>
        protected void OnShown(EventArgs e)
        {
            try
            {
                // Invalidate deletes whatever profiles are selected at that moment; with no
                // selection, Remove makes no store call and returns true.
                Invalidate();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Profile_HC_EXCEPTION_CATEGORY, Properties.Resources.Profile_HC_EXCEPTION_SUBCATEGORY_FORM_LOAD, ex.Message);
            }
        }

        /// <summary>
        /// Closed event
        /// </summary>
        /// <param name="e"></param>
        protected void OnClosed(EventArgs e)
        {
            try
            {
                // Empties only the list control; profiles in the store are not touched.
                ClearList();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Profile_HC_EXCEPTION_CATEGORY, Properties.Resources.Profile_HC_EXCEPTION_SUBCATEGORY_FORM_CLOSED, ex.Message);
            }
        }

        /// <summary>
        /// Ready to use profiles are listed
        /// </summary>
        private void Load()
        {
            try
            {
                // Called after each add or removal through the buttons, after a failed Remove, and
                // when processStatusUpdater_ProcessStart sees the Indexing_Title name, so the list
                // is re-read rather than patched.
                string[] profiles = ProfileManagerBase.GetProfiles(false);
                ProfileList.Items.Clear();
                foreach (string profile in profiles)
                {
                    ProfileList.Items.Add(profile);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Profile_HC_EXCEPTION_CATEGORY, Properties.Resources.Profile_HC_EXCEPTION_SUBCATEGORY_FILL_USERS, ex.Message);
            }
        }

        /// <summary>
        /// Remove the selected profiles from the store and the list control
        /// </summary>
        /// <returns>Returns the status</returns>
        private bool Remove()
        {
            // status starts true and turns false on the first failure, whether it comes from one
            // profile or from reading the selection.
            bool status = true;
            try
            {
                if (ProfileList.SelectedItems.Count > 0)
                {
                    // ToList copies the selection first, because removing items from ProfileList
                    // changes SelectedItems while the loop runs.
                    foreach (string userName in ProfileList.SelectedItems.Cast<string>().ToList())
                    {
                        // Each name has its own try, so one failure does not stop the rest. With A
                        // and B selected and RemoveProfile(B) throwing, A is deleted and leaves
                        // the list, B stays, and status becomes false.
                        try
                        {
                            // The store call comes first, so a name leaves the list only after
                            // RemoveProfile returned without throwing.
                            ProfileManagerBase.RemoveProfile(userName);
                            ProfileList.Items.Remove(userName);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Profile_HC_EXCEPTION_CATEGORY, Properties.Resources.Profile_HC_EXCEPTION_SUBCATEGORY_FORM_OK, ex.Message);
                            status = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Profile_HC_EXCEPTION_CATEGORY, Properties.Resources.Profile_HC_EXCEPTION_SUBCATEGORY_PROFILE_DEL, ex.Message);
                status = false;
            }
            finally
            {
                // After any failure the list is reloaded from the store, so it matches the store
                // even after a partial removal.
                if (!status)
                {
                    Load();
                }
            }
            return status;
        }

        /// <summary>
        /// Clear the list control
        /// </summary>
        private void ClearList()
        {
            try
            {
                ProfileList.Items.Clear();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Profile_HC_EXCEPTION_CATEGORY, Properties.Resources.Profile_HC_EXCEPTION_SUBCATEGORY_CLEAR_USERS, ex.Message);
            }
        }

        /// <summary>
        /// User define method to validate the inputs given for the new profile
        /// </summary>
        /// <returns></returns>
        private bool Validate()
        {
            // The checks run in order and stop at the first failure, writing a red message to
            // txtUserNames and moving focus to the offending input. Because of Trim, a name of
            // only spaces counts as empty.
            if (txtUserName.Text.Trim() == "")
            {
                txtUserNames.Foreground = Brushes.Red;
                txtUserNames.Text = Properties.Resources.Profile_LBL_USER_NAME;
                if (!txtUserName.Focus()) { txtUserName.Focus(); }
                return false;
            }
            // This fails only when both boxes are empty. One empty and one filled falls through to
            // the comparison below and fails there as a mismatch.
            if (txtPassword.Password == "" && txtConfirmPassword.Password == "")
            {
                txtUserNames.Foreground = Brushes.Red;
                txtUserNames.Text = Properties.Resources.Profile_LBL_PASSWORD;
                if (!txtPassword.Focus()) { txtPassword.Focus(); }
                return false;
            }
            // CompareOrdinal compares characters exactly, so "Secret" and "secret" count as
            // different.
            if (string.CompareOrdinal(txtPassword.Password, txtConfirmPassword.Password) != 0)
            {
                txtUserNames.Foreground = Brushes.Red;
                txtUserNames.Text = Properties.Resources.Profile_HC_VAL_MSG_CONFORM_PASSWORD;
                if (!txtPassword.Focus()) { txtPassword.Focus(); }
                return false;
            }
            return true;
        }

        /// <summary>
        /// OK button click event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cmdOK_Click(object sender, RoutedEventArgs e)
        {
            if (Validate())
            {
                _userName = txtUserName.Text;
                _password = txtPassword.Password;
                try
                {
                    // The existence check runs before AddProfile, so a taken name shows the exists
                    // message and leaves the inputs filled.
                    if (!ProfileManagerBase.IsProfileExists(_userName))
                    {
                        if (ProfileManagerBase.AddProfile(_userName, _password))
                        {
                            DialogResult = true;
                            if (DialogResult)
                            {
                                // On success the inputs are cleared and the list reloaded before
                                // the green message is built as prefix + "alice" + suffix. It
                                // reads _userName because txtUserName is already empty by then.
                                txtPassword.Clear();
                                txtUserName.Clear();
                                txtConfirmPassword.Clear();
                                Load();
                                this.txtUserNames.Foreground = Brushes.Green;
                                this.txtUserNames.Text = Properties.Resources.Profiles_HC_MSG_USER_PREFIX + _userName + Properties.Resources.Profiles_HC_MSG_USER_SUFFIX;
                            }
                        }
                        else
                        {
                            this.txtUserNames.Foreground = Brushes.Red;
                            this.txtUserNames.Text = Properties.Resources.Profile_HC_MSG_FAIL_ADD;
                        }
                    }
                    else
                    {
                        this.txtUserNames.Foreground = Brushes.Red;
                        this.txtUserNames.Text = Properties.Resources.Profiles_HC_MSG_USER_PREFIX + _userName + Properties.Resources.Profiles_HC_MSG_USER_EXISTS;
                    }
                }
                catch (Exception ex)
                {
                    // A throwing store call is only logged; no message appears in txtUserNames,
                    // and the inputs keep their text.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Profile_HC_EXCEPTION_CATEGORY, Properties.Resources.Profile_HC_EXCEPTION_SUBCATEGORY_LOAD, ex.Message);
                }
            }
        }

        /// <summary>
        /// Removes the selected profiles
        /// </summary>
        private void Invalidate()
        {
            // Returns nothing, so RemoveButton_Click and OnShown learn of a failure only through
            // the reloaded list.
            Remove();
        }

        /// <summary>
        /// Shows or hides the new profile panel
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AddButton_Click(object sender, RoutedEventArgs e)
        {
            // Opening the panel disables AddProfileButton, so it is cmdClose_Click that re-enables it.
            if (NewUsr.Visibility == Visibility.Visible)
            {
                NewUsr.Visibility = Visibility.Collapsed;
                // Hiding resets the button's tooltip and caption to the add-user resources.
                AddProfileButton.ToolTip = Properties.Resources.Profile_TT_ADD_USER;
                AddProfileButton.Content = Properties.Resources.Profile_BTN_ADD_USER;
            }
            else
            {
                NewUsr.Visibility = Visibility.Visible;
                AddProfileButton.IsEnabled = false;
            }

            // Both status lines are cleared on each toggle, so a message from an earlier add or
            // removal does not carry over.
            txtUserNames.Text = "";
            txtUsersNames.Text = "";
        }

        void processStatusUpdater_ProcessStart(object sender, ProcessStartEventArgs e)
        {
            // Reloads only when the starting process's name matches the Indexing_Title resource;
            // any other process is ignored.
            if (e.ProcessName == Properties.Resources.Indexing_Title)
            {
                Load();
            }
        }

        /// <summary>
        /// Close dialog box
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void CloseButton_Click(object sender, EventArgs e)
        {
        }
    }
}
