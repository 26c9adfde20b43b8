/*
 * Lets the user pick file-system or SharePoint planning; each button builds the next connection
 * page and navigates to it through this page's NavigationService.
 */
using System.Windows;
using System.Windows.Controls;

namespace DockitMigrator.View.Planner {
    public partial class PlannerOption : Page {
        /// <summary>
        /// Kept only to pass on to the file-system connection page.
        /// </summary>
        private ToolsPage toolsPage;

        public PlannerOption(ToolsPage toolsPage) {
            InitializeComponent();
            this.toolsPage = toolsPage;
        }

        private void FileSystemButton_Click(object sender, RoutedEventArgs e) {
            FSConnect fsConnect = new FSConnect(toolsPage);
            NavigationService.Navigate(fsConnect);
        }

        private void SharePointButton_Click(object sender, RoutedEventArgs e) {
            // The SharePoint page starts with an empty list, and its flag and text are set before
            // navigating.
            FSSharePointConnection sharePointConnection = new FSSharePointConnection(new System.Collections.Generic.List<string>());
            sharePointConnection.PlanningForFS = false;
            sharePointConnection.gln.Text = Pelvera.Windows.Localization.Localize.Vycc2;
            NavigationService.Navigate(sharePointConnection);
        }
    }
}
