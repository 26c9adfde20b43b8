namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The storage account settings panel; its text box is bound to the account details.</summary>
    public partial class AzureSettingsView : System.Windows.Controls.UserControl
    {
        public AzureSettingsView()
        {
            InitializeComponent();
        }
    }
}
