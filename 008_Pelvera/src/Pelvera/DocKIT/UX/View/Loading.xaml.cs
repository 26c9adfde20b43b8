namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The busy indicator a screen shows while it reads its data.</summary>
    public partial class Loading : System.Windows.Controls.UserControl
    {
        public Loading()
        {
            InitializeComponent();
        }
    }
}
