/*
 * A page that wires events for the task menu tab: a double-click calls DisplayHistoryItems, and
 * the selection and key handlers have empty bodies.
 */
namespace DMSHome.Pages
{
    #region Using Directives


    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;

    using System.Windows.Input;

    using Microsoft.Win32;

    using Pelvera.DMS;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.UI;
    #endregion



    /// <summary>
    /// Interaction logic for NewProcess.xaml
    /// </summary>
    /// 
    public partial class NewProcess : Page
    {

        public NewProcess()
        {
            InitializeComponent();
        }

        #region Controller

        public void DisplayHistoryItems()
        {

        }
        #endregion

        #region Events



        private void TaskMenutab_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }






        //Mouse Click event for expand
        private void TaskMenutab_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {


            // Double-click is the only event here that reaches DisplayHistoryItems. Because the
            // method is public, code outside the page can also call it.
            DisplayHistoryItems();

        }









        private void TaskMenutab_KeyDown(object sender, KeyEventArgs e)
        {

        }

        #endregion







    }
}
