/*
 * Fills a color picker with a fixed palette of fifteen named colors and preselects the first one,
 * while the close and cancel buttons simply close the window.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

using FSUIManagement.Dialogs;
namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for NewCategoryPage.xaml
    /// </summary>
    public partial class NewCategoryPage : Window
    {
        public NewCategoryPage()
        {
            InitializeComponent();
            // Each entry pairs a System.Windows.Media.Colors value with its localized display text
            // from the resources. The order of these Add calls is the order shown in cbColor, so
            // index 0 is Black.
            this.cbColor.Items.Add(new ColorInfo(Colors.Black,Properties.Resources.Black));
            this.cbColor.Items.Add(new ColorInfo(Colors.Blue, Properties.Resources.Blue));
            this.cbColor.Items.Add(new ColorInfo(Colors.Cyan, Properties.Resources.Cyan));
            this.cbColor.Items.Add(new ColorInfo(Colors.Red, Properties.Resources.Red));
            this.cbColor.Items.Add(new ColorInfo(Colors.Fuchsia, Properties.Resources.Fuchsia));
            this.cbColor.Items.Add(new ColorInfo(Colors.Yellow, Properties.Resources.Yellow));
            this.cbColor.Items.Add(new ColorInfo(Colors.White, Properties.Resources.White));
            this.cbColor.Items.Add(new ColorInfo(Colors.Navy, Properties.Resources.Navy));
            this.cbColor.Items.Add(new ColorInfo(Colors.Teal, Properties.Resources.Teal));
            this.cbColor.Items.Add(new ColorInfo(Colors.Green, Properties.Resources.Green));
            this.cbColor.Items.Add(new ColorInfo(Colors.Maroon, Properties.Resources.Maroon));
            this.cbColor.Items.Add(new ColorInfo(Colors.Purple, Properties.Resources.Purple));
            this.cbColor.Items.Add(new ColorInfo(Colors.Olive, Properties.Resources.Olive));
            this.cbColor.Items.Add(new ColorInfo(Colors.Gray, Properties.Resources.Gray));
            this.cbColor.Items.Add(new ColorInfo(Colors.Orange, Properties.Resources.Orange));
            // Selecting index 0 right after filling the list means cbColor never starts with no
            // selection. Moving any Add above the Black line changes which color is the default.
            this.cbColor.SelectedIndex = 0;
        }

        /// <summary>
        /// Both this handler and CancelBtn_Click only close the window; neither reads cbColor.
        /// </summary>
        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void PART_TITLEBAR_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
        }

        private void CancelBtn_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }
    }
}
