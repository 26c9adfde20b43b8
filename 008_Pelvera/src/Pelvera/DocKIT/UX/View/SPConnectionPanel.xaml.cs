namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The new job panel: the job's details above, the connection to the site below.</summary>
    public partial class SPConnectionPanel : System.Windows.Controls.UserControl
    {
        public SPConnectionPanel()
        {
            InitializeComponent();
        }
    }
}
