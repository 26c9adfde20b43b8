/*
 * Creates a new profile from a user name and a password entered twice, in a modal WPF window. The
 * OK handler first runs Validate, which shows a message box and moves focus to the field at fault
 * on each failure. After validation it copies the inputs into the fields behind the read-only
 * UserName and Password properties. It then asks ProfileManagerBase whether the name exists and,
 * if not, adds the profile; only a successful add sets the window result. Exceptions from the
 * profile calls are written to the error log rather than shown.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Globalization;
using Pelvera.Windows.Application.Logging;
using Pelvera.DMS;

namespace FSUIManagement.Dialogs
{
    public partial class ProfileDialog : Window
    {
        #region Fields
        /// <summary>
        /// Shadows Window.DialogResult; the success path sets base.DialogResult so ShowDialog
        /// callers see it.
        /// </summary>
        private bool DialogResult;
        /// <summary>
        /// Both are set in cmdOK_Click right after validation, before the existence check. They
        /// therefore hold the last entered values even when the name already exists or the add
        /// fails.
        /// </summary>
        private string _userName;
        private string _password;

        #endregion

        #region ProfileDialog Constructor

        public ProfileDialog()
        {
            InitializeComponent();
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets search username.
        /// </summary>

        public string UserName
        {
            get { return _userName; }
        }
        /// <summary>
        /// Gets search password.
        /// </summary>
        public string Password
        {
            get { return _password; }

        }
        #endregion

        #region Events
        //Event fired while clicking  on the cmdOK.
        private void cmdOK_Click(object sender, EventArgs e)
        {
            // When validation fails, neither field is updated and no profile call is made.
            if (Validate())
            {
                _userName = this.txtUserName.Text;
                _password = this.txtPassword.Text;

                try
                {
                    // The existence check comes first, so a taken name is reported to the user and
                    // AddProfile is never called for it.
                    if (!ProfileManagerBase.IsProfileExists(_userName))
                    {
                        // A false return from AddProfile is reported with EditProfileMsg; the
                        // dialog closes only on success.
                        if (ProfileManagerBase.AddProfile(_userName, _password))
                        {
                            base.DialogResult = true;
                        }
                        else
                        {
                            System.Windows.Forms.MessageBox.Show(Pelvera.Dockit.DockitResources.EditProfileMsg, Pelvera.Dockit.DockitResources.ErrorMsgBoxCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                        }
                    }
                    else
                    {
                        // The message is built as a prefix resource, the typed name and a suffix
                        // resource.
                        System.Windows.Forms.MessageBox.Show(Pelvera.Dockit.DockitResources.EditProfileMsg1 + _userName + Pelvera.Dockit.DockitResources.EditProfileMsg2, Pelvera.Dockit.DockitResources.ErrorMsgBoxCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    }
                }
                catch (Exception ex)
                {
                    // Only the exception message is logged; the user gets no message box and the
                    // dialog stays open.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.DockitResources.CommonLogCategoryName, Pelvera.Dockit.DockitResources.ProDlgAddErrLog, ex.Message);
                }
            }
        }
        /// <summary>
        /// Validate user credential for login.
        /// </summary>
        private bool Validate()
        {
            // Trim makes a name of spaces fail here, but the name stored later is the untrimmed
            // text, so " bob " is accepted with its spaces.
            if (this.txtUserName.Text.Trim() == "")
            {
                System.Windows.Forms.MessageBox.Show(Pelvera.Dockit.DockitResources.UsernameEmptyMsg, Pelvera.Dockit.DockitResources.ErrorMsgBoxCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                // Focus returns false when the box could not take focus, and in that case a second
                // attempt is made.
                if (!this.txtUserName.Focus())
                {
                    this.txtUserName.Focus();
                }
                return false;
            }

            // This fires only when both boxes are empty; with the password "" and the confirmation
            // "x" it falls through to the mismatch check below.
            if (txtPassword.Text == "" && this.txtConfirmPassword.Text == "")
            {
                System.Windows.Forms.MessageBox.Show(Pelvera.Dockit.DockitResources.PasswordEmptyMsg, Pelvera.Dockit.DockitResources.ErrorMsgBoxCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                if (!txtPassword.Focus())
                {
                    this.txtPassword.Focus();
                }
                return false;
            }

            // ignoreCase is false, so case matters: "Abc" and "abc" are rejected as different.
            if (String.Compare(txtPassword.Text, this.txtConfirmPassword.Text, false, CultureInfo.InvariantCulture) != 0)
            {
                System.Windows.Forms.MessageBox.Show(Pelvera.Dockit.DockitResources.ConfirmPwdMsg, Pelvera.Dockit.DockitResources.ErrorMsgBoxCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                if (!txtPassword.Focus())
                {
                    this.txtPassword.Focus();
                }
                return false;
            }
            return true;
        }
        //Event handler for close button.
        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            // Closes without setting a result, so ShowDialog returns false.
            this.Close();
        }

        #endregion
    }
}
