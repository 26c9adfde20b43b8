using System.Windows;

namespace SPUIManagement.Dialogs
{
    /// <summary>Asks for a password twice; OK closes the dialog only when both match.</summary>
    public partial class SetPasswordPage : Window
    {
        public SetPasswordPage()
        {
            InitializeComponent();
        }

        public string Password => pwdPassword.Password;

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            if (pwdPassword.Password != pwdConfirmPassword.Password)
            {
                ErrorTxtBlk.Visibility = Visibility.Visible;
                return;
            }
            DialogResult = true;
        }
    }
}
