/*
 * Fills the statistics tiles for one list or library from the counts in an SPListEntityInfo, and
 * passes toggle changes on to an ILogActions filter. The constructor builds one StatsButtonContent
 * per tile and assigns it as that toggle's Content; only Items, Columns, Views, ContentTypes and
 * Permission get content here. When any toggle's state changes, the checked states are read back
 * and sent to ApplyFilter as one full set.
 */
using Pelvera.Dockit;
using Pelvera.SharePoint.Remoting;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Interaction logic for ListSummary.xaml
    /// </summary>
    public partial class ListSummary : UserControl
    {
        /// <summary>
        /// Kept from the constructor so the StateChanged handler can reach it; nothing else here
        /// uses it.
        /// </summary>
        private ILogActions Actions;

        #region Constructor
        /// <summary>
        /// Constructor
        /// </summary>
        public ListSummary(SPListEntityInfo details,ILogActions actions)
        {
            // Must run before the assignments below, because the Items, Columns, Views,
            // ContentTypes and Permission controls are only set up by it.
            InitializeComponent();
            this.Actions = actions;
            StatsButtonContent ItemsContent = new StatsButtonContent();
            ItemsContent.ImageSource = AppResources.ListsLibrariesSummaryDetails6;
            ItemsContent.Header = AppResources.ItemsFolderHeader;
            ItemsContent.ImageVisibility = Visibility.Visible;
            // Each tile shows either an image or a path, so one of the two is always Visible and
            // the other Collapsed.
            ItemsContent.PathVisibility = Visibility.Collapsed;
            // Generic lists are described by folders, items and attachments; any other list type
            // is treated as a library and described by folders, files and file versions.
            if (details.ListType == AppResources.GenericList)
            {
                // ItemsFolders takes three count/label pairs in order; each count goes through
                // ValueFormat, so every tile formats its numbers the same way.
                ItemsContent.Text = string.Format(AppResources.ItemsFolders, details.Folders.ToString(AppResources.ValueFormat), AppResources.Folders, details.Items.ToString(AppResources.ValueFormat), AppResources.Items, details.Attachments.ToString(AppResources.ValueFormat), AppResources.Attachments);
            }
            else
            {
                ItemsContent.Text = string.Format(AppResources.ItemsFolders, details.Folders.ToString(AppResources.ValueFormat), AppResources.Folders, details.Files.ToString(AppResources.ValueFormat), AppResources.Document, details.FileVersions.ToString(AppResources.ValueFormat), AppResources.VersionsText);
            }
            Items.Content = ItemsContent;

            // The Columns tile draws a path with its own fill and stroke, not an image, which is
            // why its image is collapsed below.
            StatsButtonContent ColumnsContent = new StatsButtonContent();
            ColumnsContent.Path = AppResources.ImageFill;
            ColumnsContent.PathFill = AppResources.ImageFill1;
            ColumnsContent.PathStroke = AppResources.ImageStroke;
            ColumnsContent.Header = AppResources.ColumnsHeader;
            // This tile shows a single count, with no label, in the same ValueFormat.
            ColumnsContent.Text = details.Columns.ToString(AppResources.ValueFormat);
            ColumnsContent.ImageVisibility = Visibility.Collapsed;
            ColumnsContent.PathVisibility = Visibility.Visible;
            Columns.Content = ColumnsContent;

            StatsButtonContent ViewsContent = new StatsButtonContent();
            ViewsContent.ImageSource = AppResources.ListsLibrariesSummaryDetails12;
            ViewsContent.ImageVisibility = Visibility.Visible;
            ViewsContent.PathVisibility = Visibility.Collapsed;
            ViewsContent.Header = AppResources.ViewsHeader;
            ViewsContent.Text = details.Views.ToString(AppResources.ValueFormat);
            Views.Content = ViewsContent;

            // Set up the same way as the Views tile, using an image instead of a path.
            StatsButtonContent ContentTypesContent = new StatsButtonContent();
            ContentTypesContent.ImageSource = AppResources.ListsLibrariesSummaryDetails2;
            ContentTypesContent.ImageVisibility = Visibility.Visible;
            ContentTypesContent.PathVisibility = Visibility.Collapsed;
            ContentTypesContent.Header = AppResources.ContentTypesHeader;
            ContentTypesContent.Text = details.ContentTypes.ToString(AppResources.ValueFormat);
            ContentTypes.Content = ContentTypesContent;


            // Drawn with a path, like the Columns tile, using its own fill with the shared stroke.
            StatsButtonContent PermissionsContent = new StatsButtonContent();
            PermissionsContent.Path = AppResources.ImageFill2;
            PermissionsContent.PathFill = AppResources.ImageFill3;
            PermissionsContent.PathStroke = AppResources.ImageStroke;
            PermissionsContent.Header = AppResources.PermissionsHeader;
            // Reuses the three-pair ItemsFolders format from the Items tile, here for permission
            // levels, users and groups.
            PermissionsContent.Text = string.Format(AppResources.ItemsFolders, details.PermissionLevels.ToString(AppResources.ValueFormat), AppResources.RolesText, details.Users.ToString(AppResources.ValueFormat), AppResources.UsersText, details.Groups.ToString(AppResources.ValueFormat), AppResources.GroupsText);
            Permission.Content = PermissionsContent;
        }
        #endregion

        #region Private Events
        /// <summary>
        /// FilterButtonMouseEnter
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FilterButtonMouseEnter(object sender, MouseEventArgs e) { Cursor = Cursors.Hand; }

        /// <summary>
        /// FilterButtonMouseLeave
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FilterButtonMouseLeave(object sender, MouseEventArgs e) { Cursor = Cursors.Arrow; }

        /// <summary>
        /// On StateChanged of ListsLibrariesDataGrid
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ListsLibrariesDataGrid_StateChanged(object sender, RoutedEventArgs e)
        {
            // The whole filter is rebuilt from every toggle each time one changes, so the log
            // always reflects the full set of checked buttons. IsChecked is a nullable bool, and
            // comparing with true treats null as unchecked. The arguments are positional, so their
            // order must match ApplyFilter. The fifth argument is always false because no button
            // here sets it.
            Actions.ApplyFilter(Items.IsChecked == true, Permission.IsChecked == true, Features.IsChecked == true, Alerts.IsChecked == true, false, WorkFlows.IsChecked == true, Columns.IsChecked == true, ContentTypes.IsChecked == true, Views.IsChecked == true);
        }
        #endregion
    }
}
