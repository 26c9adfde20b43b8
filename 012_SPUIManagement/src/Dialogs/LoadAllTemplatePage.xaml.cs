/*
 * A WPF page whose code-behind only builds its XAML-defined controls in the constructor. Its
 * handler methods have the signatures WPF uses for text-changed, mouse-button, collection-view
 * filter and click events, for the search box, close text, template list and OK button.
 */
namespace SPUIManagement.Dialogs
{
    using FSUIManagement;
    using System.Windows.Controls;
    using System.Windows.Input;
    using System.Windows.Resources;
    using SPUIManagement.SPUIPage;

    public partial class LoadAllTemplatePage : Page
    {

        #region Constructor

        public LoadAllTemplatePage()
        {
            // Builds the named controls declared in the markup; no control can be used before this
            // runs.
            InitializeComponent();

        }
        #endregion

        #region TextBox Events

        private void txtsearch_TextChanged(object sender, TextChangedEventArgs e)
        {

        }

        private void txtClose_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {

        }


        private void lstTemplates_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {

        }
        #endregion
        private void CollectionViewSource_Filter(object sender, System.Windows.Data.FilterEventArgs e)
        {

        }

        #region button update lookup field

        private void btnOK_Click(object sender, System.Windows.RoutedEventArgs e)
        {

        }
        #endregion
    }
}
