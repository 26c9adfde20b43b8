/*
 * Code-behind whose only work is the constructor loading the markup-defined component tree through
 * InitializeComponent.
 */
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    public partial class FSBackAndFrontArrows 
    {
        #region Constructor
        public FSBackAndFrontArrows()
        {
            InitializeComponent();
        }
        #endregion Constructor      
    }
}
