/*
 * Lets the user pick a CSV or XLSX lookup file and choose a sheet in it. It checks the file
 * through the task's Lookup settings and stores the file, sheet, and date and time formats in the
 * TaskSettings shared with the MovingPage. On Loaded, Load calls LoadBatchPanel to fill the file
 * box from saved settings; the text change reloads the sheet list, and Load then runs
 * ExtractMetadataFile once, which sets IsValid and enables the dependent controls. The
 * _isDuringBrowseButtonClickEvent flag stops sheet-selection changes from extracting while code
 * fills the box. Validate blocks a file that failed extraction, and Save writes the final choices.
 */
using System;
using System.Data;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Microsoft.VisualBasic;
using Pelvera.XPlica;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.UI;
using Pelvera.XPlica.Exporting.Model;
using SPUIManagement.Dialogs;
using FileInfoFetcher = Pelvera.DMS.FileInfoFetcher;
namespace SPUIManagement.Wizards.Views
{
    //-- Page for looking-up the metadata file
    public partial class LookupFilePage : Page
    {
        //-- Page-scope variables
        private readonly SPUIManagement.SPUIPage.MovingPage _movingPage;
        /// <summary>
        /// Holds the result of the most recent ExtractMetadataFile run; the view button follows it,
        /// and Validate reads that button.
        /// </summary>
        public bool IsValid;
        private readonly TaskSettings _taskSettings;
        private readonly FolderOptions _folderOptions;
        private readonly ProcessStatusUpdater processStatusUpdater = new ProcessStatusUpdater(false);
        private DataTable _externalTable;
        string _taskType;
        private bool m_ItemCheckedByCode = false;
        /// <summary>
        /// LoadBatchPanel sets this guard while it fills the file box; while it is true,
        /// sheet-selection changes and unchecking the batch box do nothing.
        /// </summary>
        private bool _isDuringBrowseButtonClickEvent;
        /// <summary>
        /// ExtractingMetadata sets this and it is copied into IsValid; it is false whenever the
        /// check throws.
        /// </summary>
        private bool _extractionCompleted = false;
        /// <summary>
        /// IsValidMetadataTable fills this row count by reference; it is shown in the status label
        /// and handed to the viewer.
        /// </summary>
        private long _totalRecordCount;

        //-- Constructor
        public LookupFilePage(SPUIManagement.SPUIPage.MovingPage movingPage)
        {
            // Every settings read and write on this page goes through this shared TaskSettings, so
            // movingPage must not be null.
            this._taskSettings = movingPage.TaskSettings;
            this._folderOptions = _taskSettings.FolderOptions;
            this._movingPage = movingPage;
            InitializeComponent();
        }

        //-- Parameterless constructor
        public LookupFilePage()
        {
            // Leaves _taskSettings and _movingPage unset, so Load, Save and the handlers that read
            // settings need the other constructor.
            InitializeComponent();
        }

        //-- Property for indentifying the task type
        public string TaskType
        {
            // Only stores the value; the decisions on this page read _taskSettings.TaskType
            // instead.
            get
            {
                return _taskType;
            }
            set
            {
                _taskType = value;
            }
        }

        //-- When an item from the metadata file is selected
        private void txtFileName_TextChanged(object sender, TextChangedEventArgs e)
        {
            // The sheet controls are disabled on every change and enabled again only for a .csv or
            // .xlsx name.
            lblSheetName.IsEnabled = false;
            cboSheetName.IsEnabled = false;
            HiddenSheetButton.IsEnabled = false;
            // An empty or blank name stops here and leaves the current sheet list bound.
            if (txtFileName.Text.Trim() == "")
                return;
            else
            {
                // The extension test ignores case, so "DATA.XLSX" and "data.csv" both load sheets;
                // any other extension clears the list.
                if (txtFileName.Text.ToLower().EndsWith(".csv", StringComparison.InvariantCultureIgnoreCase) | txtFileName.Text.ToLower().EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
                {
                    lblSheetName.IsEnabled = true;
                    cboSheetName.IsEnabled = true;
                    HiddenSheetButton.IsEnabled = true;
                    this.Cursor = Cursors.Wait;
                    LoadSheets();
                    this.Cursor = Cursors.Arrow;
                    // LoadSheets leaves ItemsSource null on failure, so the combo stays disabled
                    // when no sheet names came back.
                    cboSheetName.IsEnabled = (cboSheetName.Items.Count > 0);
                    // Selecting index 0 raises SelectionChanged, which runs the extraction unless
                    // the guard flag is set.
                    if (cboSheetName.IsEnabled)
                        cboSheetName.SelectedIndex = 0;
                }
                else
                {
                    lblSheetName.IsEnabled = false;
                    cboSheetName.IsEnabled = false;
                    HiddenSheetButton.IsEnabled = false;
                    // ItemsSource is dropped before Items.Clear because Items cannot be changed
                    // while a source is bound.
                    cboSheetName.ItemsSource = null;
                    cboSheetName.Items.Clear();
                }
            }
        }

        //-- When the sheet name item is changed
        private void cboSheetName_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Skips when the list was just unbound or while LoadBatchPanel fills the page;
            // otherwise a new sheet choice re-runs the extraction.
            if (cboSheetName.ItemsSource != null & !_isDuringBrowseButtonClickEvent)
            {
                try
                {
                    cmdClear.IsEnabled = true;
                    StatusLabel.Text = "";
                    ExtractMetadataFile();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType(), "cboSheetName_SelectionChanged", ex.Message);
                }
            }
        }

        //-- When the Date format is changed
        private void cboDateFormat_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Index 0 means no specific format and is stored as an empty string; Load and Save
            // follow the same convention.
            if (cboDateFormat.SelectedIndex == 0)
            {
                _taskSettings.Lookup.DateFormat = "";
                return;
            }
            _taskSettings.Lookup.DateFormat = cboDateFormat.SelectedItem.ToString();
        }

        //-- When Time format is changed
        private void cboTimeFormat_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Follows the same rule as the date format: index 0 stores an empty string.
            if (cboTimeFormat.SelectedIndex == 0)
            {
                _taskSettings.Lookup.TimeFormat = "";
                return;
            }
            _taskSettings.Lookup.TimeFormat = cboTimeFormat.SelectedItem.ToString();

        }

        //-- When the Browse button is clicked
        private void cmdBrowse_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Microsoft.Win32.OpenFileDialog dlg = new Microsoft.Win32.OpenFileDialog();
                dlg.Filter = "Supported files|*.csv;*.xlsx|Comma-delimited files (*.csv)|*.csv|Excel files (*.xlsx)|*.xlsx";

                string filePath = string.Empty;
                // ShowDialog returns a nullable bool; on cancel it is false, filePath stays empty,
                // and nothing changes.
                if (dlg.ShowDialog().Value)
                    filePath = dlg.FileName;

                if (!string.IsNullOrEmpty(filePath))
                {
                    // Resets the process working directory to the common app-data path, since the
                    // file dialog can leave it at the chosen folder.
                    System.Environment.CurrentDirectory = TaskManagerBase.CommonAppDataPath;
                    // Setting the text raises TextChanged, which loads the sheets and, through the
                    // sheet selection, runs the extraction.
                    txtFileName.Text = dlg.FileName;
                    cmdClear.IsEnabled = true;
                    StatusLabel.Text = "";
                    // Ticks the batch checkbox when the chosen file is the batch file, ignoring
                    // case; setting IsChecked from code does not raise its Click handler.
                    InvalidateBatchFileAsMetadata();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType(), "cmdLookup_Click", ex.Message);
                ClearLookupFileView();
            }
            finally
            {
                _isDuringBrowseButtonClickEvent = false;
            }
        }

        //-- When the view extracted metadata button is clicked
        private void cmdViewExtractedMetadata_Click(object sender, RoutedEventArgs e)
        {
            // The viewer is shown inside the MovingPage's right pane, with its dialog border made
            // visible, not as a separate window.
            var viewer = new DataFileViewerPage();
            _movingPage.DialogBorder.Visibility = Visibility.Visible;
            _movingPage.grdBatchViewRightPane.Content = viewer;
            DataFileViewerPage viewDialog = new DataFileViewerPage();
            // Stores the file name lowercased, matching the lowercased path that
            // ExtractingMetadata checks.
            _taskSettings.Lookup.FileName = txtFileName.Text.ToLower();
            _taskSettings.Lookup.SheetName = cboSheetName.Text.ToString();
            // Passes the count from the last extraction, so the viewer matches the status label.
            viewer.RowCount = _totalRecordCount;
        }

        //-- Clear function
        private void cmdClear_Click(object sender, RoutedEventArgs e)
        {
            ClearLookupFileView();
        }

        //-- Use the batch file as metadata checkbox
        private void UseBatchFileAsMetadataCheckBox_Click(object sender, RoutedEventArgs e)
        {
            // The checkbox acts only for import tasks; InvalidateBatchPanel hides it for other
            // task types.
            if (_taskSettings.TaskType == Utilities.Name.ImportTask)
            {
                if (UseBatchFileAsMetadataCheckBox.IsChecked == true)
                {
                        // Copying the batch file name raises TextChanged, which reloads the sheet
                        // list.
                        txtFileName.Text = _taskSettings.BatchOptions.BatchFileName;

                        // Extracts only when the guard is clear and the page is already loaded;
                        // during loading, the extraction in Load covers it.
                        if (!(_isDuringBrowseButtonClickEvent | !this.IsLoaded))
                        {
                            try
                            {
                                cmdClear.IsEnabled = true;
                                StatusLabel.Text = "";
                                ExtractMetadataFile();
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType(), "cmdBatchFormatExtractMetadata_Click", ex.Message);
                            }
                        }
                }
                else if (!(_isDuringBrowseButtonClickEvent))
                {
                    // Unchecking empties the lookup, unless the guard flag is set.
                    ClearLookupFileView();
                }
                InvalidateBatchPanel();
            }
        }

        //-- Load function
        public void Load()
        {
            try
            {
                DuplicationGroupBox.Visibility = Visibility.Visible;
                // Fills the file box first, so the sheet list exists before the saved sheet is
                // restored below.
                LoadBatchPanel();

                // Restores the saved sheet only when one was saved and the file yielded sheets.
                if (_taskSettings.Lookup.MetadataSheet != "" & cboSheetName.Items.Count > 0)
                {
                    if (cboSheetName.Items.IndexOf(_taskSettings.Lookup.MetadataSheet) > 0)
                        cboSheetName.Text = _taskSettings.Lookup.MetadataSheet;
                    else
                        cboSheetName.SelectedIndex = 0;
                }
                // With no sheet text, falls back to the batch sheet name.
                if (string.IsNullOrEmpty(cboSheetName.Text))
                {
                    cboSheetName.Text = _taskSettings.BatchOptions.BatchSheetName;
                }

                // An empty saved format selects the first, no-format entry.
                if (_taskSettings.Lookup.DateFormat == "")
                {
                    cboDateFormat.SelectedIndex = 0;
                }
                else
                {
                    cboDateFormat.Text = _taskSettings.Lookup.DateFormat;
                }

                if (_taskSettings.Lookup.TimeFormat == "")
                {
                    cboTimeFormat.SelectedIndex = 0;
                }
                else
                {
                    cboTimeFormat.Text = _taskSettings.Lookup.TimeFormat;
                }

                // A non-empty box is checked at once, so reopening the page shows the record
                // count; an empty box resets everything.
                if (txtFileName.Text.Trim() != string.Empty)
                    ExtractMetadataFile();
                else if (txtFileName.Text.Trim() == string.Empty)
                    ClearLookupFileView();

                MetadataOptions MetadataOption = _taskSettings.Lookup.MetadataOption;
                if (MetadataOption != MetadataOptions.FromExternalFile)
                    SetAllSelected(false);

                if (_taskSettings.Lookup.MetadataFile != string.Empty)
                    DuplicationGroupBox.Visibility = Visibility.Visible;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType(), "Load", ex.Message);
            }
            finally
            {
                EndBatchPanelLoad();
            }
        }

        //-- Validate function
        public bool Validate()
        {
            // Returns false only when a name is entered, Clear is enabled and the view button is
            // disabled, meaning the last extraction failed; an empty name always passes.
            if (string.IsNullOrEmpty(this.txtFileName.Text.Trim()) == false)
            {
                if (this.cmdClear.IsEnabled)
                {
                    if (this.cmdViewExtractedMetadata.IsEnabled == false)
                    {
                        System.Windows.MessageBox.Show(this.txtFileName.Text, "The lookup file is invalid");
                        return false;
                    }
                }
            }

            return true;
        }

        //-- Save function
        public void Save()
        {
            try
            {
                _taskSettings.Lookup.MetadataFile = txtFileName.Text;
                // Keeps the sheet only when all three sheet controls are enabled, which
                // TextChanged allows only for .csv or .xlsx names that yielded sheets; otherwise
                // it saves an empty sheet.
                if (lblSheetName.IsEnabled == true & cboSheetName.IsEnabled == true & HiddenSheetButton.IsEnabled == true)
                    _taskSettings.Lookup.MetadataSheet = cboSheetName.Text;
                else
                    _taskSettings.Lookup.MetadataSheet = "";

                if (cboDateFormat.SelectedIndex == 0)
                {
                    _taskSettings.Lookup.DateFormat = "";
                }
                else
                {
                    _taskSettings.Lookup.DateFormat = cboDateFormat.Text;
                }

                if (cboTimeFormat.SelectedIndex == 0)
                {
                    _taskSettings.Lookup.TimeFormat = "";
                }
                else
                {
                    _taskSettings.Lookup.TimeFormat = cboTimeFormat.Text;
                }

                // These three settings are written on every save, whether or not a lookup file was
                // chosen.
                _taskSettings.Lookup.MetadataUserIDQueryType = Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.Paste;
                _taskSettings.Lookup.MetadataOption = MetadataOptions.FromExternalFile;
                _taskSettings.Metadata.OverrideSharePointColumns = true;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType(), "Save", ex.Message);
            }
        }

        //-- Load the sheets
        private void LoadSheets()
        {
            cboSheetName.ItemsSource = null;
            try
            {
                System.Collections.Generic.List<string> sheetNames = FileInfoFetcher.GetSheetNames(txtFileName.Text);
                cboSheetName.ItemsSource = sheetNames;
            }
            catch (Exception ex)
            {
                // Shows the file path as the message and the error as the caption, and leaves the
                // combo unbound.
                System.Windows.MessageBox.Show(txtFileName.Text, ex.Message);
                return;
            }
        }

        //-- Set all selected
        private void SetAllSelected(bool Selected)
        {
        }

        //-- Extract the metadata
        private void ExtractingMetadata()
        {
            _extractionCompleted = false;
            try
            {
                // IsValidMetadataTable returns whether the file and sheet form a valid table and
                // writes the row count by reference; with no sheet selected, SelectedItem is null
                // and the call throws into the catch below.
                _extractionCompleted = _taskSettings.Lookup.IsValidMetadataTable(txtFileName.Text.ToLower(), cboSheetName.SelectedItem.ToString(), ref _totalRecordCount);
            }
            catch (Exception ex)
            {
                _extractionCompleted = false;
                // Shows the error in an information box titled with the page title, and the
                // extraction counts as failed.
                System.Windows.MessageBox.Show(ex.Message, this.Title.ToString(), MessageBoxButton.OK, MessageBoxImage.Information);
            }
        }

        //-- Extract the metadata from the file
        private void ExtractMetadataFile()
        {
            // IsValid is cleared first, so a failed check leaves it false.
            IsValid = false;
            this.Cursor = Cursors.Wait;
            ExtractingMetadata();
            IsValid = _extractionCompleted;

            // Viewing results and picking date and time formats are possible only after a
            // successful check; Clear stays enabled either way.
            cmdViewExtractedMetadata.IsEnabled = IsValid;
            cmdClear.IsEnabled = true;
            DateAndTimeFormatLabel.IsEnabled = IsValid;
            cboDateFormat.IsEnabled = IsValid;
            cboTimeFormat.IsEnabled = IsValid;
            if (IsValid)
            {
                // Writes the file and sheet to settings only when valid; a failure leaves the
                // earlier saved values alone. For example, a count of 250 shows "250 records
                // found".
                _taskSettings.Lookup.MetadataFile = txtFileName.Text;
                _taskSettings.Lookup.MetadataSheet = cboSheetName.SelectedItem.ToString();
                StatusLabel.Text = _totalRecordCount + " records found";
                DuplicationGroupBox.IsEnabled = true;
                DuplicationGroupBox.Visibility = Visibility.Visible;
            }
            else
            {
                StatusLabel.Text = "";
                DuplicationGroupBox.IsEnabled = false;
            }
            
            this.Cursor = Cursors.Arrow;
        }

        //-- Invalidate the batch panel
        private void InvalidateBatchPanel()
        {
            // Shows the checkbox for import tasks and collapses it for every other task type.
            if (_taskSettings.TaskType == Utilities.Name.ImportTask)
            {
                UseBatchFileAsMetadataCheckBox.Visibility = Visibility.Visible;
            }

            if (_taskSettings.TaskType != Utilities.Name.ImportTask)
                UseBatchFileAsMetadataCheckBox.Visibility = Visibility.Collapsed;
        }

        //-- Load the batch panel
        private void LoadBatchPanel()
        {
            try
            {
                // Set before the text is filled, so the TextChanged chain loads sheets without
                // extracting through SelectionChanged; Load extracts once afterwards.
                _isDuringBrowseButtonClickEvent = true;
                // A new import task, with no name yet and no saved lookup file, defaults to its
                // batch file; every other case loads the saved lookup file.
                if (string.IsNullOrEmpty(_taskSettings.TaskName) && _taskSettings.TaskType == Utilities.Name.ImportTask)
                {
                    if (string.IsNullOrEmpty(_taskSettings.Lookup.MetadataFile))
                    {
                        txtFileName.Text = _taskSettings.BatchOptions.BatchFileName;
                    }
                    else
                    {
                        txtFileName.Text = _taskSettings.Lookup.MetadataFile;
                    }
                }
                else
                {
                    txtFileName.Text = _taskSettings.Lookup.MetadataFile;
                }

                // Syncs the batch checkbox with the filled name, then sets its visibility.
                InvalidateBatchFileAsMetadata();
                InvalidateBatchPanel();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType(), "LoadBatchPanel", ex.Message);
            }
            finally
            {
                // Cleared even on failure, so later user selections extract again.
                _isDuringBrowseButtonClickEvent = false;
            }
        }

        //-- What to do when the loading has ended
        private void EndBatchPanelLoad()
        {
        }

        //-- Invalidate the batch file as metadata
        private void InvalidateBatchFileAsMetadata()
        {
            // Checked exactly when the box holds the batch file name, ignoring case; two empty
            // strings also match.
            this.UseBatchFileAsMetadataCheckBox.IsChecked = string.Equals(_taskSettings.BatchOptions.BatchFileName, txtFileName.Text, StringComparison.InvariantCultureIgnoreCase);
        }

        //-- Clear the lookup file view
        private void ClearLookupFileView()
        {
            // Clearing the text raises TextChanged, which disables the sheet controls and returns
            // early.
            txtFileName.Text = "";
            cmdViewExtractedMetadata.IsEnabled = false;
            cmdClear.IsEnabled = false;
            // Unbinding the list also makes the selection-changed handler skip extraction.
            cboSheetName.ItemsSource = null;
            DateAndTimeFormatLabel.IsEnabled = false;
            cboDateFormat.IsEnabled = false;
            cboTimeFormat.IsEnabled = false;
            StatusLabel.Text = "";
            // Set from code, so the checkbox Click handler does not run again.
            UseBatchFileAsMetadataCheckBox.IsChecked = false;
            HiddenSheetButton.IsEnabled = false;
            DuplicationGroupBox.IsEnabled = false;
            // Copies the cleared file and sheet back into the Lookup settings so they match the
            // empty view.
            _taskSettings.Lookup.MetadataFile = txtFileName.Text;
            _taskSettings.Lookup.MetadataSheet = cboSheetName.Text;

            // Resets the formats to empty, the no-format value.
            _taskSettings.Lookup.DateFormat = string.Empty;
            _taskSettings.Lookup.TimeFormat = string.Empty;
        }

        //-- Launch the sample file
        private void LaunchSampleFileButton_Click(object sender, RoutedEventArgs e)
        {
            LaunchSampleFileMenuStrip.Visibility = Visibility.Visible;
        }

        //-- Hidden sheet button click evenet
        private void HiddenSheetButton_Click(object sender, RoutedEventArgs e)
        {
            string sheetName = string.Empty;
            // InputBox returns an empty string on cancel, so the check below ends the handler.
            sheetName = Interaction.InputBox("Please enter hidden sheet name", "Hidden Sheet Name", "");

            if (!string.IsNullOrEmpty(sheetName))
            {
                try
                {
                    // A name already in the list is ignored and not re-selected.
                    if (!cboSheetName.Items.Contains(sheetName))
                    {             
                        // With a sheet list bound, the name goes into that list.
                        if (cboSheetName.ItemsSource != null)
                        {
                            ((System.Collections.Generic.List<string>)cboSheetName.ItemsSource).Add(sheetName);
                            // The bound List<string> raises no change notifications, so the view
                            // is refreshed by hand.
                            cboSheetName.Items.Refresh();
                        }
                        else
                        {
                            // Items can be added directly only while no ItemsSource is bound.
                            cboSheetName.Items.Add(sheetName);
                        }
                        int index = cboSheetName.Items.IndexOf(sheetName);
                        // Selects the new name, then checks the file against that sheet.
                        cboSheetName.SelectedIndex = index;
                        ExtractMetadataFile();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType(), "HiddenSheetButton_Click", ex.Message);
                }
            }
        }

        //-- Launch the CSV menu item
        private void LaunchCSVMenuItem_Click(object sender, RoutedEventArgs e)
        {
            Stream myResourceStream = null;
            try
            {
            }
            finally
            {
                if (myResourceStream != null)
                {
                    myResourceStream.Close();
                    myResourceStream.Dispose();
                    myResourceStream = null;
                }
            }
        }

        //-- Launch the XLSX menu item
        private void LaunchXLSXMenuItem_Click(object sender, RoutedEventArgs e)
        {
            Stream myResourceStream = null;
            try
            {
            }
            finally
            {
                if (myResourceStream != null)
                {
                    myResourceStream.Close();
                    myResourceStream.Dispose();
                    myResourceStream = null;
                }
            }
        }

        private void LookupFilePage_Loaded(object sender, RoutedEventArgs e)
        {
            // Runs Load on each Loaded event, which WPF can raise again when the page re-enters
            // the visual tree, so settings are re-read each time.
            Load();
        }
    }
}
