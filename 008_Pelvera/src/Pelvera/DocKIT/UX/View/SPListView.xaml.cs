using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// This View Class is about list settings of SharePoint Migration. 
    /// It contains the events of all the controls which are in corresponding XAML.
    /// </summary>
    public partial class SPListView : UserControl
    {
        /// <summary>
        /// Creates an instance on SP List part.
        /// </summary>
        public SPListView()
        {
            // The constructor only builds the XAML-defined tree; the list settings have no
            // code-behind handlers.
            InitializeComponent();
        }
    }
}
