namespace Pelvera.DocKIT.UX.View
{
    using Pelvera.DocKIT.Utilities;
    using System.Windows;
    using System.Windows.Controls;
    using Pelvera.DocKIT.Core;

    /// <summary>
    /// Interaction logic for SchedulePasswordWindowView.xaml
    /// </summary>
    public partial class SchedulePasswordWindowView : Window
    {
        #region Constructor
        /// <summary>
        /// Constructor for initializing this.
        /// </summary>
        public SchedulePasswordWindowView()
        {
            this.InitializeComponent();
        }
        #endregion

        #region Click event
        /// <summary>
        /// This will be handled when Cancel button is clicked.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event arguments</param>
        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// This will be handled when OK button is clicked.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event arguments</param>
        private void btnOk_Click(object sender, RoutedEventArgs e)
        {
            // The window stays open on a failed check so the user can correct the entries.
            if (this.Validate())
            {
                // The stored key is the trimmed text, so "abc " typed in both boxes is saved as
                // "abc". Cancel never writes the key, so any earlier value stays.
                Pelvera.DocKIT.Core.Settings.ProjectSettings.Password.Key = this.txtPassword.Password.Trim();
                this.Close();
            }
        }
        #endregion

        #region Method

        /// <summary>
        /// This is used to validate the password fields. If a field is empty or the passwords do not match, it shows an error message.
        /// </summary>
        /// <returns>bool Value</returns>
        protected bool Validate()
        {
            bool isValid = true;

            // Whitespace-only input counts as empty here. The checks run in order and stop at the
            // first failure, so only one message is shown per click.
            if (txtPassword.Password.Trim().Equals(string.Empty))
            {
                System.Windows.MessageBox.Show(MessageConstants.PASSWORD_ENTER_PASSWORD, Product.FullName, MessageBoxButton.OK, MessageBoxImage.Error);
                isValid = false;
            }
            else if (txtConfirmPassword.Password.Trim().Equals(string.Empty))
            {
                System.Windows.MessageBox.Show(MessageConstants.PASSWORD_ENTER_CONFIRM_PASSWORD, Product.FullName, MessageBoxButton.OK, MessageBoxImage.Error);
                isValid = false;
            }
            else if (txtPassword.Password != txtConfirmPassword.Password)
            {
                // The match test compares the untrimmed passwords, so " abc" and "abc" are
                // rejected as different even though both pass the emptiness checks.
                System.Windows.MessageBox.Show(MessageConstants.PASSWORD_DO_NOT_MATCH, Product.FullName, MessageBoxButton.OK, MessageBoxImage.Error);
                isValid = false;
            }

            return isValid;
        }
        #endregion
    }
}
