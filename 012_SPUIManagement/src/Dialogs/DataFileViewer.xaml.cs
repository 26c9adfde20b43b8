/*
 * Pages through a data file 1000 rows at a time and previews a metadata or batch file as
 * source/destination pairs, inside a dialog hosted by a MovingPage. When the page loads, it reads
 * the file name and sheet from the task settings and fills the grid from the sheet's first two
 * columns. Back and Next move _rowIndex by one page, and Start reads that page through the
 * IDataFilePageable reader, then refreshes the buttons and status text. A separate Calculate
 * action resolves each URL in the loaded DataTable against the server and adds up web, list and
 * item counts. The OK and Close buttons both hide the hosting page's dialog border.
 */
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows;
using System.Windows.Controls;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.UI;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.SharePoint.Remoting.RequestManagement;
using SPUIManagement.Wizards;
using SPUIManagement.SPUIPage;

namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for DataFileViewer.xaml
    /// </summary>     
    public partial class DataFileViewerPage : Page
    {
        /// <summary>
        /// Assigned only by the two-argument constructor; the Loaded handler and Start both read
        /// it.
        /// </summary>
        TaskSettings _taskSettings;
        /// <summary>
        /// Page size used by Start, the navigation buttons and the status text.
        /// </summary>
        private const int PAGE_ROW_COUNT = 1000;
        SPUIManagement.SPUIPage.MovingPage _movingPage = new SPUIManagement.SPUIPage.MovingPage();
        DataTable _dataTable;
        string _taskName = string.Empty;
        bool _showSiteTemplate = false;

        IDataFilePageable _reader;
        bool _itemsRemovalMode;
        /// <summary>
        /// Zero-based index of the first row on the current page; stays -1 until the DataTable
        /// setter or a Back/Next click sets it.
        /// </summary>
        int _rowIndex = -1;
        /// <summary>
        /// Total rows in the file, held as a double; the Next button and status text compare
        /// against it.
        /// </summary>
        double _rowCount;
        int _columnCount;
        bool _prepareRowCountByItself = false;
        bool _exportItemsMode = false;
        /// <summary>
        /// Chooses which settings the Loaded handler shows (metadata lookup or batch options) and,
        /// when false, lets Start read pages from the batch file.
        /// </summary>
        bool _isMetaDataFile = false;
        /// <summary>
        /// Bound to the grid by the Loaded handler, one entry per row of the extracted sheet.
        /// </summary>
        List<SourceDestination> listSourceDestination = new List<SourceDestination>();
        string _inventoryText = Pelvera.Windows.Application.UI.AppMessages.ProcessStatus_Inventory;
        /// <summary>
        /// Filled by the Calculate click just before Calculation builds its remote context manager
        /// from it.
        /// </summary>
        NetworkCredential _credentials;
        SPAuthenticationMode _authenticationMode;
        StsProvider _provider;

        /// <summary>
        /// Running totals, reset to zero at the start of each Calculation pass.
        /// </summary>
        double _totalWebs = 0;
        double _totalLists = 0;
        double _totalItems = 0;

        public DataFileViewerPage()
        {
            InitializeComponent();
            // The parameterless constructor treats the file as a metadata file and leaves
            // _taskSettings unset.
            _isMetaDataFile = true;
        }

        public DataFileViewerPage(MovingPage movingPage, bool isMetadataFile)
        {
            // The moving page is stored before InitializeComponent, and its TaskSettings are read
            // afterwards.
            this._movingPage = movingPage;
            InitializeComponent();
            this._isMetaDataFile = isMetadataFile;
            this._taskSettings = this._movingPage.TaskSettings;
        }

        public DataFileViewerPage(MovingPage _movingPage)
        {
            // This overload stores only the moving page; it neither calls InitializeComponent nor
            // sets _taskSettings or the file mode.
            this._movingPage = _movingPage;
        }

        public IDataFilePageable DataFilePageReader
        {
            get { return this._reader; }
            set { this._reader = value; }
        }

        public bool PrepareRowCountByItself
        {
            get { return _prepareRowCountByItself; }
            set { _prepareRowCountByItself = value; }
        }

        public double RowCount
        {
            get { return this._rowCount; }
            set
            {
                // An explicit count from the caller turns off self-counting.
                this.PrepareRowCountByItself = false;
                this._rowCount = value;
            }
        }

        public DataTable DataTable
        {
            get { return this._dataTable; }
            set
            {
                this._dataTable = value;

                // A new table restarts paging at the first row; the value must not be null, since
                // its column count is read at once.
                this._rowIndex = 0;

                this._columnCount = _dataTable.Columns.Count;
            }
        }

        public bool ExportItemsMode
        {
            get { return _exportItemsMode; }
            set
            {
                _exportItemsMode = value;
                // Turning the mode on replaces the page's whole visual content with the literal
                // text "BatchPage"; turning it off leaves the content as it is.
                if (value)
                    this.Content = "BatchPage";
            }
        }

        public bool ItemsRemovalMode
        {
            get { return _itemsRemovalMode; }
            set { _itemsRemovalMode = value; }
        }

        public bool ShowSiteTemplate
        {
            get { return _showSiteTemplate; }
            set { _showSiteTemplate = value; }
        }

        private string UnescapeDataString(string url)
        {
            string url2 = string.Empty;
            url = url.TrimEnd(new char[] { '/', '\\' });

            try
            {
                url2 = Uri.UnescapeDataString(url);
            }
            catch (Exception unEscExec)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppPath.IssueInUnescaping, "{0}. {1}", url, unEscExec.Message);
                try
                {
                    url2 = url2.Replace("\\", "%");
                }
                catch (Exception) { url2 = string.Empty; }
            }
            return url2;
        }

        private void SetSize()
        {

        }

        private void EnableNavigationButtons()
        {
            // Example with 2500 rows: at _rowIndex 1000 Back and Next are both enabled and the
            // label reads "1001 - 2000 of 2500"; at 2000 Next is disabled and it reads "2001 -
            // 2500 of 2500". Back is also enabled when the row count is zero.
            BackButton.IsEnabled = (_rowIndex != 0) || _rowCount == 0 ? true : false;
            NextButton.IsEnabled = _rowIndex + PAGE_ROW_COUNT < _rowCount ? true : false;
            StatusLabel.Text = (_rowIndex + 1) + " - " + (NextButton.IsEnabled ? _rowIndex + PAGE_ROW_COUNT : _rowCount) + " of " + _rowCount;
        }

        /// <summary>
        /// Reloads the current page. The grid is cleared first; then, outside item-removal mode and
        /// for batch files only, the reader fetches PAGE_ROW_COUNT rows starting at _rowIndex.
        /// </summary>
        private void Start()
        {
            try
            {
                MetadataDataGridView.ItemsSource = null;

                if (_itemsRemovalMode == false)
                {
                    if (_isMetaDataFile == false)
                    {
                        if (this.DataFilePageReader == null)
                        {
                            // The reader is taken from the task settings on first use and pointed
                            // at the batch file; later calls reuse it.
                            this.DataFilePageReader = this._taskSettings.ExportItems;
                            this.DataFilePageReader.FileName = this._taskSettings.BatchOptions.BatchFileName;
                        }
                        this.DataFilePageReader.ReadPage(_rowIndex, DataFileViewerPage.PAGE_ROW_COUNT);
                        // Assigned to the field rather than the DataTable property, so a page load
                        // does not reset _rowIndex or _columnCount.
                        this._dataTable = DataFilePageReader.ContentTable;
                    }

                    btnOK.Visibility = Visibility.Hidden;
                }
            }
            catch (Exception exec)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppPath.DataFileViewerLoadingIssue, exec.Message);
            }
            finally
            {
                // Runs even after a failed read, so the buttons and status text always match
                // _rowIndex and _rowCount.
                if (_itemsRemovalMode == false)
                {
                    EnableNavigationButtons();
                }
            }
        }

        /// <summary>
        /// Walks every row of _dataTable, reads its URL column, resolves that URL on the server and
        /// adds web, list and item counts into the three totals. Any exception ends the walk
        /// without a message, leaving the totals at what had been added so far.
        /// </summary>
        private void Calculation()
        {
            try
            {
                _totalWebs = 0;
                _totalLists = 0;
                _totalItems = 0;

                int count = _dataTable.Rows.Count;

                string url = string.Empty;

                // One manager serves every row; it uses the credentials, mode and provider that
                // the Calculate click sets just before.
                RemoteContextManager manager = new RemoteContextManager(_credentials, RequestParityProvider.GetRequestParity(), _authenticationMode, _provider, null);
                // The temp folder is created if missing because the manager is given it as its log
                // folder.
                if (!System.IO.Directory.Exists(TaskManagerBase.TempFolderPath))
                {
                    System.IO.Directory.CreateDirectory(TaskManagerBase.TempFolderPath);
                }

                manager.LogFolderPath = TaskManagerBase.TempFolderPath;

                RemoteObjectType type = RemoteObjectType.Unsupported;
                foreach (DataRow row in _dataTable.Rows)
                {
                    string statusMessage = string.Empty;
                    string errorMessage = string.Empty;
                    
                    url = row["URL"].ToString();

                    if (url.EndsWith("/\\"))
                    {
                        statusMessage = "Webs";
                        url = UnescapeDataString(url.Substring(0, url.LastIndexOf("/")));
                    }
                    else if (url.EndsWith("/\\_list"))
                    {
                        statusMessage = "Lists";
                        url = UnescapeDataString(url.Substring(0, url.LastIndexOf("/")));
                    }
                    else if (url.EndsWith("/\\_item"))
                    {
                        statusMessage = "Items";
                        url = UnescapeDataString(url.Substring(0, url.LastIndexOf("/")));
                    }
                    else if(url.EndsWith("/\\_document"))
                    {
                        statusMessage = "Documents";
                        url = UnescapeDataString(url.Substring(0, url.LastIndexOf("/")));
                    }
                    else
                    {
                        statusMessage = "Webs";
                    }

                    // A trailing slash would keep the URL from matching the resolved object's URL
                    // below.
                    if (url.Trim().EndsWith("/"))
                    {
                        url = url.Trim().TrimEnd('/');
                    }

                    ServerObject objParameters = manager.CreateObject(url, out errorMessage, null);
                    // A case-insensitive match means the URL names the object itself, so its
                    // recursive totals are added whole. Otherwise the URL points below that
                    // object, and the resolved type decides what is counted.
                    if (string.Equals(objParameters.Url, url, StringComparison.InvariantCultureIgnoreCase))
                    {
                        objParameters.CalculateRecursive(null, statusMessage, true, true);
                        _totalWebs += objParameters.TotalWebs;
                        _totalLists += objParameters.TotalLists;
                        _totalItems += objParameters.TotalItems;
                    }
                    else
                    {
                        RemoteContext objWeb = null;
                        objWeb = objParameters.GetRemoteObjectTypeToProcess(url, out type);

                        switch (type)
                        {
                            case RemoteObjectType.List:
                                ServerRemoteList objList = (ServerRemoteList)objWeb;
                                // A list counts once and adds all of its items.
                                _totalLists += 1;
                                _totalItems += objList.TotalItems;
                                break;
                            case RemoteObjectType.Folder:
                                int _itemCount = 0;
                                ServerRemoteFolder obj = (ServerRemoteFolder)objWeb;
                                obj.CalculateRecursive(null, ref _itemCount);
                                // Folder, document and item rows add to the running item total.
                                _totalItems += Convert.ToDouble(_itemCount);
                                break;
                            case RemoteObjectType.Document:
                            case RemoteObjectType.Item:
                                _totalItems += 1;
                                break;
                            default:
                                break;
                        }
                    }
                    continue;
                }
            }
            catch (Exception)
            {

            }
            finally
            {
                SetSize();
            }
        }

        /// <summary>
        /// Shows the metadata or batch file and sheet. The source/destination preview is built only
        /// when the shown file name is a local file URI, and it reads the first two columns of the
        /// sheet.
        /// </summary>
        private void DataFileViewerPage_Loaded(object sender, RoutedEventArgs e)
        {
            if (_isMetaDataFile)
            {
                FileNameLabel.Text = _taskSettings.Lookup.MetadataFile;
                SheetNameLabel.Text = _taskSettings.Lookup.SheetName;
            }
            else
            {
                // Batch mode shows the batch file and sheet instead of the metadata lookup ones.
                FileNameLabel.Text = _taskSettings.BatchOptions.BatchFileName;
                SheetNameLabel.Text = _taskSettings.BatchOptions.BatchSheetName;
            }

            // Skipped when the shown file name is empty or relative.
            Uri uri;
            if (Uri.TryCreate(FileNameLabel.Text, UriKind.Absolute, out uri) && uri.IsFile == true)
            {
                string excelWorkbookName = string.Empty;
                // The full path is passed to the extractor before the label is shortened to the
                // bare file name; swapping these steps would give the extractor only the name.
                string text = System.IO.Path.GetFileName(uri.LocalPath);
                DataTable extractedMetadataTable = Pelvera.DocKIT.Core.Utilities.OpenXmlManager.GetExtractedMetadataTable(FileNameLabel.Text, SheetNameLabel.Text, ref excelWorkbookName);
                FileNameLabel.Text = text;

                if (extractedMetadataTable != null)
                {
                    foreach (DataRow dr in extractedMetadataTable.Rows)
                    {
                        // Column 0 becomes the source path and column 1 the destination, so the
                        // sheet needs at least two columns.
                        this.listSourceDestination.Add(new SourceDestination() {SourcePath= dr[0].ToString(), DestinationPath= dr[1].ToString() });
                    }

                    this.MetadataDataGridView.ItemsSource = listSourceDestination;
                }
            }
        }

        private void BackButton_Click(object sender, RoutedEventArgs e)
        {
            // Steps back one page, clamped at zero, then reloads.
            _rowIndex -= PAGE_ROW_COUNT;
            if (_rowIndex < 0)
            {
                _rowIndex = 0;
            }
            Start();
        }

        private void NextButton_Click(object sender, RoutedEventArgs e)
        {
            // Steps forward one page, snapping back when it passes the end. With 2500 rows, 2000 +
            // 1000 = 3000 exceeds the count and becomes 1500; with 500 rows the result of -500 is
            // clamped to 0.
            _rowIndex += PAGE_ROW_COUNT;
            if (_rowIndex > _rowCount)
            {
                _rowIndex = (Convert.ToInt32(_rowCount) - PAGE_ROW_COUNT);
            }

            if(_rowIndex < 0)
            {
                _rowIndex = 0;
            }
            Start();
        }

        private void CalculateButton_Click(object sender, RoutedEventArgs e)
        {
            SourceCredentialPage objWPS = new SourceCredentialPage();
            objWPS.UserName = System.Environment.UserDomainName + "\\" + System.Environment.UserName;
            objWPS.Authentication = SPAuthenticationMode.Windows;
            _credentials = (System.Net.NetworkCredential)(objWPS.Credentials);
            _authenticationMode = objWPS.Authentication;

            // ADFS and Azure AD modes pick the matching token provider; every other mode uses
            // Active Directory.
            if (_authenticationMode == SPAuthenticationMode.ADFS)
            {
                _provider = StsProvider.ADFS;
            }
            else if (_authenticationMode == SPAuthenticationMode.AzureAD)
            {
                _provider = StsProvider.AzureAD;
            }
            else
            {
                _provider = StsProvider.ActiveDirectory;
            }

            Calculation();
        }

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            // OK and Close act the same way: both hide the hosting page's dialog border.
            this._movingPage.DialogBorder.Visibility = Visibility.Hidden;
        }

        private void btnClose_Click(object sender, RoutedEventArgs e)
        {
            this._movingPage.DialogBorder.Visibility = Visibility.Hidden;
        }
    }

    /// <summary>
    /// One row of the source/destination preview grid.
    /// </summary>
    public class SourceDestination
    {
        public string SourcePath
        {
            get;
            set;
        }

        public string DestinationPath
        {
            get;
            set;
        }
    }
}
