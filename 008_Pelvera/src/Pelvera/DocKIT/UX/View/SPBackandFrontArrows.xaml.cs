using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Provides interaction logic for the SPBackandFrontArrows.xaml
    /// </summary>
    public partial class SPBackandFrontArrows : UserControl
    {
        /// <summary>
        /// Creates an instance of the back and front arrows part.
        /// </summary>
        public SPBackandFrontArrows()
        {
            // The constructor only builds the XAML-defined tree; this part has no handlers of its
            // own.
            InitializeComponent();
        }
    }
}
