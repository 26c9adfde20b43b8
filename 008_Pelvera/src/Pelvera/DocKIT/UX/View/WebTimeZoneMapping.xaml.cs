/*
 * Applies time zone details on request. It searches the main window's visual tree for a
 * `ToolsView`, lets that view's `ToolsViewModel` load time zone details, then shows or hides the
 * view's `spTimeZoneInfo` panel from the model's `TimeZoneVisibility`. Errors are logged under a
 * fresh Guid and not rethrown.
 */
using DockitMigrator;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for WebTimeZoneMapping.xaml
    /// </summary>
    public partial class WebTimeZoneMapping : UserControl
    {
        public WebTimeZoneMapping()
        {
            this.InitializeComponent();
        }

        private async void btnApplyAutomatically_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MainWindow mw = Application.Current.MainWindow as MainWindow;
                if (mw != null)
                {
                    // Returns quietly when no `ToolsView` is in the tree, e.g. when another page
                    // is showing.
                    ToolsView toolsView = FindDescendant<ToolsView>(mw);
                    if (toolsView == null)
                    {
                        return;
                    }

                    // The ToolsView shown in the main window supplies its view model.
                    ToolsViewModel toolsVM = toolsView.DataContext as ToolsViewModel;

                    await toolsVM.LoadTimeZoneDetails();

                    // Only `Collapsed` hides the panel; `Visible` or `Hidden` both make it
                    // `Visible`.
                    if (toolsVM.TimeZoneVisibility == Visibility.Collapsed)
                    {
                        toolsView.spTimeZoneInfo.Visibility = Visibility.Collapsed;
                    }
                    else
                    {
                        toolsView.spTimeZoneInfo.Visibility = Visibility.Visible;
                    }
                    toolsView = null;
                    toolsVM = null;
                }
            }
            catch (Exception ex)
            {
                // Each logged error gets a new Guid.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), nameof(WebTimeZoneMapping), nameof(btnApplyAutomatically_Click), ex.Message);

            }
        }

        /// <summary>
        /// Depth-first search that returns the first `T` found. Each child is tested before its own
        /// descendants, and the whole subtree of child 0 is searched before child 1. For example, a
        /// match under child 0's subtree wins over a direct child 1 that is also a `T`. Returns
        /// null when no descendant matches, including for a parent with no children.
        /// </summary>
        private static T FindDescendant<T>(DependencyObject parent) where T : DependencyObject
        {
            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(parent); i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(parent, i);
                T found = child as T ?? FindDescendant<T>(child);
                if (found != null)
                {
                    return found;
                }
            }
            return null;
        }
    }
}
