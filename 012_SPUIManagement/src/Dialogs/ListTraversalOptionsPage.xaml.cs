/*
 * Lets the user pick how the folder structure is traversed, and whether that choice applies to all
 * items, for one source/target row of the moving page's export items. On load it reads the row's
 * traversal and apply-all values and checks the matching radio button. OK saves the selected
 * option and the apply-all flag through ExportItems.Update and collapses the host's DialogBorder.
 * Cancel only collapses it.
 */
using SPUIManagement.SPUIPage;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using static SPUIManagement.SPUIPage.ExportItemKeys;


namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for ListTraversalOptionsPage.xaml
    /// </summary>
    public partial class ListTraversalOptionsPage : Page
    {
        private string _folderTraversalOption = string.Empty;
        private string _siteTraversalOption = string.Empty;
        private string _traversalOptions = string.Empty;
        private bool _isFolderUrl = true;
        private bool _enableOptions = true;
        private bool _createRootFolder = true;
        private string _uniqueColumn = string.Empty;
        private string _existingOption = string.Empty;
        private bool _createUnavailableFolder = true;
        private bool _isLibrary = false;
        private bool _applyAll = false;
        private bool _replace = false;
        private string _siteCreationOption = "";
        private List<string> _listColumns = new List<string>();
        /// <summary>
        /// The new MovingPage given here is replaced by the constructor argument.
        /// </summary>
        private MovingPage _movingPage = new MovingPage();
        private string _sourceURL = "";
        private string _targetURL = "";

        /// <summary>
        /// The source and target URLs are the key passed to ExportItems.Find in Load and to Update
        /// in Save.
        /// </summary>
        public ListTraversalOptionsPage(MovingPage movingPage, string sourceURL, string targetURL)
        {
            _movingPage = movingPage;
            this.InitializeComponent();
            _sourceURL = sourceURL;
            _targetURL = targetURL;
        }

        public string TraversalOptions
        {
            get { return _traversalOptions; }
            set { _traversalOptions = value; }
        }

        public string FolderTraversalOption
        {
            get { return _folderTraversalOption; }
            set { _folderTraversalOption = value; }
        }


        public string SiteTraversalOption
        {
            get { return _siteTraversalOption; }
            set { _siteTraversalOption = value; }
        }

        public string SiteCreationOption
        {
            get { return _siteCreationOption; }
            set { _siteCreationOption = value; }
        }

        public string UniqueColumn
        {
            get { return _uniqueColumn; }
            set { _uniqueColumn = value; }
        }

        public string ExistingOption
        {
            get { return _existingOption; }
            set { _existingOption = value; }
        }

        public bool CreateRootFolder
        {
            get { return _createRootFolder; }
            set { _createRootFolder = value; }
        }

        public bool CreateUnavailableFolder
        {
            get { return _createUnavailableFolder; }
            set { _createUnavailableFolder = value; }
        }

        public bool ApplyAll
        {
            get { return _applyAll; }
            set { _applyAll = value; }
        }
        public bool Replace
        {
            get { return _replace; }
            set { _replace = value; }
        }

        public List<string> AvailableColumns
        {
            get { return _listColumns; }
            set { _listColumns = value; }
        }

        private void OkButton_Click(object sender, RoutedEventArgs e)
        {
            Save();
            _movingPage.DialogBorder.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Full structure is checked first as a default, so a stored value that matches no case
        /// leaves it selected. For example, an empty traversal value falls through the switch and
        /// Full structure stays checked.
        /// </summary>
        private void Load()
        {
            ImportFullStructureOption.IsChecked = true;
            DataRow drow = _movingPage.TaskSettings.ExportItems.Find(_sourceURL, _targetURL);
            _folderTraversalOption = drow[TraversalOptionsColumn].ToString();
            // The value goes through ToString and Boolean.Parse, which accepts "True" or "False"
            // in any case. A DBNull value becomes an empty string, and parsing that throws
            // FormatException.
            _applyAll = Boolean.Parse(drow[ApplyAllColumn].ToString());
            switch (_folderTraversalOption)
            {
                case FullStructure:
                    ImportFullStructureOption.IsChecked = true;
                    break;

                case IgnoreStructure:
                    IgnoreStructureOption.IsChecked = true;
                    break;

                case SubFoldersOnly:
                    ImportSubFoldersOnlyOption.IsChecked = true;
                    break;

                case TopLevelOnly:
                    ImportTopLevelOnlyOption.IsChecked = true;
                    break;
            }
            if (_applyAll)
                chkApplyAll.IsChecked = true;
            else
                chkApplyAll.IsChecked = false;
        }

        /// <summary>
        /// The else-if order sets priority when more than one option is checked. If none is
        /// checked, the option read by Load is kept.
        /// </summary>
        private void Save()
        {
            if (ImportFullStructureOption.IsChecked == true)
            {
                _folderTraversalOption = FullStructure;
            }

            else if (IgnoreStructureOption.IsChecked == true)
            {
                _folderTraversalOption = IgnoreStructure;
            }
            else if (ImportSubFoldersOnlyOption.IsChecked == true)
            {
                _folderTraversalOption = SubFoldersOnly;
            }
            else if (ImportTopLevelOnlyOption.IsChecked == true)
            {
                _folderTraversalOption = TopLevelOnly;
            }
            // Only _traversalOptions and _applyAll are passed to Update, so this copy is what gets
            // stored.
            _traversalOptions = _folderTraversalOption;
            if (chkApplyAll.IsChecked == true)
                _applyAll = true;
            else
                _applyAll = false;
            _movingPage.TaskSettings.ExportItems.Update(_sourceURL, _targetURL, _traversalOptions, _applyAll);
        }

        /// <summary>
        /// Closes without saving, so the row keeps its earlier values.
        /// </summary>
        private void CancelButton_Click(object sender, RoutedEventArgs e)
        {
            _movingPage.DialogBorder.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Load runs on each Loaded event, so the controls reflect the row's current values
        /// whenever the page is shown.
        /// </summary>
        private void ListTraversalOptionsPage_Loaded(object sender, RoutedEventArgs e)
        {
            Load();
        }
    }
}
