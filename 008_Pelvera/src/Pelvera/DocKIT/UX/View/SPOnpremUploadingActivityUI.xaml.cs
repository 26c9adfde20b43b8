/*
 * Code-behind with only a constructor that builds the XAML-defined upload-activity view.
 */
namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for SPOnpremUploadingActivityUI.xaml
    /// </summary>
    public partial class SPOnpremUploadingActivityUI : System.Windows.Controls.UserControl
    {
        public SPOnpremUploadingActivityUI()
        {
            this.InitializeComponent();
        }
    }
}
