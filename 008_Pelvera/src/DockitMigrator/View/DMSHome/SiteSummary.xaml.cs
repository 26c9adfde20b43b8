/*
 * Builds a summary panel of statistic tiles for one SPEntityInfo and turns tile selections into
 * filter calls. The constructor formats counts from the passed details into StatsButtonContent
 * objects and assigns them as the Content of named buttons, then keeps the ILogActions it was
 * given. A click on a tile's grid and the Checked event both read the state of eight buttons in a
 * fixed order and pass it to ApplyFilter. Every call therefore reports the whole selection, not
 * just the tile that changed.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using Pelvera.Windows.Application.Logging;

namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Interaction logic for SiteSummary.xaml
    /// </summary>
    public partial class SiteSummary : UserControl
    {
        /// <summary>
        /// Set last in the constructor and used by both filter handlers to push the current
        /// selection.
        /// </summary>
        ILogActions logActions; 
        /// <summary>
        /// details must not be null, since every tile reads counts from it. Each count is formatted
        /// with the same StringResources.x00D0 format string.
        /// </summary>
        public SiteSummary(SPEntityInfo details,ILogActions actions)
        {
            InitializeComponent();

            StatsButtonContent exportButton = new StatsButtonContent();
            exportButton.Path = StringResources.x00D3;
            exportButton.PathFill = StringResources.x00D1;
            exportButton.PathStroke = StringResources.x00D2;
            exportButton.Header = StringResources.x00D5;
            // The composite format receives four arguments in order: the formatted Webs count, a
            // label, the formatted Lists count, and a label. With Webs 3 and Lists 12, the values
            // passed are 3 formatted, x00D6, 12 formatted, and x00D7.
            exportButton.Text = string.Format(StringResources.x00D8,
                details.Webs.ToString(StringResources.x00D0),StringResources.x00D6,
                details.Lists.ToString(StringResources.x00D0),StringResources.x00D7);
            // Both visibilities default to Visible, so each tile sets them explicitly to show
            // either the vector path or the image, never both.
            exportButton.ImageVisibility = Visibility.Collapsed;
            exportButton.PathVisibility = Visibility.Visible;
            btnSites.Content = exportButton;

            StatsButtonContent backupButton = new StatsButtonContent();
            backupButton.Path = StringResources.x00D9;
            backupButton.PathFill = StringResources.x00DB;
            backupButton.PathStroke = StringResources.x00DC;
            backupButton.Header = StringResources.x00DD;
            backupButton.Text = details.Columns.ToString(StringResources.x00D0);
            backupButton.ImageVisibility = Visibility.Collapsed;
            backupButton.PathVisibility = Visibility.Visible;
            btnColumns.Content = backupButton;

            StatsButtonContent rulesButton = new StatsButtonContent();
            rulesButton.Path = StringResources.x00DE;
            rulesButton.PathFill = StringResources.x00D1;
            rulesButton.PathStroke = StringResources.x00D2;
            rulesButton.Header = StringResources.x00E0;
            rulesButton.Text = details.Features.ToString(StringResources.x00D0);
            rulesButton.ImageVisibility = Visibility.Collapsed;
            rulesButton.PathVisibility = Visibility.Visible;
            btnFeatures.Content = rulesButton;

            StatsButtonContent ciphersButton = new StatsButtonContent();
            // This tile shows an image instead of a path, so it sets ImageSource and leaves Path,
            // PathFill and PathStroke null.
            ciphersButton.ImageSource = StringResources.x00E1;
            ciphersButton.ImageVisibility = Visibility.Visible;
            ciphersButton.PathVisibility = Visibility.Collapsed;
            ciphersButton.Header = StringResources.x00E2;
            ciphersButton.Text = details.ContentTypes.ToString(StringResources.x00D0);
            btnContenttype.Content = ciphersButton;

            StatsButtonContent usersButton = new StatsButtonContent();
            usersButton.Path = StringResources.x00E3;
            usersButton.PathFill = StringResources.x00D1;
            usersButton.PathStroke = StringResources.x00DC;
            usersButton.Header = StringResources.x00E4;
            // The six arguments alternate count and label: permission levels, users and groups,
            // each followed by its own label resource.
            usersButton.Text = string.Format(StringResources.x00E5,
                details.PermissionLevels.ToString(StringResources.x00D0),StringResources.x00E6,
                details.Users.ToString(StringResources.x00D0),StringResources.x00E7,
                details.Groups.ToString(StringResources.x00D0),StringResources.x00E8);
            usersButton.ImageVisibility = Visibility.Collapsed;
            usersButton.PathVisibility = Visibility.Visible;

            logActions = actions;
        }

        /// <summary>
        /// Clicking toggles a tile between selected, drawn Navy at thickness 2, and unselected,
        /// drawn DarkGray at thickness 1. Any brush other than Navy, including the initial one,
        /// counts as unselected, so the first click selects the tile.
        /// </summary>
        private void bdrButton_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Only Grid senders are handled. The Grid's direct parent must be a Border; otherwise
            // the cast yields null and the property access throws.
            if (sender is Grid)
            {
                // The test is reference equality against the shared Brushes.Navy instance, so only
                // that exact brush counts as selected. A Navy brush created elsewhere would read
                // as unselected.
                if (((sender as Grid).Parent as Border).BorderBrush != Brushes.Navy)
                {
                    ((sender as Grid).Parent as Border).BorderBrush = Brushes.Navy;
                    ((sender as Grid).Parent as Border).BorderThickness = new Thickness(2);
                }
                else
                {
                    ((sender as Grid).Parent as Border).BorderBrush = Brushes.DarkGray;
                    ((sender as Grid).Parent as Border).BorderThickness = new Thickness(1);
                }

                // The eight flags are read, with the same reference test, in the order Sites,
                // Lists, Features, Ohters, Libraries, SACLColumns, Columns, Contenttype, which is
                // the same order btnSites_Checked uses. The ninth argument is always false.
                logActions.ApplyFilter(btnSites.BorderBrush == Brushes.Navy,
                                      btnLists.BorderBrush == Brushes.Navy,
                                      btnFeatures.BorderBrush == Brushes.Navy,
                                      btnOhters.BorderBrush == Brushes.Navy,
                                      btnLibraries.BorderBrush == Brushes.Navy,
                                      btnSACLColumns.BorderBrush == Brushes.Navy,
                                      btnColumns.BorderBrush == Brushes.Navy,
                                      btnContenttype.BorderBrush == Brushes.Navy,
                                      false);
            }
        }

        private void bdrButton_MouseEnter(object sender, MouseEventArgs e)
        {
            // Sets the cursor on the whole control, not on the tile, so it relies on MouseLeave to
            // restore the arrow.
            this.Cursor = Cursors.Hand;
        }

        private void bdrButton_MouseLeave(object sender, MouseEventArgs e)
        {
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Rebuilds the filter from all eight buttons rather than from the sender alone. IsChecked
        /// is a nullable bool, so comparing it with true maps both unchecked and indeterminate to
        /// false.
        /// </summary>
        private void btnSites_Checked(object sender, RoutedEventArgs e)
        {
            logActions.ApplyFilter(btnSites.IsChecked == true,
                                   btnLists.IsChecked == true,
                                   btnFeatures.IsChecked == true,
                                   btnOhters.IsChecked == true,
                                   btnLibraries.IsChecked == true,
                                   btnSACLColumns.IsChecked == true,
                                   btnColumns.IsChecked == true,
                                   btnContenttype.IsChecked == true,
                                   false);
        }
    }

    /// <summary>
    /// A plain data holder used as button Content. It raises no change notifications, so its values
    /// are set before it is assigned, as the constructor does.
    /// </summary>
    public sealed class StatsButtonContent
    {
        /// <summary>
        /// Gets/Sets the text
        /// <value>The text</value>
        /// </summary>
        public string Text { get; set; }

        /// <summary>
        /// Gets/Sets the path of path.
        /// <value>The path</value>
        /// </summary>
        public string Path { get; set; }

        /// <summary>
        /// Gets/Sets the path fill color.
        /// <value>The path fill color</value>
        /// </summary>
        public string PathFill { get; set; }

        /// <summary>
        /// Gets/Sets the path stroke.
        /// <value>The stroke of the path</value>
        /// </summary>
        public string PathStroke { get; set; }

        /// <summary>
        /// Gets/Sets the header.
        /// <value>The header text</value>
        /// </summary>
        public string Header { get; set; }

        /// <summary>
        /// Gets/Sets the path visibility.
        /// <value>The path visibility</value>
        /// </summary>
        public Visibility PathVisibility { get; set; }

        /// <summary>
        /// Gets/Sets the image visibility.
        /// <value>The image visibility</value>
        /// </summary>
        public Visibility ImageVisibility { get; set; }

        /// <summary>
        /// Gets/Sets the image source.
        /// <value>The image source</value>
        /// </summary>
        public string ImageSource { get; set; }
    }
}
