/*
 * Code-behind for the renaming rules view. Its handlers only mark the template as touched by
 * setting the public _isTemplateUpdated flag, except the folder column mapping handler, which does
 * nothing; no handler here sets the flag back to false.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using DockitControls.Model;
using DockitControls.ViewModel;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application;

namespace DockitControls.Views
{
    /// <summary>
    /// Interaction logic for RenamingRules.xaml
    /// </summary>
    public partial class RenamingRulesView : UserControl
    {
        public bool _isTemplateUpdated = false;
        public RenamingRulesView()
        {
            InitializeComponent();
        }

        private void lstbxColumnMapping_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            _isTemplateUpdated = true;
        }

        private void lstbxFolderColumnMapping_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        private void btnMetadataFile_Click(object sender, RoutedEventArgs e)
        {
            _isTemplateUpdated = true;
        }

        private void btnFileSettings_Click(object sender, RoutedEventArgs e)
        {
            _isTemplateUpdated = true;
        }

        /// <summary>
        /// Any key that reaches this handler sets the flag, even one that leaves the text
        /// unchanged.
        /// </summary>
        private void txtbxFind_KeyDown(object sender, KeyEventArgs e)
        {
            _isTemplateUpdated = true;
        }
        private void txtbxFind_TextChanged(object sender, TextChangedEventArgs e)
        {
            _isTemplateUpdated = true;
        }

        /// <summary>
        /// PreviewTextInput runs before the typed text is applied, so the flag is set even if the
        /// input is later rejected.
        /// </summary>
        private void txtbxReplace_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            _isTemplateUpdated = true;
        }
    }
}
