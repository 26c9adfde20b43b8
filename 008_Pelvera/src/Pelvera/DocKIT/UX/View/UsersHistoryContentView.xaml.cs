/*
 * Code-behind for a WPF user control whose content is defined entirely in its XAML markup.
 */
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for UsersHistoryContentView.xaml
    /// </summary>
    public partial class UsersHistoryContentView : UserControl
    {
        public UsersHistoryContentView()
        {
            // Loads the XAML element tree; named elements stay null until this call runs.
            InitializeComponent();
        }
    }
}
