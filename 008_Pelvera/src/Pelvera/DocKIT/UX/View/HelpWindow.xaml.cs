namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The help window the main page opens; its Next button closes it.</summary>
    public partial class HelpWindow : System.Windows.Window
    {
        public HelpWindow()
        {
            InitializeComponent();
        }

        private void nextButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            Close();
        }
    }
}
