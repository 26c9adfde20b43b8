using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The problems one validation check found, bound to the validation view model's report.</summary>
    public partial class JobValidationResults : UserControl
    {
        public JobValidationResults()
        {
            InitializeComponent();
        }
    }
}
