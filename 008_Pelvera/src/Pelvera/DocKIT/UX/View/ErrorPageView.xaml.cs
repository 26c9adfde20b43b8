using System;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Interaction logic for ErrorPageView.xaml</summary>
    public partial class ErrorPageView : System.Windows.Controls.UserControl
    {
        public ErrorPageView()
        {
            this.InitializeComponent();
        }

        /// <summary>Called when the license button is clicked.</summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs" /> instance containing the event data.</param>
        private void GetLicenseComponent(Object sender, System.Windows.RoutedEventArgs e)
        {
            // With no ErrorPageViewModel as the data context, the click does nothing.
            var errorPageViewModel = this.DataContext as Pelvera.DocKIT.UX.ViewModel.ErrorPageViewModel;
            if (errorPageViewModel != null)
                errorPageViewModel.GetLicenseComponent.Execute(string.Empty);
        }
    }
}
