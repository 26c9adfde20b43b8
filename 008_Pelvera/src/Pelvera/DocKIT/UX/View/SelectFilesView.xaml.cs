/*
 * WPF page code-behind whose constructor builds the page's XAML-defined layout.
 */
using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    public partial class SelectFilesView : Page
    {
        public SelectFilesView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Fits the SelectionChanged handler signature; the empty body takes no action.
        /// </summary>
        private void SelectFileViewTabControl_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
           
        }
    }
}
