/*
 * Moves the selected User row in DetailsListView one place down within its group by swapping
 * names, and moves every ExportListView entry into the shared items collection as a User tagged
 * with the combobox group. Both paths bind DetailsListView to items, and moving down also rebuilds
 * its grouping.
 */
using System.Windows;
using System.Windows.Controls;
using MVVMSample;
using MVVMSample.ViewModel;
using System.Windows.Data;
using System.Windows.Forms;

namespace Pelvera.FSMetaX
{
    public partial class FSMetaXRequiredFileProperties : System.Windows.Controls.Page
    {
        /// <summary>
        /// Only the Name values of the selected row and the row below are swapped, not the objects,
        /// so each row keeps its Group. Nothing happens when the two rows are in different groups,
        /// which keeps a name from moving into another group.
        /// </summary>
        private void MoveDownButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // On the last row, or with nothing selected (index -1), GetItemAt gets an
                // out-of-range index and throws, so the catch shows the message and no names
                // change.
                int index = DetailsListView.SelectedIndex;
                int index1 = DetailsListView.SelectedIndex + 1;
                var item = DetailsListView.Items.GetItemAt(index1);
                var item1 = DetailsListView.Items.GetItemAt(index);
                if (((User)item).Group == ((User)item1).Group)
                {
                    string text1 = ((User)item).Name;
                    string text2 = ((User)item1).Name;
                    ((User)item).Name = "";
                    ((User)item1).Name = "";
                    ((User)item).Name = text2;
                    ((User)item1).Name = text1;
                    DetailsListView.ItemsSource = items;
                    CollectionView view = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                    PropertyGroupDescription groupDescription = new PropertyGroupDescription(StringTable.Extractorfile());
                    // Clearing and re-adding the group description makes the view regroup, so the
                    // swapped names show under the property name that StringTable.Extractorfile()
                    // returns.
                    view.GroupDescriptions.Clear();
                    view.GroupDescriptions.Add(groupDescription);
                }
            }
            catch
            {
                System.Windows.MessageBox.Show(StringTable.Extractorfilemd1());
            }
        }


        private void ExportListView_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            // The export list is disabled once it has no items and enabled again whenever a
            // selection change finds it non-empty.
            if (ExportListView.Items.Count == 0)
            {
                ExportListView.IsEnabled = false;
                return;
            }
            ExportListView.IsEnabled = true;
        }
        /// <summary>
        /// Count is read once because each pass removes index 0. With three items, the passes take
        /// the first item, then the new first, then the last, which empties the list and keeps its
        /// order in items.
        /// </summary>
        private void SelectAll_Click(object sender, RoutedEventArgs e)
        {
            int count = ExportListView.Items.Count;
            for (int i = 0; i < count; i++)
            {
                var group = combobox.SelectedValue.ToString();
                var propertyName = ExportListView.Items[0].ToString();
                items.Add(new User { Group = group, Name = propertyName });
                DetailsListView.ItemsSource = items;
                ExportListView.Items.RemoveAt(0);
                MoveRightSelectAll();

            }



        }
    }
}
