/*
 * Code-behind for a splitter strip: clicking its background flips the Collapsed toggle and runs
 * the main view model's collapse command on the current MainPage.
 */
namespace Pelvera.DocKIT.UX.View
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using DockitMigrator;

    /// <summary>
    /// Interaction logic for SPSplitter.xaml
    /// </summary>
    public partial class SPSplitter : UserControl
    {
        public SPSplitter()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Collapse / Expand Background Click
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event</param>
        private void ContentBorder_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // IsChecked is nullable. Only true is turned into false; both false and null become
            // true.
            if (this.Collapsed.IsChecked == true)
            {
                this.Collapsed.IsChecked = false;
            }
            else
            {
                this.Collapsed.IsChecked = true;
            }

            // Assumes the main window is a MainWindow whose navigation content is a MainPage;
            // nothing here catches a failed cast.
            MainPage MybtnContent = (Application.Current.MainWindow as MainWindow).MainNavigation.Content as MainPage;

            // The command runs with a null parameter and only when it reports it can execute. The
            // toggle above has already flipped either way.
            if (MybtnContent._mainViewModel.SPCollapseBtnCommand1.CanExecute(null))
            {
                MybtnContent._mainViewModel.SPCollapseBtnCommand1.Execute(null);
            }
        }
    }
}
