using System.Windows.Controls;
using System.Windows.Data;

namespace Pelvera.Dockit.Planner.View
{
    /// <summary>
    /// The findings of one report tab: a read-only grid of the connection view model's
    /// PreValidationResults.
    /// </summary>
    public class ValidationReportView : UserControl
    {
        public ValidationReportView()
        {
            var grid = new DataGrid { IsReadOnly = true, AutoGenerateColumns = true };
            grid.SetBinding(ItemsControl.ItemsSourceProperty, new Binding("PreValidationResults"));
            Content = grid;
        }
    }
}
