/*
 * Hosts a XAML-defined view whose constructor only builds the markup; the size-changed and
 * backward/forward click handlers wired from that markup take no action.
 */
using System.Windows;
using System.Windows.Controls;
namespace SPUIManagement.SPUIUserControl
{
    public partial class StagingUserControl : UserControl
    {
        public StagingUserControl()
        {
            InitializeComponent();
        }

        private void grdMain_SizeChanged(object sender, SizeChangedEventArgs e)
        {
        }

        private void btnBackward_Click(object sender, RoutedEventArgs e)
        {   
        }

        private void btnForward_Click(object sender, RoutedEventArgs e)
        {
         
        }
    }
}
