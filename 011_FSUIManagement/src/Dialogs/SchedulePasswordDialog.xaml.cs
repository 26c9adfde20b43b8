/*
 * Asks for a schedule password twice and stores it when the two entries match and are not both
 * empty. OK copies the password into the settings passed to the constructor. It also copies it
 * into the schedule settings of either the list-task settings or the general task settings held by
 * the navigation object, chosen by whether its task type is "ALLLT". It marks the password as
 * changed there, then closes with a true result. Pressing Enter in either box stores the password
 * only in the passed settings, without closing.
 */
using System;
using System.Windows;
using System.Windows.Input;
using Pelvera.Dockit.AllList;
using FSUIManagement.NavigatePage;
using QuanoVex;
using System.Resources;


namespace FSUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for SchedulePasswordDialog.xaml
    /// </summary>
    public partial class SchedulePasswordDialog : Window
    {
      public  ScheduleTaskSettings _scheduleTaskSettings;
        ResourceManager m_resourceManger;
        private NavigationPages _navigationPages;
        private bool _isPasswordUpdated = false;

        public bool IsPasswordUpdated
        {
            get { return _isPasswordUpdated; }
            set { _isPasswordUpdated = value; }
        }


        public SchedulePasswordDialog()
        {
            InitializeComponent();
        }
        /// <summary>
        /// OK dereferences both arguments, so this constructor is needed before OK can succeed.
        /// </summary>
        public SchedulePasswordDialog(ScheduleTaskSettings scheduleTaskSettings, NavigationPages navigationPages)
        {
            this._scheduleTaskSettings = scheduleTaskSettings;
            _navigationPages = navigationPages;
            InitializeComponent();
        }

        /// <summary>
        /// Both boxes empty gives the empty-password message. Two equal entries pass. Anything
        /// else, for example "" and "x", gives the mismatch message. The error text is not cleared
        /// when validation passes.
        /// </summary>
        private bool ValidatePassword()
        {
            if (pwdbxPassword.Password == "" && pwdbxConfirmPassword.Password == "")
            {
                this.ErrorTxtBlk.Text = GraphicalListResource.Lang.PasswordValidation_Message;
                return false;
            }

            if (pwdbxPassword.Password == pwdbxConfirmPassword.Password)
               
            {
                return true;
            }

            this.ErrorTxtBlk.Text = GraphicalListResource.Lang.PasswordCompareValidation_Message;
            return false;
        }

        private void UpdateUIControls()
        {
            try
            {
                if (m_resourceManger != null)
                {
                     // This sets the window title from a string. Keys are
                     // "<window name>_<control name>".
                     this.Title = m_resourceManger.GetString(this.Name + "_Window");

                     // Unlike the month dialog, the buttons here are keyed by their Name rather
                     // than their current Content.
                     lblPassword.Text = m_resourceManger.GetString(this.Name + "_" + lblPassword.Name);
                     lblConfirmPassword.Text = m_resourceManger.GetString(this.Name + "_" + lblConfirmPassword.Name);
                     btnOk.Content = m_resourceManger.GetString(this.Name + "_" + btnOk.Name);
                     btnCancel.Content = m_resourceManger.GetString(this.Name + "_" + btnCancel.Name);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Rebuilds every label from the resource manager so the dialog follows a language switch.
        /// </summary>
        private void OnLanguageChange(object sender, EventArgs e)
        {
            UpdateUIControls();
        }

        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void btnOk_Click(object sender, RoutedEventArgs e)
        {
            if (ValidatePassword())
            {
                _scheduleTaskSettings.Password = this.pwdbxPassword.Password;
                // The else-if condition is the exact negation of this one, so exactly one branch
                // runs. Each branch casts to TaskBase and throws InvalidCastException if the held
                // object is not one.
                if (_navigationPages._taskType == "ALLLT")
                {
                    ((Pelvera.DMS.TaskBase)(_navigationPages.ListTaskSettings)).ScheduleSettings.HasPasswordChanged = true;
                    ((Pelvera.DMS.TaskBase)(_navigationPages.ListTaskSettings)).ScheduleSettings.Password = this.pwdbxPassword.Password;
                }
                else if (_navigationPages._taskType != "ALLLT")
                {
                    ((Pelvera.DMS.TaskBase)(_navigationPages.TaskSettings)).ScheduleSettings.HasPasswordChanged = true;
                    ((Pelvera.DMS.TaskBase)(_navigationPages.TaskSettings)).ScheduleSettings.Password = this.pwdbxPassword.Password;
                }

                this.DialogResult = true;
                this.Close();


            }
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            // Setting the result to false closes the dialog as cancelled, leaving all settings
            // untouched.
            this.DialogResult = false;
            this.Close();
        }

        /// <summary>
        /// Key.Enter and Key.Return are the same key value, so both boxes react alike. Neither
        /// marks the password as changed nor closes the dialog.
        /// </summary>
        private void pwdbxConfirmPassword_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
        {
            if (e.Key == Key.Enter)
            {
                if (ValidatePassword())
                {
                    this._scheduleTaskSettings.Password = this.pwdbxPassword.Password;
                }
            }
        }

        private void pwdbxPassword_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
        {
            if (e.Key == Key.Return)
            {
                if (ValidatePassword())
                {
                    this._scheduleTaskSettings.Password = this.pwdbxPassword.Password;
                }
            }
        }

    }
}
