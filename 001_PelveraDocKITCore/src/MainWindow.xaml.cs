/*
 * Code-behind for a WPF window that hides itself as soon as it has loaded.
 */
using System.Windows;

using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core
{
    [System.Reflection.Obfuscation(Exclude = true)]
    public partial class CoreMainWindow : Window
    {
        public CoreMainWindow()
        {
            InitializeComponent();

            // loaded event
            this.Loaded += new RoutedEventHandler(MyLoaded);
        }

        private void MyLoaded(object sender, RoutedEventArgs e)
        {
            // The window is collapsed instead of closed, so the window object still exists while
            // nothing of it is shown.
            this.Visibility = Visibility.Collapsed;
        }
    }
}
