using System.Windows.Controls;
using System.Windows.Data;

namespace Pelvera.Dockit.Planner.View
{
    /// <summary>
    /// The run's figures above the validation progress: task, source and target, lists, items,
    /// errors and size, read from the page's connection view model.
    /// </summary>
    public class SummaryView : UserControl
    {
        private static readonly string[] Fields = { "TaskName", "SourceSharePoint", "TargetSharePoint", "TotalListsCount", "TotalItemsCount", "TotalErrors", "SPTotalFileSize" };

        public SummaryView()
        {
            var panel = new StackPanel();
            foreach (string field in Fields)
            {
                var line = new StackPanel { Orientation = Orientation.Horizontal };
                line.Children.Add(new TextBlock { Text = field + ": " });
                var value = new TextBlock();
                value.SetBinding(TextBlock.TextProperty, new Binding(field));
                line.Children.Add(value);
                panel.Children.Add(line);
            }
            Content = panel;
        }
    }
}
