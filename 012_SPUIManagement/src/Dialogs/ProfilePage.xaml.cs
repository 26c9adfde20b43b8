/*
 * Collects a user name and a confirmed password in a dialog window and creates the profile through
 * ProfileManagerBase when OK is pressed. cmdOK_Click runs Validate, checks that the name is free,
 * and calls AddProfile. Only success sets DialogResult to true, which closes a window opened with
 * ShowDialog, after which the caller can read UserName and Password. Every other outcome is
 * reported in a message box or the error log and leaves the window open.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Logging;
using Pelvera.DMS;
using System.Windows.Media.Effects;
using SPUIManagement.Properties;

namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for ProfilePage.xaml
    /// </summary>
    public partial class ProfilePage : Window
    {
        /// <summary>
        /// User defined construsor
        /// </summary>
        public ProfilePage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// UserName and Password are set from the inputs once Validate passes, before the existence
        /// check. They therefore hold the last submitted values even when the add then failed, and
        /// stay null until the first such attempt.
        /// </summary>
        public string UserName
        {
            get { return _userName; }
        }

        public string Password
        {
            get { return _password; }
        }

        #region Private variables

        private string _userName;
        private string _password;

        #endregion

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
                    if (!ProfileManagerBase.IsProfileExists(_userName))
                    {
                        if (ProfileManagerBase.AddProfile(_userName, _password))
                        {
                            // Setting DialogResult ends ShowDialog with true and closes the
                            // window; this is the only place that sets it.
                            this.DialogResult = true;
                        }
                        else
                        {
                            System.Windows.MessageBox.Show(Properties.Resources.Profile_HC_MSG_FAIL_ADD, Properties.Resources.Profile_HC_TITLE, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                        }
                    }
                    else
                    {
                        // A taken name shows a message built as prefix + "alice" + the exists
                        // suffix, and the window stays open for another try.
                        System.Windows.MessageBox.Show(Properties.Resources.Profiles_HC_MSG_USER_PREFIX + _userName + Properties.Resources.Profiles_HC_MSG_USER_EXISTS, Properties.Resources.Profile_HC_TITLE, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    }
                }
                catch (System.Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.Profile_HC_EXCEPTION_CATEGORY, Properties.Resources.Profile_HC_EXCEPTION_SUBCATEGORY_LOAD, ex.Message);
                }
            }
        }

        /// <summary>
        /// User define method to validate the inputs given in the password dialog
        /// </summary>
        /// <returns></returns>
        private bool Validate()
        {
            // Runs the same three checks in the same order as the profile manager page, but each
            // failure shows a message box before moving focus. A name of only spaces counts as
            // empty, and the password check fails only when both boxes are empty, leaving a single
            // empty box to fail below as a mismatch.
            if (txtUserName.Text.Trim() == "")
            {
                System.Windows.MessageBox.Show(Properties.Resources.Profile_HC_VAL_MSG_USER_NAME, Properties.Resources.Profile_HC_TITLE, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                if (!txtUserName.Focus()) { txtUserName.Focus(); }
                return false;
            }
            if (txtPassword.Password == "" && txtConfirmPassword.Password == "")
            {
                System.Windows.MessageBox.Show(Properties.Resources.Profile_HC_VAL_MSG_PASSWORD, Properties.Resources.Profile_HC_TITLE, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                if (!txtPassword.Focus()) { txtPassword.Focus(); }
                return false;
            }
            if (string.CompareOrdinal(txtPassword.Password, txtConfirmPassword.Password) != 0)
            {
                System.Windows.MessageBox.Show(Properties.Resources.Profile_HC_VAL_MSG_CONFORM_PASSWORD, Properties.Resources.Profile_HC_TITLE, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                if (!txtPassword.Focus()) { txtPassword.Focus(); }
                return false;
            }
            return true;
        }

        /// <summary>
        /// Close button click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // Both close buttons close without setting DialogResult, so ShowDialog returns false.
            this.Close();
        }

        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }
    }
}
