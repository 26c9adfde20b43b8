/*
 * Hosts a DocKIT renaming rules view in the page's frame and binds it to a RenamingRulesViewModel
 * kept on the main window's MainViewModel. The view model is created from the task settings on the
 * first load and reused afterwards. It is also published to the wizard's shared state as
 * RuleModel. Validate passes only while the error text block is collapsed.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// Interaction logic for RenamingRules.xaml
    /// </summary>
    public partial class RenamingRules : Page
    {
        /// <summary>
        /// Page_Loaded reads task settings from this field, so the page needs the constructor that
        /// sets it.
        /// </summary>
        FSUIManagement.NavigatePage.NavigationPages _navigationPage;
        public RenamingRules(FSUIManagement.NavigatePage.NavigationPages navigationPage)
        {
            _navigationPage = navigationPage;
            InitializeComponent();            
        }
        public RenamingRules()
        {
            InitializeComponent();
        }

        private void btnFileSettings_Click(object sender, RoutedEventArgs e)
        {

        }

        private void btnMetadataFile_Click(object sender, RoutedEventArgs e)
        {

        }

        private void lstbxColumnMapping_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        private void txtTruncateFile_TextChanged(object sender, TextChangedEventArgs e)
        {

        }

        private void txtTruncateFolder_TextChanged(object sender, TextChangedEventArgs e)
        {

        }

        private void txtbxFind_TextChanged(object sender, TextChangedEventArgs e)
        {

        }

        private void txtbxReplace_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {

        }

        private void txtbxFind_KeyDown(object sender, KeyEventArgs e)
        {

        }

        private void TextBox_PreviewTextInput_1(object sender, TextCompositionEventArgs e)
        {

        }

        private void TextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {

        }
        /// <summary>
        /// Checks if the input if valid or not 
        /// </summary>
        /// <returns>true: if valid else faulse</returns>
        public bool Validate()
        {
            if (RenamingErrTxtBlk.Visibility == Visibility.Collapsed)
                return true;
            else
                return false;
        }
        public void Save()
        {

        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                _navigationPage.CurrentSettingsPage = FSUIManagement.NavigatePage.SavePage.RenamingRulesPage;

                Pelvera.DocKIT.UX.ViewModel.MainViewModel mainVM = ((System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).Navigation.Content as DMSHome.Pages.Home).MainViewModel;
                // A new view is built on every load, but the view model it binds to is shared, so
                // rule edits persist across visits.
                Pelvera.DocKIT.UX.View.RenamingRulesView renamingRules = new Pelvera.DocKIT.UX.View.RenamingRulesView();
                renamingRules.DataContext = null;
                if (mainVM.RenamingRulesViewModel != null)
                {
                    renamingRules.DataContext = mainVM.RenamingRulesViewModel;
                }
                else
                {
                    // On the first visit, the view model is built from the task settings and
                    // stored on mainVM in the same assignment.
                    renamingRules.DataContext = mainVM.RenamingRulesViewModel = new Pelvera.DocKIT.UX.ViewModel.RenamingRulesViewModel(_navigationPage.TaskSettings, false);
                }
                MFrame.Content = renamingRules;
                DataContext = mainVM.RenamingRulesViewModel;
                // Makes the same rules object available through the shared NavigationPages.
                _navigationPage.RuleModel = mainVM.RenamingRulesViewModel;
            }
            catch (Exception ex)
            {
                // Any failure, including a main window or navigation content of another type, is
                // shown in a message box; if it happens before the frame is filled, the frame
                // keeps its previous content.
                MessageBox.Show(ex.Message);
            }
        }
    }
}
