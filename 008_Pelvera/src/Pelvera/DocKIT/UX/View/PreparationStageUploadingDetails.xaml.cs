/*
 * Code-behind with no logic of its own; the constructor only builds the XAML-defined layout
 * through InitializeComponent.
 */
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for PreparationStageUpload.xaml
    /// </summary>
    public partial class PreparationStageUploadingDetails : UserControl
    {
        public PreparationStageUploadingDetails()
        {
            InitializeComponent();
        }
    }
}
