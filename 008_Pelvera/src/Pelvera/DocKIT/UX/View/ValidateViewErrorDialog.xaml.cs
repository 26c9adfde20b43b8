using System.Windows;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Shows the results of one validation check when the validation was opened from the menu.</summary>
    public partial class ValidateViewErrorDialog : Window
    {
        public ValidateViewErrorDialog(string title)
        {
            InitializeComponent();
            Title = title;
        }

        private void Close_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }
    }
}
