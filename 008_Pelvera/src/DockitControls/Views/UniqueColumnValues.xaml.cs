/*
 * Code-behind for the unique column values view. Each handler either marks the template as touched
 * by setting the public _isTemplateUpdated flag or accepts every item in a collection view filter;
 * none calls the view model.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Threading;
using DockitControls.Model;
using DockitControls.ViewModel;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application;

namespace DockitControls.Views
{
    /// <summary>
    /// Interaction logic for UniqueColumnValues.xaml
    /// </summary>
    public partial class UniquecolumnvaluesView : UserControl
    {
        /// <summary>
        /// Nothing in this class resets this to false, so once any handler sets it, it stays true
        /// for the life of the view.
        /// </summary>
        public bool _isTemplateUpdated = false;
        public UniquecolumnvaluesView()
        {
            InitializeComponent();
        }

        private void UserMappingListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        private void Bd_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            _isTemplateUpdated = true;
        }

        private void targetItemBDR_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            _isTemplateUpdated = true;
        }

        /// <summary>
        /// Both filters accept every item, so the views show their entire source collections.
        /// </summary>
        private void CollectionViewSource_Filter(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        private void CollectionViewSource_Filter_1(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        /// <summary>
        /// Pressing reset also counts as an update, so the flag reports any change, including a
        /// return to defaults.
        /// </summary>
        private void ResetButton_Click(object sender, RoutedEventArgs e)
        {
            _isTemplateUpdated = true;
        }

        private void Combotb_Click(object sender, RoutedEventArgs e)
        {
            _isTemplateUpdated = true;
        }
        private void SourceTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _isTemplateUpdated = true;
        }
    }
}
