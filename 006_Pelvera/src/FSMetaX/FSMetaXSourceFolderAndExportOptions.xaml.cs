/*
 * Builds a list of source folders, each tagged with the current folder option text, in a
 * ProjectViewModel that is set as the page's DataContext and read back by casting in each handler.
 * Folders come from a folder dialog or from a path typed and confirmed with Enter. Both routes
 * reject duplicates and empty input, and the typed path must also exist on disk. The Remove and
 * Remove All buttons are enabled or disabled to match whether entries exist. Moving on requires at
 * least one folder, records the chosen radio option on the view model and navigates to a single
 * reused FsMetaDataRequiredFileUI page. Exceptions in handlers are written to ErrorLog rather than
 * shown.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using MVVMSample;
using MVVMSample.ViewModel;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Windows.Input;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.IO;
using System.Data.Odbc;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.FSMetaX
{
    public partial class FSMetaXSourceFolderAndExportOptions : System.Windows.Controls.Page
    {
        private string _property;
        public class users
        {
            public string FolderPath { get; set; }
            public string FolderOptions { get; set; }

            public users()
            {

            }

        }
        /// <summary>
        /// Option text attached to each folder added afterwards. It starts at
        /// StringTable.Extractorfilesel() and is replaced whenever the folder options combo box
        /// changes, so entries added earlier keep the text they got.
        /// </summary>
        public string selectedItem { get; set; } = StringTable.Extractorfilesel();

        /// <summary>
        /// Created on the first successful navigation with this page passed in, then reused, so
        /// later navigations go to the same instance.
        /// </summary>
        FsMetaDataRequiredFileUI _Redirect = null;
        List<users> items = new List<users>();

        private List<FSMetaXSourceFolderAndExportOptions> _folderOptionValue = new List<FSMetaXSourceFolderAndExportOptions>();

        /// <summary>
        /// The view model set here is the one every handler retrieves from DataContext. The remove
        /// buttons start disabled until an add path enables them.
        /// </summary>
        public FSMetaXSourceFolderAndExportOptions()
        {
            InitializeComponent();
            DataContext = new ProjectViewModel();
            cmdRemove.IsEnabled = false;
            cmdRemoveAll.IsEnabled = false;
        }

        public List<FSMetaXSourceFolderAndExportOptions> FolderOptionValue
        {
            get { return _folderOptionValue; }
            set { _folderOptionValue = value; }
        }
        public string Property
        {
            get
            {
                return _property;
            }

            // Assigning the current value returns early. A different value is stored with no
            // change notification raised.
            set
            {
                if (value == _property)
                {
                    return;
                }

                _property = value;

            }
        }

        /// <summary>
        /// The dialog result is ignored, so a path is only added when SelectedPath is not empty
        /// after trimming. Unlike EnterClicked, the duplicate test here compares exactly: it is
        /// case-sensitive, keeps a trailing backslash and does not check that the folder exists.
        /// </summary>
        private void browse_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var viewmodel = this.DataContext as MVVMSample.ViewModel.ProjectViewModel;
                viewmodel.ListViewPathComboBox.Clear();
                string inputpath = null;

                if (viewmodel != null)
                {
                    FolderBrowserDialog dialog = new FolderBrowserDialog();
                    dialog.ShowDialog();
                    inputpath = dialog.SelectedPath.Trim();
                    if (inputpath != "")
                    {
                        if (viewmodel.ItemsCollection.Count > 0)
                        {
                            if (viewmodel.ItemsCollection.Where(i => i.folderpath == inputpath).FirstOrDefault() != null)
                            {
                                System.Windows.MessageBox.Show(inputpath + StringTable.Extractorfilemd9(), StringTable.Extractorfilemd7(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk);
                            }
                            else
                            {
                                viewmodel.ItemsCollection.Add(new ProjectModel { folderpath = inputpath, FolderoptionsText = selectedItem });
                            }
                        }
                        else
                        {
                            viewmodel.ItemsCollection.Add(new ProjectModel { folderpath = inputpath, FolderoptionsText = selectedItem });
                        }
                        // The buttons are enabled from the list control's item count, so adding
                        // the first folder through the dialog enables them.
                        if (listviewpath.Items.Count != 0)
                        {
                            cmdRemove.IsEnabled = true;
                            cmdRemoveAll.IsEnabled = true;
                        }
                    }

                }
            }
            catch (Exception ex)
            {
                // Failures are logged under StringTable labels and the user sees no message.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.Extractorfile1(), StringTable.Extractorfilebrw(), ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Returns Directory.Exists directly. A null, empty or inaccessible path yields false.
        /// </summary>
        private bool IsValidFolder(string localPath)
        {
            // checks whether the directory exists or not.
            bool returnValue = false;
            if (System.IO.Directory.Exists(localPath))
            {
                returnValue = true;
            }
            else
            {
                returnValue = false;
            }
            return returnValue;
        }

        private void cmdRemoveAll_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var viewmodel = this.DataContext as ProjectViewModel;
                // Clears only after a Yes in the confirmation box. After Clear the count is zero,
                // so the else branch always runs and disables both buttons.
                if (System.Windows.Forms.MessageBox.Show(StringTable.Extractorfilemd8(), StringTable.Extractorfilemd7(), System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                {
                    viewmodel.ItemsCollection.Clear();
                    if (viewmodel.ItemsCollection.Count != 0)
                    {
                        cmdRemove.IsEnabled = true;
                        cmdRemoveAll.IsEnabled = true;
                    }
                    else
                    {
                        cmdRemove.IsEnabled = false;
                        cmdRemoveAll.IsEnabled = false;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.Extractorfile1(), StringTable.Extractorfile4223(), ex.Message, ex.StackTrace);
            }
        }

        private void cmdRemove_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The removal happens first so the button state below reflects the count after it.
                // With one entry left, removing it gives a count of 0 and both buttons become
                // disabled.
                RemoveSelectedDataGridRow();
                var ViewModel = this.DataContext as ProjectViewModel;
                if (ViewModel.ItemsCollection.Count != 0)
                {
                    cmdRemove.IsEnabled = true;
                    cmdRemoveAll.IsEnabled = true;
                }
                else
                {
                    cmdRemove.IsEnabled = false;
                    cmdRemoveAll.IsEnabled = false;
                }
                // Selecting the first row after a removal gives the next Remove click a row to act
                // on.
                listviewpath.SelectedIndex = 0;

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.Extractorfile1(), StringTable.Extractorfilemmrd(), ex.Message, ex.StackTrace);
            }
        }
        /// <summary>
        /// Removes by reference the ProjectModel currently selected in listviewpath.
        /// </summary>
        private void RemoveSelectedDataGridRow()
        {
            var record = listviewpath.SelectedItem as ProjectModel;
            var vm = this.DataContext as ProjectViewModel;
            vm.ItemsCollection.Remove(record);

        }

        private void FolderNameTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {

        }

        private void FirstpageWindow_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Navigation only proceeds when at least one folder is listed. Otherwise an
                // informational message is shown.
                if (listviewpath.Items.Count != 0)
                {
                    var viewmodel = this.DataContext as ProjectViewModel;

                    // The radio buttons are tested in the order FileOnly, FolderOnly, AllItems,
                    // and the first checked one sets the option string. If none is checked,
                    // _radioButtonOption keeps whatever value it already had.
                    if (FileOnly.IsChecked.Value)
                    {
                        viewmodel._radioButtonOption = StringTable.Extractorfile2();

                    }
                    else if (FolderOnly.IsChecked.Value)
                    {
                        viewmodel._radioButtonOption = StringTable.Extractorfiledr();
                    }
                    else if (AllItems.IsChecked.Value)
                    {
                        viewmodel._radioButtonOption = StringTable.Extractorfiledree();
                    }

                    // Lazy creation means the next page is built only once, on the first valid
                    // click.
                    if (_Redirect == null)
                    {
                        _Redirect = new FsMetaDataRequiredFileUI(this);
                    }
                    NavigationService.Navigate(_Redirect);
                }
                else
                {
                    System.Windows.MessageBox.Show(StringTable.Extractorfilemd10(), StringTable.Extractorfilemd7(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.Extractorfile1(), StringTable.Extractorfilemmd(), ex.Message, ex.StackTrace);
            }
        }

        private void bdr_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {

        }

        /// <summary>
        /// Adds the typed path on Enter. A trailing backslash is trimmed first (a drive root keeps
        /// one), so a path typed with and without it counts as the same entry.
        /// </summary>
        private void EnterClicked(object sender, System.Windows.Input.KeyEventArgs e)
        {
            try
            {
                // Only Return adds a path, but the selection reset at the end of this method runs
                // on every key press.
                if (e.Key == System.Windows.Input.Key.Return)
                {
                    var viewmodel = this.DataContext as ProjectViewModel;
                    string inputpath = null;


                    // For example, "C:\Data\" becomes "C:\Data", and "C:\" trims to "C:" and then
                    // gets its backslash back as "C:\".
                    inputpath = FolderNameTextBox.Text.TrimEnd('\\');
                    if (inputpath.EndsWith(":"))
                    {
                        inputpath += "\\";
                    }

                    if (viewmodel.ItemsCollection.Count > 0)
                    {

                        // The duplicate test ignores case, so "c:\data" matches an existing
                        // "C:\Data". It runs before the empty and existence checks.
                        if (viewmodel.ItemsCollection.Where(i => string.Equals(i.folderpath, inputpath, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() != null)
                        {
                            System.Windows.MessageBox.Show(StringTable.Extractorfilemd11(), StringTable.Extractorfilemd7(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk);
                            // A duplicate clears the text box, but an invalid path leaves the
                            // typed text in place so it can be corrected.
                            FolderNameTextBox.Text = null;
                        }
                        else if (inputpath == "")
                        {
                            System.Windows.MessageBox.Show(StringTable.Extractorfilemd12(), StringTable.Extractorfilemd7(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk);
                        }
                        else if (IsValidFolder(inputpath))
                        {

                            viewmodel.ItemsCollection.Add(new ProjectModel { folderpath = inputpath, FolderoptionsText = selectedItem });
                            FolderNameTextBox.Text = null;
                        }
                        else
                        {
                            System.Windows.MessageBox.Show(StringTable.Extractorfilemd5(), StringTable.Extractorfilemd7(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk);
                        }

                      
                    }
                    else if (inputpath == "")
                    {
                        System.Windows.MessageBox.Show(StringTable.Extractorfilemd12(), StringTable.Extractorfilemd7(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk);
                    }
                    else if (IsValidFolder(inputpath))
                    {
                        // When the list was empty, the first valid path also enables both remove
                        // buttons.
                        viewmodel.ItemsCollection.Add(new ProjectModel { folderpath = inputpath, FolderoptionsText = selectedItem });
                        FolderNameTextBox.Text = null;
                        cmdRemove.IsEnabled = true;
                        cmdRemoveAll.IsEnabled = true;
                    }
                    else
                    {
                        System.Windows.MessageBox.Show(StringTable.Extractorfilemd5(), StringTable.Extractorfilemd7(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk);

                    }


                }
                // Runs after any key, keeping the first row selected for the Remove button.
                listviewpath.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.Extractorfile1(), StringTable.Extractorfiledrm(), ex.Message, ex.StackTrace);
            }
        }

        private void FolderOptionsCombobox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                var combobox = sender as System.Windows.Controls.ComboBox;
                // Any exception, such as a null SelectedItem when the selection is cleared, is
                // caught and ignored, and selectedItem keeps its previous value because ToString
                // throws before the assignment.
                selectedItem = combobox.SelectedItem.ToString();

                ProjectModel Folderpath = (DataContext as ProjectViewModel).ListViewPathComboBox.Where(m => m.Comboboxvalue == selectedItem.ToString()).FirstOrDefault();
            }
            catch (Exception ex)
            {

            }


        }
    }

}
