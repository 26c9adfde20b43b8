/*
 * Code-behind for a WPF page that shows the status of work tied to a shared cancellation source;
 * it takes its bindings from the connection page on load and navigates back to that page on Cancel
 * or Ok.
 */
using System.Threading;
using System.Collections.Concurrent;
using System.Windows;
using System.Linq.Expressions;

namespace ListMetadataCollator.View
{
    /// <summary>
    /// Interaction logic for StatusPageView.xaml
    /// </summary>
    public partial class StatusPageView
    {
        internal SPConnectionPageView _spConnectionPage;
        internal CancellationTokenSource _cts;

        public StatusPageView(CancellationTokenSource cts, SPConnectionPageView spConnectionPage)
        {
            InitializeComponent();
            _spConnectionPage = spConnectionPage;
            _cts = cts;
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            // Disabling first means a second click before navigation finishes raises no further
            // Click.
            btnCancel.IsEnabled = false;
            // With no token source, cancelling is skipped but navigation back still happens.
            if (_cts != null)
            {
                _cts.Cancel();
            }
            this.NavigationService.Navigate(_spConnectionPage);
        }

        private void StatusPageLoaded(object sender, RoutedEventArgs e)
        {
            // The "as" cast yields null if the connection page's context isn't an SPConnection,
            // leaving this page bound to null.
            var spConnection = _spConnectionPage.DataContext as SPConnection;
            this.DataContext = spConnection;

            // Each load resets the page to its loading state.
            completedStatus.Visibility = Visibility.Hidden;
            statusGrid.Visibility = Visibility.Hidden;
            LoadingGrid.Visibility = Visibility.Visible;
        }

        private void btnOk_Click(object sender, RoutedEventArgs e)
        {
            this.NavigationService.Navigate(_spConnectionPage);
        }
    }
}
