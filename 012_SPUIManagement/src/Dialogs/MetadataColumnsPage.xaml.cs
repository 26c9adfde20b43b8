/*
 * Lets the user pick a CSV or Excel metadata file and choose one of its sheets, then stores that
 * choice with date and time formats in the Lookup of a shared TaskSettings object. Entering a file
 * name loads the sheet list through FileInfoFetcher. Selecting a sheet validates it through the
 * Lookup, which also reports the record count. A valid sheet enables View, which opens a data-file
 * viewer in the owning MovingPage's right pane. OK writes the selection to the Lookup and hides
 * the MovingPage's dialog border, Cancel only hides it, and on load the page refills its controls
 * from values already in the Lookup.
 */
namespace SPUIManagement.Dialogs
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Windows;
    using System.Windows.Controls;
    using SPUIManagement.SPUIPage;
    using Microsoft.Win32;
    using Microsoft.VisualBasic;
    using System.Windows.Input;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.XPlica;
    using Pelvera.XPlica.Exporting.Model;
    using FileInfoFetcher = Pelvera.DMS.FileInfoFetcher;
    /// <summary>
    /// Interaction logic for MetadataColumnsPage.xaml
    /// </summary>
    public partial class MetadataColumnsPage : Page
    {
        #region Private member

        /// <summary>
        /// Owning page that hosts this dialog; its DialogBorder is shown or hidden here and its
        /// right pane receives the viewer.
        /// </summary>
        private MovingPage _movingPage;
        /// <summary>
        /// Message from the last failed validation; reset to empty at the start of each
        /// ExtractMetadata call.
        /// </summary>
        private string _extractionError = "";
        /// <summary>
        /// Record count filled by reference during validation and later handed to the viewer page
        /// as its row count.
        /// </summary>
        private long _totalRecordCount;
        /// <summary>
        /// Settings whose Lookup receives the file, sheet and format choices; the one-argument
        /// constructor takes them from the MovingPage.
        /// </summary>
        private TaskSettings _taskSettings;
        /// <summary>
        /// Result of the last validation, read by ExtractMetadataTable right after ExtractMetadata
        /// sets it.
        /// </summary>
        private bool _extractionCompleted;
        /// <summary>
        /// When true, the file-name and sheet-selection handlers return at once, so no sheet
        /// loading or validation is triggered.
        /// </summary>
        private bool _hasFired=false;

        #endregion

        #region Constructor
        public MetadataColumnsPage(MovingPage movingPage)
        {
            InitializeComponent();
            this._movingPage = movingPage;
            this._taskSettings = this._movingPage.TaskSettings;
        }

        /// <summary>
        /// Prefills the controls from explicit values instead of the MovingPage's settings. Setting
        /// the file name text raises the text-changed handler, which may load the sheet list and
        /// select the first sheet before the given sheet name is applied.
        /// </summary>
        public MetadataColumnsPage(MovingPage movingPage, TaskSettings settings, string metadataFileName, string sheetName, string dateFormat, string timeFormat, bool applyAll)
        {
            this._movingPage = movingPage;
            InitializeComponent();
            this._taskSettings = settings;
            this.chkApplyAll.IsChecked = applyAll ;
            this.txtFileName.Text = metadataFileName;
            // IndexOf returns -1 when the sheet name is not in the list, for example for an .xls
            // file whose sheets were never loaded, which leaves no sheet selected.
            cmbSheetList.SelectedIndex = cmbSheetList.Items.IndexOf(sheetName);
            // A blank or whitespace-only format selects the first entry; otherwise the matching
            // entry is selected, or none if it is not listed.
            if (String.IsNullOrEmpty(dateFormat.Trim()))
            {
                cboDateFormat.SelectedIndex = 0;
            }
            else
            {
                cboDateFormat.SelectedIndex = cboDateFormat.Items.IndexOf(dateFormat);
            }
                if (String.IsNullOrEmpty(timeFormat.Trim()))
                {
                    cboTimeFormat.SelectedIndex = 0;
                }
                else
                {
                    cboTimeFormat.SelectedIndex = cboTimeFormat.Items.IndexOf(timeFormat); 
                }

            _hasFired = false;

        }

        #endregion

        #region Events

        /// <summary>
        /// Browse button click handler
        /// </summary>
        private void btnBrowse_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                Window currentMainWindow = System.Windows.Application.Current.MainWindow;
                OpenFileDialog fileDialog = new OpenFileDialog();
                // The filter allows .xls files, but the text-changed handler only loads sheets for
                // .csv and .xlsx names.
                fileDialog.Filter = "Data Files (*.csv; *.xlsx; *.xls)|*.csv;*.xlsx;*.xls";
                fileDialog.DefaultExt = ".xlsx";
                if (fileDialog.ShowDialog() == true)
                {
                    // Assigning the text raises txtFileName_TextChanged, which loads the sheets.
                    // Cancelling the dialog keeps the old name, but Clear is still enabled.
                    this.txtFileName.Text = fileDialog.FileName;

                }
                this.btnclear.IsEnabled = true;

            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message, "Metadata Column", MessageBoxButton.OK, MessageBoxImage.Error);

                // On any failure, both Clear and View are disabled.
                this.btnclear.IsEnabled = false;
                this.btnView.IsEnabled = false;


            }
        }


        /// <summary>
        /// Runs the Lookup's validation on the lower-cased path and the selected sheet. Success is
        /// recorded in _extractionCompleted and any exception message in _extractionError, so no
        /// exception leaves this method. With no sheet selected, SelectedItem.ToString throws and
        /// that message becomes the error.
        /// </summary>
        private void ExtractMetadata()
        {
            _extractionCompleted = false;
            _extractionError = "";            
            
            try
            {
                _extractionCompleted = this._taskSettings.Lookup.IsValidMetadataTable(this.txtFileName.Text.ToLower(), this.cmbSheetList.SelectedItem.ToString(), ref _totalRecordCount);
            }
            catch (Exception ex)
            {
                _extractionCompleted = false;
                _extractionError = ex.Message;
            }

        }

        /// <summary>
        /// Wraps ExtractMetadata in a wait cursor and enables View only on success, otherwise
        /// showing the stored error message. Clear is enabled in both cases.
        /// </summary>
        private void ExtractMetadataTable()
        {
            bool isvalid = false;
            this.Cursor = System.Windows.Input.Cursors.Wait;
            ExtractMetadata();
            isvalid = _extractionCompleted;
            btnView.IsEnabled = isvalid;
            this.btnclear.IsEnabled = true;
            this.Cursor = System.Windows.Input.Cursors.Arrow;
            if (!isvalid)
            {
                System.Windows.MessageBox.Show(_extractionError, "Metadata Column", MessageBoxButton.OK,
                        MessageBoxImage.Error);
            }
        }

        /// <summary>
        /// Replaces the sheet list with the names read from the file in txtFileName. The sheet
        /// label, list and manual selector are enabled only when at least one name comes back. An
        /// exception is shown in a message box and leaves the list empty.
        /// </summary>
        private void LoadSheets()
        {
            // Cleared first so that a failing GetSheetNames does not leave the previous file's
            // sheets on screen.
            cmbSheetList.ItemsSource = null;
            List<string> sheetNames = new List<string>();

            try
            {
                sheetNames = FileInfoFetcher.GetSheetNames(txtFileName.Text);
                // The List itself becomes the ItemsSource, so btnSheetSelector_Click can cast it
                // back and append to it.
                cmbSheetList.ItemsSource = sheetNames;
                if (cmbSheetList.Items.Count > 0)
                {
                    lblSheetName.IsEnabled = true;
                    cmbSheetList.IsEnabled = true;
                    btnSheetSelector.IsEnabled = true;
                }
                else
                {
                    lblSheetName.IsEnabled = false;
                    cmbSheetList.IsEnabled = false;
                    btnSheetSelector.IsEnabled = false;
                }
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Opens the viewer in the MovingPage's right pane and points it at the Lookup. The
        /// Lookup's file and sheet are overwritten here, before OK, and the row count is whatever
        /// the last validation reported.
        /// </summary>
        private void btnView_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            DataFileViewerPage dataFileViewerPage = new DataFileViewerPage();
            _movingPage.DialogBorder.Visibility = Visibility.Visible;
            _movingPage.grdBatchViewRightPane.Content = dataFileViewerPage;


            // Here the file name is stored in lower case and the sheet comes from the combo text.
            // OK stores the name as typed and the sheet from SelectedItem.
            this._taskSettings.Lookup.FileName = this.txtFileName.Text.ToLower();
            this._taskSettings.Lookup.SheetName = this.cmbSheetList.Text.ToString();
            dataFileViewerPage.RowCount = _totalRecordCount;
            dataFileViewerPage.DataFilePageReader = this._taskSettings.Lookup;

        }


        /// <summary>
        /// Returns the page to its empty state. Clearing the text makes the text-changed handler
        /// return early, so the controls are reset here directly.
        /// </summary>
        private void btnclear_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            this.txtFileName.Text = "";
            this.btnView.IsEnabled = false;
            this.btnclear.IsEnabled = false;
            cmbSheetList.ItemsSource = null;
            lblSheetName.IsEnabled = false;
            cmbSheetList.IsEnabled = false;
            btnSheetSelector.IsEnabled = false;

        }
        /// <summary>
        /// Runs on every change of the file name. Example: "C:\Data\Meta.XLSX" ends with ".xlsx"
        /// once lowered, so its sheets are loaded and the first is selected, which raises the
        /// selection handler and runs validation. "meta.xls" instead clears the list and stops.
        /// </summary>
        private void txtFileName_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
            if(_hasFired)
                return;
            // Empty or whitespace-only text is ignored, leaving the controls as they were.
            if (this.txtFileName.Text.Trim() == "")
                return;
            lblSheetName.IsEnabled = false;
            cmbSheetList.IsEnabled = false;
            btnSheetSelector.IsEnabled = false;

            if (!(this.txtFileName.Text.ToLower().EndsWith(".csv", StringComparison.InvariantCultureIgnoreCase) || this.txtFileName.Text.ToLower().EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase)))
            {
                cmbSheetList.ItemsSource = null;

                return;
            }
            this.Cursor = System.Windows.Input.Cursors.Wait;

            LoadSheets();

            this.Cursor = System.Windows.Input.Cursors.Arrow;
            // Recomputed after LoadSheets, which enables these controls only for a non-empty list.
            cmbSheetList.IsEnabled = cmbSheetList.Items.Count > 0;
            if (cmbSheetList.IsEnabled)
            {
                // Selecting index 0 raises cmbSheetList_SelectionChanged, which validates the
                // first sheet.
                cmbSheetList.SelectedIndex = 0;
            }



        }

        private void btnContext_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            LaunchSampleFileMenuStrip.Visibility = Visibility.Visible;
        }

        /// <summary>
        /// Lets the user type a sheet name that is not in the list. The Visual Basic InputBox
        /// returns an empty string on cancel, so blank input does nothing. A name already listed is
        /// neither selected nor revalidated.
        /// </summary>
        private void btnSheetSelector_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            string input = string.Empty;
            input = Microsoft.VisualBasic.Interaction.InputBox("Please select the Sheet Name", Pelvera.XPlica.ApplicationConstants.ApplicationName, "", -1, -1);
            if (!string.IsNullOrEmpty(input.Trim()))
            {
                try
                {
                    if (!(cmbSheetList.Items.Contains(input)))
                    {
                        ((List<string>)cmbSheetList.ItemsSource).Add(input);
                        cmbSheetList.Items.Refresh();
                        int itemIndex = cmbSheetList.Items.IndexOf(input);
                        // Selecting the new item also raises the selection handler, so validation
                        // can run before the explicit call below.
                        cmbSheetList.SelectedIndex = itemIndex;
                        ExtractMetadataTable();
                    }
                    


                 

                }
                catch (Exception ex)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Metadatacolumns.xaml.cs", "Sheet Name", ex.Message);

                }
            }
        }

        /// <summary>
        /// Only a non-empty file name passes Validate. On success, the file, sheet, time and date
        /// formats are written to the Lookup and the MovingPage dialog is hidden. Without task
        /// settings nothing is written and the dialog stays open.
        /// </summary>
        private void btnOK_Click(object sender, System.Windows.RoutedEventArgs e)
        {      
            //Check whether a metadata file name is present
            if (Validate())
            {

                if (this._taskSettings != null)
                {
                    //Store the selected Metadatafilename.
                    if (!string.IsNullOrEmpty(this.txtFileName.Text))
                    {
                        // Stored as typed, neither lower-cased nor trimmed.
                        this._taskSettings.Lookup.FileName = this.txtFileName.Text;
                        
                            this._taskSettings.Lookup.SheetName = this.cmbSheetList.SelectedItem.ToString();
                        
                        this._taskSettings.Lookup.TimeFormat = this.cboTimeFormat.SelectedItem.ToString();
                        this._taskSettings.Lookup.DateFormat = this.cboDateFormat.SelectedItem.ToString();
                    }
                    else if (string.IsNullOrEmpty(this.txtFileName.Text))
                    {
                        this._taskSettings.Lookup.FileName = this.txtFileName.Text;
                        this._taskSettings.Lookup.SheetName = string.Empty;
                        this._taskSettings.Lookup.TimeFormat = string.Empty;
                        this._taskSettings.Lookup.DateFormat = string.Empty;    
                    }
                
                    this._movingPage.DialogBorder.Visibility = Visibility.Collapsed;
                }
            }
            else
            {
                System.Windows.MessageBox.Show("Metadata File Name required.", "Batch");
            }
        }

        /// <summary>
        /// Hides the dialog without writing the selection; values already written by View stay in
        /// the Lookup.
        /// </summary>
        private void btnCancel_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            this._movingPage.DialogBorder.Visibility = Visibility.Collapsed;
        }
        #endregion

        #region Methods

        /// <summary>
        /// Opens the sample CSV file through Process.Start. Any failure is shown as an information
        /// message titled with the page's Name.
        /// </summary>
        private void CsvToolStripMenuItem_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            Stream myStream = null;
            try
            {
                System.Diagnostics.Process.Start(Pelvera.XPlica.Client.Paths.Client.SampleCsvFilePath);

            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message, this.Name, MessageBoxButton.OK,
                    MessageBoxImage.Information);
            }
            finally
            {
                if (myStream != null)
                {
                    myStream.Close();
                    myStream.Dispose();
                    myStream = null;
                }
            }


        }

        /// <summary>
        /// Same as the CSV item, for the sample Excel file.
        /// </summary>
        private void ExcelToolStripMenuItem_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            Stream myStream = null;
            try
            {
                System.Diagnostics.Process.Start(Pelvera.XPlica.Client.Paths.Client.SampleExcelFilePath);
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message, this.Name, MessageBoxButton.OK,
                   MessageBoxImage.Information);
            }
            finally
            {
                if (myStream != null)
                {
                    myStream.Close();
                    myStream.Dispose();
                    myStream = null;
                }
            }
        }

        /// <summary>
        /// Validates the newly selected sheet. The null check skips selection changes raised after
        /// the list has been cleared.
        /// </summary>
        private void cmbSheetList_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            if (cmbSheetList.ItemsSource != null)
            {
                if(_hasFired)
                    return;
                ExtractMetadataTable();

            }
        }
        #endregion



        #region Private Methods


        /// <summary>
        /// A file name counts as present if it is not empty, so whitespace alone passes.
        /// </summary>
        private bool Validate()
        {
            if (string.IsNullOrEmpty(txtFileName.Text))
                return false;


            return true;
        }

        #endregion

        #region Properties

        /// <summary>
        /// These properties read trimmed values straight from the controls, so they reflect the
        /// current screen, not what was saved to the Lookup.
        /// </summary>
        public string MetadataFileName
        {
            get
            {
                return this.txtFileName.Text.Trim();
            }
        }

        public string SheetName
        {
            get
            {
                return this.cmbSheetList.Text.Trim();
            }
        }
        public string DateFormat
        {
            get
            {
                return this.cboDateFormat.Text.Trim();
            }
        }

        public string TimeFormat
        {
            get
            {
                return this.cboTimeFormat.Text.Trim();
            }
        }

        public bool ApplyAll
        {
            get
            {
                return this.chkApplyAll.IsChecked.Value;
            }
        }



        #endregion

        /// <summary>
        /// Restores saved Lookup values when the page appears. Setting the file name raises the
        /// text-changed handler, which reloads the sheets and selects the first; the saved sheet is
        /// then selected if it is in that list. Formats are set through Text, falling back to the
        /// first entry when none were saved.
        /// </summary>
        private void MetadataColumnsPage_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            if (this._taskSettings != null)
            {
                if (!string.IsNullOrEmpty(this._taskSettings.Lookup.FileName))
                {
                    if (!string.IsNullOrEmpty(this._taskSettings.Lookup.FileName))
                    {
                        this.txtFileName.Text = this._taskSettings.Lookup.FileName;
                    }
                    if (!string.IsNullOrEmpty(this._taskSettings.Lookup.SheetName))
                    {
                        this.cmbSheetList.SelectedItem = this._taskSettings.Lookup.SheetName;
                    }

                    if (!string.IsNullOrEmpty(this._taskSettings.Lookup.TimeFormat))
                    {
                        this.cboTimeFormat.Text = this._taskSettings.Lookup.TimeFormat;
                    }
                    else
                    {
                        this.cboTimeFormat.SelectedIndex = 0;
                    }

                    if (!string.IsNullOrEmpty(this._taskSettings.Lookup.DateFormat))
                    {
                        this.cboDateFormat.Text = this._taskSettings.Lookup.DateFormat;
                    }
                    else
                    {
                        this.cboDateFormat.SelectedIndex = 0;
                    }
                }
                else
                {

                    // With nothing saved and no file name entered, the whole sheet panel is
                    // disabled.
                    if (string.IsNullOrEmpty(this.txtFileName.Text))
                    {
                        this.SheetNamePanel.IsEnabled = false;
                    }
                }
                
            }

        }

        
    }


}
