/*
 * Window that makes its own MainViewModel and sets it as the data context. Once its grid loads, it
 * asks that view model to show the final stage view, then navigates the frame to a new validation
 * page.
 */
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Effects;
using Pelvera.Windows.Application.Logging;

namespace DockitMigrator.View.DMSHome
{
    public partial class FSValidationWindow : Window
    {
        /// <summary>
        /// Public field that holds the same instance bound as DataContext in the constructor and
        /// used again in Grid_Loaded.
        /// </summary>
        public MainViewModel _mainViewModel;

        public FSValidationWindow()
        {
            InitializeComponent();
            _mainViewModel = new MainViewModel();
            this.DataContext = _mainViewModel;
        }

        private void Grid_Loaded(object sender, RoutedEventArgs e)
        {
            _mainViewModel.DisplayFinalStageView(_mainViewModel);
            ValidationPage page1 = new ValidationPage();
            framecontrol.Navigate(page1);
        }

        private void Border_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
        }

        private void SplashNote_Click(object sender, RoutedEventArgs e)
        {
        }

    }
}
