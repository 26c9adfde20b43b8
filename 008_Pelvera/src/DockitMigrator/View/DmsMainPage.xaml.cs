/*
 * Page code-behind that loads its XAML components; its load handler creates a WindowsFormsHost
 * held only in a local variable.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms.Integration;

namespace DockitMigrator.View
{
    /// <summary>
    /// Interaction logic for DMSMainPage.xaml
    /// </summary>
    public partial class DmsMainPage : Page
    {
        public DmsMainPage()
        {
            this.InitializeComponent();
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            var dmsHost = new WindowsFormsHost();
        }
    }
}
