/*
 * A WPF page whose code-behind only loads its markup, plus SelectedUser, a class that holds one
 * settable Name.
 */
using System.Windows;
using System.Windows.Controls;
using QuanoVex;

namespace Pelvera.DocKIT.UX.View
{
    public partial class TaskScheduleView : Page
    {
        public TaskScheduleView()
        {
            InitializeComponent();
        }
    }

    public class SelectedUser
    {
        public string Name { get; set; }
    }
}
