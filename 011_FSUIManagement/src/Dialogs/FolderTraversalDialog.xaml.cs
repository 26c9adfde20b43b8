/*
 * Shows radio options and turns the user's choice into two strings that callers read through
 * FolderTraversal and CreateRootFolder. OkButton_Click checks four options in a fixed order and
 * stores a fixed token for the first one that is checked, falling back to Do_not_Import otherwise.
 * It also stores True or False for the root-folder choice. Both values start as empty strings and
 * keep them until OkButton_Click runs or a caller sets them.
 */
using System;
using System.Windows.Forms;
using System.Runtime.Remoting.Messaging; 
using System.Windows;
using System.Windows.Controls;
using FSUIManagement.Dialogs;

namespace FSUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for FolderTraversalDialog.xaml
    /// </summary> 
    public partial class FolderTraversalDialog : System.Windows.Controls.Page
    {
        /// <summary>
        /// The members match the stored tokens by position, but the dialog stores strings, and
        /// nothing here converts between the two.
        /// </summary>
        public enum TraversalOption
        {
            AllItemsAndFolders,
            AllItems,
            AllFolders,
            TopLevelItems,
            DonotImport
        }

        private string _folderTraversal = string.Empty;
        private string _rootfolder = string.Empty;

        private void OkButton_Click(object sender, EventArgs e)
        {
            // IsChecked is a nullable bool, so comparing with true treats an indeterminate null as
            // unchecked.
            if (ImportFullStructureOption.IsChecked == true)
            {
                _folderTraversal = "All_Items_And_Folders";
            }
            else if (IgnoreStructureOption.IsChecked == true)
            {
                _folderTraversal = "All_Items";
            }
            else if (ImportSubFoldersOnlyOption.IsChecked == true)
            {
                _folderTraversal = "All_Folders";
            }
            else if (ImportTopLevelOnlyOption.IsChecked == true)
            {
                _folderTraversal = "Top_Level_Items";
            }
            else
            {
                // DoNotImportFolderContentOption is never read. This branch covers it and also the
                // case where no option is checked.
                _folderTraversal = "Do_not_Import";
            }

            if (YesToCreateOption.IsChecked == true)
            {
                _rootfolder = "True"; 
            }
            else
            {
                _rootfolder = "False";
            } 
        }

        public string FolderTraversal
        {
            get
            {
              return _folderTraversal;
           }
            set
            {
                _folderTraversal = value;
            }

        }
        public string CreateRootFolder
        {
            get
            {
                return _rootfolder;
            }
            set
            {
                _rootfolder = value;
            }                   
        }

        public FolderTraversalDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The five options, OkButton and topfolderPanel are switched together, so while they are
        /// disabled the stored values cannot be changed through OkButton_Click.
        /// </summary>
        private void EnableFolderTraversalOptions(Boolean enableOptions)
        {
            ImportFullStructureOption.IsEnabled = enableOptions;
            IgnoreStructureOption.IsEnabled = enableOptions;
            ImportSubFoldersOnlyOption.IsEnabled = enableOptions;
            ImportTopLevelOnlyOption.IsEnabled = enableOptions;
            DoNotImportFolderContentOption.IsEnabled = enableOptions;
            OkButton.IsEnabled = enableOptions;
            topfolderPanel.IsEnabled = enableOptions;
        }

        private void CloseButton_Click(object sender, EventArgs e)
        {

        }
    }
}
