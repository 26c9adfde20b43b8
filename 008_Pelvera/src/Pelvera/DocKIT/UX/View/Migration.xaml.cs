namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The desktop migration area: the dashboard tab and the jobs tab.</summary>
    public partial class Migration : System.Windows.Controls.UserControl
    {
        public Migration()
        {
            InitializeComponent();
        }
    }
}
