/*
 * Shows a grid of source and destination paths read from a spreadsheet sheet that the task
 * settings name, inside a dialog area of a navigation page. The constructor stores the settings, a
 * flag that chooses between the mapping metadata file and the content file, and the host page. The
 * Loaded handler then extracts the sheet through OpenXmlManager and binds its first two columns as
 * SourceDestination rows. Paging state (record index, record count and a 1000-record page size)
 * drives the Back and Next buttons and the status text. FolderTraversal sorts a source path by its
 * suffix, and closing collapses the host page's dialog border.
 */
using FSUIManagement.NavigatePage;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using Pelvera.Dockit.Importing.Model;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.Windows.Application.Logging;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.UI;

namespace FSUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for ShowMetadataForm.xaml
    /// </summary>
    public partial class ShowMetadataForm : Page
    {
        #region "Variables"

        /// <summary>
        /// Created with the page, and used only by the Recalculate click, which starts the
        /// "Calculate" process with this page as the target.
        /// </summary>
        ProcessStatusUpdater processStatusUpdater = new ProcessStatusUpdater(true, ProcessStartThreadUsage.Background);
        DataTable m_DataTable;
        IReadPage _reader;
        TaskSettings _tasksettings;
        bool _prepareRecordCountByItself = false;
        bool _itemsToImportMode = false;
        bool _isMetadataFile = false;

        /// <summary>
        /// Page size used by the navigation math: each page covers PAGE_RECORD_COUNT records
        /// starting at _recordIndex.
        /// </summary>
        int PAGE_RECORD_COUNT = 1000;
        /// <summary>
        /// Zero-based index of the first record on the current page; it is reset to 0 whenever a
        /// new DataTable is assigned.
        /// </summary>
        int _recordIndex;
        double _recordCount;
        int _columnCount;
        string _taskName = string.Empty;
        List<SourceDestination> listSourceDestination = new List<SourceDestination>();
        /// <summary>
        /// This default instance is replaced by the constructor argument, so BtnClose_Click acts on
        /// the page passed in.
        /// </summary>
        NavigationPages _navigationPage = new NavigationPages();
        bool _showComputation = true;

        #endregion

        #region "Constructor"
        public ShowMetadataForm(TaskSettings tasksettings, bool isMetadataFile, NavigationPages navigationPage)
        {
            InitializeComponent();
            _tasksettings = tasksettings;
            _isMetadataFile = isMetadataFile;
            // The flag is read later in the Loaded handler, where it picks which file and sheet
            // names go into the labels.
            _navigationPage = navigationPage;
        }
        #endregion

        #region "Properties"

        public TaskSettings m_tasksettings
        {
            get
            {
                return _tasksettings;
            }
            set
            {
                _tasksettings = value;

            }
        }
        public IReadPage PagewiseReader
        {
            get
            {
                return _reader;
            }
            set
            {
                _reader = value;
            }
        }
        public bool ShowComputation
        {
            get
            {
                return _showComputation;
            }
            set
            {
                _showComputation = value;
            }
        }

        public bool PrepareRecordCountByItself
        {
            get
            {
                return _prepareRecordCountByItself;
            }
            set
            {
                _prepareRecordCountByItself = value;
            }
        }

        public double RecordCount
        {
            get
            {
                return _recordCount;
            }
            // Setting an explicit count also switches PrepareRecordCountByItself off, so if both
            // are set, whichever assignment comes last wins.
            set
            {
                this.PrepareRecordCountByItself = false;
                _recordCount = value;
            }
        }

        public DataTable DataTable
        {
            get
            {
                return m_DataTable;
            }
            // The value must not be null: the field is stored first, and reading Columns.Count
            // would then throw.
            set
            {
                m_DataTable = value;

                //Reset Record Index
                _recordIndex = 0;
                //Reset Column Count

                _columnCount = m_DataTable.Columns.Count;
            }
        }
        public bool ItemsToImportMode
        {
            get
            {
                return _itemsToImportMode;
            }
            set
            {
                _itemsToImportMode = value;
            }
        }

        public string TaskName
        {
            get
            {
                return _taskName;
            }
            set
            {
                _taskName = value;
            }
        }
        #endregion

        #region "Delegates"
        public delegate int AddGridViewRowCallBack(DataGridViewRow row);
        public delegate int AddGridViewColumnCallBack(string columnName, string caption);
        public delegate void ClearGridCallBack();
        public delegate void GeneralMethodCallBack();
        #endregion

        #region "Methods"
        /// <summary>
        /// Every out value is zeroed first, so branches that set nothing report zero.
        /// Folder_to_Folder and Library_to_Folder count every nested folder but leave files at 0.
        /// File_to_File reports one file and its length. Any exception, such as a missing path,
        /// also yields all zeros.
        /// </summary>
        private void GetAvailableExplorerValues(string sourcePath, string folderTraversal, ref int files, ref int folders, ref long contentSize)
        {
            try
            {
                files = 0;
                folders = 0;
                contentSize = 0;

                if (folderTraversal == FolderTraversalConstants.Folder_to_Folder)
                {
                    folders = Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(sourcePath, SearchOption.AllDirectories).Count();
                }
                else if (folderTraversal == FolderTraversalConstants.File_to_File)
                {
                    contentSize = Pelvera.Dockit.Importing.Model.IO.File.GetFileLength(sourcePath);
                    files = 1;
                    folders = 0;
                }
                else if (folderTraversal == FolderTraversalConstants.Folder_to_Library)
                {
                    folders = 0;
                }
                else if (folderTraversal == FolderTraversalConstants.Library_to_Folder)
                {
                    contentSize = 0;
                    files = 0;
                    folders = Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(sourcePath, SearchOption.AllDirectories).Count();
                }
                else if (folderTraversal == FolderTraversalConstants.Library_to_Library)
                {
                    folders = 0;
                }
                else
                {
                    files = 0;
                    folders = 0;
                    contentSize = 0;
                }
            }
            catch (Exception)
            {
                files = 0;
                folders = 0;
                contentSize = 0;
            }
        }

        /// <summary>
        /// Cells are built against the grid's columns, so values must match them in order. When
        /// called off the grid's thread, the row is built but not added. Failures are logged, not
        /// rethrown.
        /// </summary>
        private void AddRow(System.Windows.Forms.DataGridView contentGridView, object[] values)
        {
            try
            {
                DataGridViewRow row = new DataGridViewRow();
                row.CreateCells(contentGridView, values);
                if (!contentGridView.InvokeRequired)
                {
                    contentGridView.Rows.Add(row);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ShowMetaData", "AddRow", ex.Message);
            }
        }
        private void AddColumn(System.Windows.Forms.DataGridView contentGridView, string columnName, string caption)
        {
            try
            {
                // The column is only added on the grid's own thread; otherwise the call does
                // nothing.
                if (!contentGridView.InvokeRequired)
                {
                    contentGridView.Columns.Add(columnName, caption);
                }
            }
            catch (Exception exc)
            {

                ErrorLog.ActiveErrorLogWriter.WriteToLog("ShowMetaData", "AddColumn", new object[] { exc.Message, columnName, caption });
            }
        }
        private void ClearRows(System.Windows.Forms.DataGridView contentGridView)
        {

        }

        /// <summary>
        /// Picks a traversal mode from the end of sourcePath, and through OriginalSourcePath
        /// returns the text before the last backslash. For example, C:\x\DB/ gives
        /// Library_to_Library and C:\x. The upper-case check runs before the lower-case one, so a
        /// suffix with no letters always maps to Folder_to_Folder.
        /// </summary>
        public string FolderTraversal(string sourcePath, ref string OriginalSourcePath)
        {
            string folderTraversal = FolderTraversalConstants.Folder_to_Folder;

            try
            {
                if (sourcePath.EndsWith(ContentSource.File.BatchRules.PatternCollection.FileBatch.PatternCollectionFile.BatchRules.FileHeaderBatch.FileHeaderActionCollection.FileHeaderAction.RuleValue.ToUpper()))
                {
                    folderTraversal = FolderTraversalConstants.Folder_to_Folder;
                    // If the path has no backslash, LastIndexOf gives -1 and Substring throws. The
                    // catch then falls back to Folder_to_Folder with the path left unchanged, and
                    // logs the error.
                    OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf("\\"));
                }
                else if (sourcePath.EndsWith(ContentSource.File.BatchRules.PatternCollection.FileBatch.PatternCollectionFile.BatchRules.FileHeaderBatch.FileHeaderActionCollection.FileHeaderAction.RuleValue.ToLower()))
                {
                    folderTraversal = FolderTraversalConstants.Library_to_Folder;
                    OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf("\\"));
                }
                else if (sourcePath.EndsWith(ContentSource.DB.DBConnection.DefaultPath))
                {
                    folderTraversal = FolderTraversalConstants.Folder_to_Library;
                    OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf("\\"));
                }
                else if (sourcePath.EndsWith(@"\DB/"))
                {
                    folderTraversal = FolderTraversalConstants.Library_to_Library;
                    OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf("\\"));
                }
                else
                {
                    folderTraversal = FolderTraversalConstants.Folder_to_Folder;
                    OriginalSourcePath = sourcePath;
                }
            }
            catch (Exception exc)
            {
                folderTraversal = FolderTraversalConstants.Folder_to_Folder;
                OriginalSourcePath = sourcePath;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, exc.Message);
            }
            return folderTraversal;
        }

        private void CalculateAndDisplay(long ContentSize)
        {
            if (ContentSize.Equals(0))
            {
            }
            else
            {
            }
        }

        /// <summary>
        /// For example, with 2500 records and index 1000, Back and Next are both enabled and the
        /// label reads 1001-2000 of 2500. At index 2000, 3000 &gt;= 2500 disables Next and the
        /// label reads 2001-2500 of 2500.
        /// </summary>
        private void EnableNavigationButtons()
        {
            //Backward
            BackButton.IsEnabled = _recordIndex == 0 && _recordCount != 0 ? false : true;
            //Forward
            NextButton.IsEnabled = _recordIndex + PAGE_RECORD_COUNT >= _recordCount ? false : true;

            // With no records, Next is already off because index plus page size is at least 0.
            // Back is forced off too, and the label shows the raw zero-based index, giving 0-0 of
            // 0.
            if (_recordCount == 0)
            {
                BackButton.IsEnabled = false;
                StatusLabel.Text = _recordIndex.ToString() + "-" + (NextButton.IsEnabled ? (_recordIndex + PAGE_RECORD_COUNT).ToString() : _recordCount.ToString()) + " of " + _recordCount.ToString();
            }
            else
            {

                StatusLabel.Text = (_recordIndex + 1).ToString() + "-" + (NextButton.IsEnabled ? (_recordIndex + PAGE_RECORD_COUNT).ToString() : _recordCount.ToString()) + " of " + _recordCount.ToString();
            }
        }
        private void ResizeGridview()
        {

        }

        #endregion

        #region "EventHandlers"

        private void MetadataDataGridView_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {

        }

        private void ShowMetadataForm_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
            }
        }

        private void ButtonRecalculate_Click(object sender, EventArgs e)
        {
            processStatusUpdater.StartProcess(this, "Calculate", null);
        }
        private void ShowMetadataForm_Resize(object sender, EventArgs e)
        {

        }

        private void BtnClose_Click(object sender, RoutedEventArgs e)
        {
            // Only the host page's dialog border is hidden; the page object and its loaded rows
            // are kept.
            _navigationPage.DialogBorder.Visibility = Visibility.Collapsed;
        }

        private void ShowMetadataForm_Loaded(object sender, RoutedEventArgs e)
        {
            if (_isMetadataFile)
            {
                FileNameLabel.Text = _tasksettings.MappingMetadata.MetadataFile;
                SheetNameLabel.Text = _tasksettings.MappingMetadata.MetadataSheet;
            }
            else
            {
                FileNameLabel.Text = _tasksettings.ContentFileName;
                SheetNameLabel.Text = _tasksettings.ContentSheetName;

            }

            // The name must be an absolute path or URL. A relative or empty name throws
            // UriFormatException here, because nothing in this handler catches it.
            Uri _metadataUrl = new Uri(FileNameLabel.Text);
            // Non-file URIs skip extraction, so the grid stays empty and the label keeps the full
            // text.
            if (_metadataUrl.IsFile)
            {
                string outputpath = string.Empty;
                string outputfilename = Path.GetFileName(_metadataUrl.LocalPath);

                DataTable dt;

                // Extraction reads the full path from the label before it is replaced by the bare
                // file name below, so these two lines must keep this order.
                dt = OpenXmlManager.GetExtractedMetadataTable(FileNameLabel.Text, SheetNameLabel.Text, ref outputpath);
                FileNameLabel.Text = outputfilename;

                if (dt != null)
                {
                    // Each row must have at least two columns: column 0 becomes the source and
                    // column 1 the destination. DBNull cells turn into empty strings through
                    // ToString.
                    foreach (DataRow dr in dt.Rows)
                    {
                        listSourceDestination.Add(new SourceDestination()
                        {
                            SourcePath = dr[0].ToString(),
                            DestinationPath = dr[1].ToString()
                        });
                    }
                    MetadataDataGridView.ItemsSource = listSourceDestination;
                }
            }
        }
        #endregion

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {

        }
    }

    /// <summary>
    /// One grid row, holding the first two cells of an extracted table row as text.
    /// </summary>
    public class SourceDestination
    {
        public string SourcePath { get; set; }
        public string DestinationPath { get; set; }
    }

}
