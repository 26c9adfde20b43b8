/*
 * Event handlers for a grouped property list on a WPF page: they reorder entries inside a group,
 * add custom property entries and hand the chosen names to an export page. The handlers share the
 * page's items collection, the DetailsListView bound to it and the cached _redirect page. After
 * every change, ItemsSource is pointed back at items and the default collection view's grouping is
 * rebuilt on the Group property, so the list keeps showing items in groups. Reordering swaps Name
 * values between neighbouring entries rather than moving objects, so each entry keeps its Group.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Navigation;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.FSMetaX
{
    /// <summary>
    /// Interaction logic for FsMetaDataRequiredFileUI.xaml
    /// </summary>
    public partial class FsMetaDataRequiredFileUI : Page
    {
        #region/* Move Up Property in Listview*/
        /// <summary>
        /// Swaps the selected entry's Name with the entry above it, only when both share a Group,
        /// then moves the selection up with it. For example, with index 3 named "B" and index 2
        /// named "A" in the same group, index 2 becomes "B", index 3 becomes "A" and the selection
        /// moves to 2.
        /// </summary>
        private void MoveUpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // get selected index 
                int val = DetailsListView.SelectedIndex;
                // The first row has nothing above it, so index 0 does nothing. With no selection
                // the index is -1, the item lookup throws, and the catch below absorbs it.
                if (val != 0)
                {
                    //Get the Prvious value index
                    int iPrevious = DetailsListView.SelectedIndex - 1;
                    // Get the  value for Seleceted index and Privious index
                    object item = DetailsListView.Items[val];
                    object prevItem = DetailsListView.Items[iPrevious];
                    //Get the Group of Selected index and Privious index
                    if ((item as User).Group == (prevItem as User).Group)
                    {
                        // Get the Name of selected Index and Privious index
                        // Interchange selected index value and Privious index value
                        string Name = (item as User).Name;
                        string prevName = (prevItem as User).Name;
                        (item as User).Name = "";
                        (prevItem as User).Name = "";
                        (item as User).Name = prevName;
                        (prevItem as User).Name = Name;
                        //Bindingsource for ListVIew
                        DetailsListView.ItemsSource = items;
                        //ALign Items by using Group Wise on Item
                        CollectionView view = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                        // Existing descriptions are cleared before the new one is added, so
                        // repeated clicks don't stack nested Group groupings.
                        PropertyGroupDescription groupDescription = new PropertyGroupDescription("Group");
                        view.GroupDescriptions.Clear();
                        view.GroupDescriptions.Add(groupDescription);
                        //Clear the selected Item
                        DetailsListView.SelectedItems.Clear();
                        //Select Required Index
                        DetailsListView.SelectedIndex = iPrevious;

                    }
                }
            }
            catch (Exception Ex)
            {
                // Any failure leaves the list as it was, without logging or a message.
                return;
            }
        }
        #endregion

        #region/* Move Down Property in Listview*/
        // Move Down Property in Listview
        private void MoveDownButton_Click(object sender, RoutedEventArgs e)
        {
            // Mirror of the move-up handler, swapping Name with the next row and moving the
            // selection down.
            try
            {
                int index = DetailsListView.SelectedIndex;
                int newIndex = DetailsListView.SelectedIndex + 1;
                object item = DetailsListView.Items[index];
                // On the last row newIndex equals Items.Count, so this lookup throws and the catch
                // returns with nothing changed.
                object itemNew = DetailsListView.Items[newIndex];
                if ((item as User).Group == (itemNew as User).Group)
                {
                    string Name = (item as User).Name;
                    string newName = (itemNew as User).Name;
                    (item as User).Name = "";
                    (itemNew as User).Name = "";
                    (item as User).Name = newName;
                    (itemNew as User).Name = Name;
                    DetailsListView.ItemsSource = items;
                    CollectionView view = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                    PropertyGroupDescription groupDescription = new PropertyGroupDescription("Group");
                    view.GroupDescriptions.Clear();
                    view.GroupDescriptions.Add(groupDescription);
                    //Clear the selected Item
                    DetailsListView.SelectedItems.Clear();
                    //Select Required Index
                    DetailsListView.SelectedIndex = newIndex;


                }
            }
            catch (Exception Ex)
            {
                return;
            }
        }
        #endregion

        #region/* Added Customer Property in Listview*/
        //Add Custom Property
        private void AddCustomPropertyButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Check text_Box value Not empty
                if (string.IsNullOrWhiteSpace(CustomPropertyNameTextBox.Text))
                {
                    // Blank or whitespace-only names are rejected before any other check.
                    System.Windows.MessageBox.Show("Enter Valid Custom Property Name", "Information", MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    return;
                }
                // The export button's enabled state is set from the row count before this add and
                // before the duplicate check.
                if (DetailsListView.Items.Count == 0)
                {
                    SecondpageWindow.IsEnabled = false;
                }
                else
                {
                    SecondpageWindow.IsEnabled = true;
                }
                //Check Text_Box variable name already in Listview 
                if (items.FirstOrDefault(CheckCustomPropertyNameTextBoxVariable => CheckCustomPropertyNameTextBoxVariable.Name == CustomPropertyNameTextBox.Text) != null)
                {
                    //Showed Error when test_Box variable is alraday in ListView
                    System.Windows.MessageBox.Show("Field Name Already Exist", "Information", MessageBoxButton.OK, MessageBoxImage.Asterisk);

                }
                else
                {
                    //Added New Item in ListView
                    List<User> copyItems = new List<User>();
                    // The current entries are copied out, items is cleared, and they are re-added
                    // in the same order, so the contents are unchanged before the new entry is
                    // appended.
                    foreach (var c in items)
                    {
                        copyItems.Add(c);
                    }
                    items.Clear();
                    foreach (var c in copyItems)
                    {
                        items.Add(c);
                    }
                    // Addition of new Item
                    items.Add(new User
                    {
                        Group = "Custom Properties",
                        Name = CustomPropertyNameTextBox.Text
                    });
                    DetailsListView.ItemsSource = items;
                    //ALign Items by using Group Wise on Item
                    CollectionView view = (CollectionView)CollectionViewSource.GetDefaultView(DetailsListView.ItemsSource);
                    PropertyGroupDescription groupDescription = new PropertyGroupDescription("Group");
                    view.GroupDescriptions.Clear();
                    view.GroupDescriptions.Add(groupDescription);
                    // Clear the TextBox Variable
                    CustomPropertyNameTextBox.Clear();

                }
            }
            catch (Exception ex)
            {
                // Failures are written to the application error log with the message and stack
                // trace.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("FSMetaX_metadata_extractor", "Error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace);
            }
        }
        #endregion

        #region/* Export Options using click button*/
        // Click the button
        private void SecondpageWindow_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // DataContext must be a ProjectViewModel. Otherwise viewModel is null, the next
                // line throws, and the error is logged instead of navigating.
                var viewModel = this.DataContext as MVVMSample.ViewModel.ProjectViewModel;
                viewModel.UserList.Clear();
                foreach (var NameandGroupInfo in items)
                {
                    // Only the first occurrence of each name is added. For example, names A, B, A
                    // give a UserList of A, B in that order.
                    if (viewModel.UserList.Where(m => m == NameandGroupInfo.Name).FirstOrDefault() == null)
                    {
                        viewModel.UserList.Add(NameandGroupInfo.Name);
                    }
                    else
                    {
                        continue;
                    }

                }
                // The export page is created on the first click only, with this page passed in,
                // and the same instance is navigated to on later clicks.
                if (_redirect == null)
                {
                    _redirect = new FSMetaXMetaDataExport(this);
                }
                this.NavigationService.Navigate(_redirect);
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("FSMetaX_metadata_extractor", "Error: {0},stackTrace: {1}", ex.Message, ex.StackTrace);
            }
        }
        #endregion/* Export Options using click button*/

        #region/* Page Loaded */
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
        }
    }
    #endregion

}
