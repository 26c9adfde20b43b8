/*
 * Fills a page's export list from the combo-box selection and handles two edits to the details
 * grid: adding a named custom property and moving an entry up. ExportListViewMatch reads the label
 * in SelectedComboBox and copies the strings from one matching list field into ExportListView,
 * replacing what was there. The two button handlers both work on the shared items collection and
 * rebind it to DetailsListView. After each change they group the view by the Group property, so
 * entries appear under headings. Any exception in a handler is caught and shown as a message box.
 */
using Microsoft.Win32;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;
using System.Windows.Threading;

namespace Pelvera.FSMetaX
{
    public partial class FSMetaXRequiredFileProperties : System.Windows.Controls.Page, System.Windows.Markup.IComponentConnector
    {
        /// <summary>
        /// Rebuilds ExportListView from the list field that matches the label in SelectedComboBox.
        /// It returns nothing; its only effect is on ExportListView's items, its IsEnabled flag and
        /// its selected index. Labels are compared as exact, case-sensitive strings. A label that
        /// matches no case, including a null SelectedComboBox, skips the switch and leaves the
        /// current items in place. Only the final SelectedIndex assignment still runs.
        /// </summary>
        public void ExportListViewMatch()
        {
            // Every case follows the same three steps: clear the view, stop if the source list is
            // empty, otherwise append each string in list order. Changing one case does not affect
            // the others, because each label maps to exactly one list field.
            switch (SelectedComboBox)
            {
                // The "All File Types" label reads from ExportListViewGeneral rather than from a
                // list for a single extension.
                case "All File Types":
                    // The view is cleared before the empty check. This way the entries from a
                    // previously chosen type never stay visible when the new type has nothing to
                    // show.
                    ExportListView.Items.Clear();
                    // An empty source list disables the view and leaves it empty. The break here
                    // leaves the switch, so the foreach below is skipped.
                    if (ExportListViewGeneral.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    // Strings are added one at a time in the source list's order. Duplicates in
                    // the source therefore appear as duplicate rows.
                    foreach (string s in ExportListViewGeneral)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                // From here on, each label is paired with the list field whose name ends in that
                // type's suffix. For example, "Document Files" reads ExportListViewdoc and
                // "Worksheet Files" reads ExportListViewxls.
                case "Document Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewdoc.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewdoc)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Worksheet Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewxls.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewxls)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Word Documents":
                    ExportListView.Items.Clear();
                    if (ExportListViewdocx.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewdocx)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Excel Spreadsheets":
                    ExportListView.Items.Clear();
                    if (ExportListViewxlsx.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewxlsx)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "PowerPoint Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewppt.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewppt)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "PowerPoint Presentations":
                    ExportListView.Items.Clear();
                    if (ExportListViewpptx.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewpptx)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Enhanced Metafile Images":
                    ExportListView.Items.Clear();
                    if (ExportListViewemf.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewemf)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Metafile Images":
                    ExportListView.Items.Clear();
                    if (ExportListViewwmf.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewwmf)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Icon Image File":
                    ExportListView.Items.Clear();
                    if (ExportListViewico.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewico)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Advanced Audio Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewwma.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewwma)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Windows Media Video File":
                    ExportListView.Items.Clear();
                    if (ExportListViewwmv.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewwmv)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "MP3 Audio File":
                    ExportListView.Items.Clear();
                    if (ExportListViewmp3.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewmp3)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                // Same pattern for "PDF Files": clear, disable on an empty ExportListViewpdf,
                // otherwise copy its strings.
                case "PDF Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewpdf.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewpdf)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "JPEG Images":
                    ExportListView.Items.Clear();
                    if (ExportListViewjpg.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewjpg)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "TIFF Images":
                    ExportListView.Items.Clear();
                    if (ExportListViewtif.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewtif)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "PNG Images":
                    ExportListView.Items.Clear();
                    if (ExportListViewpng.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewpng)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "GIF Images":
                    ExportListView.Items.Clear();
                    if (ExportListViewgif.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewgif)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "BMP Images":
                    ExportListView.Items.Clear();
                    if (ExportListViewbmp.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewbmp)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Exchange Email Files":
                    ExportListView.Items.Clear();
                    if (ExportListVieweml.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListVieweml)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Outlook Message Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewmsg.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewmsg)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Slide Show Presentations":
                    ExportListView.Items.Clear();
                    if (ExportListViewpps.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewpps)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Outlook Template Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewoft.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewoft)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Photoshop Image Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewpsd.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewpsd)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Illustrator Document Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewai.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewai)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "PowerPoint Template Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewpotx.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewpotx)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                // When ExportListViewdotx is empty, this case calls ComboboxContinue() and leaves
                // IsEnabled unchanged. Every other case sets ExportListView.IsEnabled to false
                // instead. The view is still empty here because it was cleared on the line above.
                case "Word Template files":
                    ExportListView.Items.Clear();
                    if (ExportListViewdotx.Count == 0)
                    {
                        ComboboxContinue();
                        break;
                    }
                    foreach (string s in ExportListViewdotx)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "PowerPoint Slide Show Presentations":
                    ExportListView.Items.Clear();
                    if (ExportListViewppsx.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewppsx)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Excel Template Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewxltx.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewxltx)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "PowerPoint 97-2003 Template Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewpot.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewpot)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Word 97-2003 Template Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewdot.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewdot)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Word Macro-Enabled Templates":
                    ExportListView.Items.Clear();
                    if (ExportListViewdotm.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewdotm)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Word Macro-Enabled Documents":
                    ExportListView.Items.Clear();
                    if (ExportListViewdocm.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewdocm)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Excel Macro-Enabled Worksheets":
                    ExportListView.Items.Clear();
                    if (ExportListViewxlsm.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewxlsm)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Excel Binary Workbooks":
                    ExportListView.Items.Clear();
                    if (ExportListViewxlsb.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewxlsb)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Excel Macro-Enabled Templates":
                    ExportListView.Items.Clear();
                    if (ExportListViewxltm.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewxltm)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Internet Shortcut Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewurl.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewurl)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "MIME Encapsulated HTML Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewmht.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewmht)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Zip Archive Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewzip.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewzip)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "XPS Document Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewxps.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewxps)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "OpenDocument Graphics Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewodg.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewodg)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "OpenDocument Text Documents":
                    ExportListView.Items.Clear();
                    if (ExportListViewodt.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewodt)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "OpenDocument Presentation Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewodp.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewodp)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "OpenDocument Spreadsheets":
                    ExportListView.Items.Clear();
                    if (ExportListViewods.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewods)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Open Office Template Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewott.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewott)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Visio Drawing Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewvsd.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewvsd)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                case "Visio Stencil Files":
                    ExportListView.Items.Clear();
                    if (ExportListViewvss.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewvss)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;

                // The "Folder" label reads ExportListViewfolder and follows the same empty-list
                // rule as the file-type cases.
                case "Folder":
                    ExportListView.Items.Clear();
                    if (ExportListViewfolder.Count == 0)
                    {
                        ExportListView.IsEnabled = false;
                        break;
                    }
                    foreach (string s in ExportListViewfolder)
                    {
                        ExportListView.Items.Add(s);
                    }
                    break;
            }
            // Runs after every path through the switch, including the empty and unmatched ones.
            // When the view was filled, its first entry (index 0) becomes the current selection.
            ExportListView.SelectedIndex = 0;
        }

        /// <summary>
        /// Appends a new entry to items, grouped under "Custom Property", with the name typed in
        /// CustomPropertyNameTextBox. It then rebinds DetailsListView with grouping by Group. A
        /// blank name shows a prompt and stops before any change. A name already used by any entry
        /// in items shows a message and adds nothing.
        /// </summary>
        private void AddCustomPropertyButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                // Only an exactly empty string is rejected. A name made only of spaces passes this
                // check and can be added.
                if (CustomPropertyNameTextBox.Text == "")
                {
                    System.Windows.MessageBox.Show("Please enter the property name you want to add");
                    return;
                }
                // SecondpageWindow is enabled only when DetailsListView already has rows. The
                // count is read before the new entry is added. For example, adding the first
                // property to an empty list leaves SecondpageWindow disabled on this click.
                if (DetailsListView.Items.Count != 0)
                {
                    SecondpageWindow.IsEnabled = true;
                }
                else
                {
                    SecondpageWindow.IsEnabled = false;
                }
                // The duplicate check compares Name with exact, case-sensitive equality across all
                // entries, whatever their Group. So "Author" and "author" are treated as different
                // names, and a custom name that matches a built-in entry is rejected.
                User user = items.FirstOrDefault((User CheckCustomPropertyNameTextBoxVariable) => CheckCustomPropertyNameTextBoxVariable.Name == CustomPropertyNameTextBox.Text);
                if (user != null)
                {
                    System.Windows.MessageBox.Show("Already the metadata name is present");
                }
                else
                {
                    // Copies items into a temporary list, clears items, and adds the copies back
                    // in the same order. Contents and order are unchanged when the new entry is
                    // appended below.
                    List<User> UsersList = new List<User>();
                    foreach (User item in items)
                    {
                        UsersList.Add(item);
                    }
                    items.Clear();
                    foreach (User item in UsersList)
                    {
                        items.Add(item);
                    }
                    // The new entry is appended last in items, with Group set to "Custom
                    // Property". Once grouping is applied it shows under that heading rather than
                    // next to its neighbours in items.
                    items.Add(new User
                    {
                        Group = "Custom Property",
                        Name = CustomPropertyNameTextBox.Text
                    });
                    // Rebinds the same items collection to DetailsListView. The default collection
                    // view is then fetched for that source so grouping can be applied to it.
                    DetailsListView.ItemsSource = items;
                    // GetDefaultView returns the view that WPF uses for this ItemsSource. The cast
                    // to CollectionView is needed to reach GroupDescriptions in this code.
                    var view = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                    var groupDescription = new PropertyGroupDescription("Group");
                    // Existing group descriptions are cleared before one is added. Repeated clicks
                    // therefore keep a single grouping level by Group instead of nesting duplicate
                    // levels.
                    view.GroupDescriptions.Clear();
                    view.GroupDescriptions.Add(groupDescription);
                    // The text box is cleared only after a successful add. After an empty or
                    // duplicate name, the typed text stays so it can be edited.
                    CustomPropertyNameTextBox.Clear();
                }
            }
            catch
            {
                // Any exception raised after the blank-name check ends up here. Examples include
                // one from the view cast or from changing items. The user sees this generic
                // message instead of the exception details.
                System.Windows.MessageBox.Show("The Property cannot be added.");
            }
        }

        /// <summary>
        /// Moves the selected entry up one place within its own group by swapping the Name values
        /// of the selected row and the row above it. The User objects stay where they are. Only
        /// Name changes, so every other property of the two entries stays at its original position.
        /// For example, if row 3 is "Title" and row 2 is "Subject", both in the same group,
        /// selecting row 3 leaves row 2 as "Title" and row 3 as "Subject".
        /// </summary>
        private void MoveUpButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                // Indexes refer to DetailsListView.Items, which follows the current view,
                // including grouping. They are not positions in the items collection.
                int selectedIndex = DetailsListView.SelectedIndex;
                // Row 0 has nothing above it, so the method does nothing there. When nothing is
                // selected SelectedIndex is -1. Then previousIndex is -2, the Items indexer
                // throws, and the catch shows the failure message.
                if (selectedIndex != 0)
                {
                    // The row directly above is always one index lower, because the swap only ever
                    // involves adjacent rows.
                    int previousIndex = DetailsListView.SelectedIndex - 1;
                    var moveto = DetailsListView.Items[selectedIndex];
                    var movedown = DetailsListView.Items[previousIndex];
                    // The swap happens only when both rows share the same Group. Names therefore
                    // never move across a group heading. Selecting the first row of a group does
                    // nothing. The casts throw if a row is not a User, which the catch turns into
                    // the failure message.
                    if (((User)moveto).Group == ((User)movedown).Group)
                    {
                        // Both names are read into locals before any assignment. Each row then
                        // receives the other's original name, not a value that has already been
                        // overwritten.
                        string down = ((User)moveto).Name;
                        string to = ((User)movedown).Name;
                        ((User)moveto).Name = "";
                        ((User)movedown).Name = "";
                        ((User)moveto).Name = to;
                        ((User)movedown).Name = down;
                        // Re-sets the same items source and rebuilds the single Group grouping,
                        // using the same steps as the add handler, so the list shows the swapped
                        // names under the same headings.
                        DetailsListView.ItemsSource = items;
                        var view = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                        var groupDescription = new PropertyGroupDescription("Group");
                        view.GroupDescriptions.Clear();
                        view.GroupDescriptions.Add(groupDescription);
                        // The selection is cleared after the move, so the moved row is no longer
                        // selected. Moving the same entry up again requires selecting it again.
                        DetailsListView.SelectedItems.Clear();
                    }
                }
            }
            catch
            {
                // Any exception in the move is reported with this one message. Examples are an
                // out-of-range index or a failed cast. Nothing else is shown to the user.
                System.Windows.MessageBox.Show("Moving the Metadata Failed");
            }
        }

    }
}
