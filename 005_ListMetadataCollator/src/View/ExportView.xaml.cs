/*
 * Loads the columns of a SharePoint library into the shared connection view model, lets the user
 * pick columns and an output file, checks the target path, and runs the metadata export. Two
 * loaders fill SPConnection.ListItems and map field types to the same display labels. One reads
 * the list ID and title from an XML view document and mounts an SPListCache. The other reads an
 * already loaded Data.List. Selection state lives on ListItems and SelectAllColumn of the
 * SPConnection taken from the connection page's DataContext. The start button validates through
 * PrepareExport and Checkdestination, then runs either a legacy export on a worker task, finished
 * by OnLegacyExportCompleted, or an awaited ListExport whose progress callback updates the status
 * page.
 */
namespace ListMetadataCollator.View
{
    using ListMetadataCollator;
    using ListMetadataCollator.Model;
    using ListMetadataCollator.Native;
    using System;
    using System.Collections.Concurrent;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Threading.Tasks;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Documents;
    using System.Windows.Forms;
    using Pelvera.SharePoint.Core;
    using Pelvera.DocKIT.Utilities;
    using Pelvera.DocKIT.Core.Logging;
    using Application = System.Windows.Application;
    using CheckBox = System.Windows.Controls.CheckBox;
    using Directory = Native.Directory;
    using System.Diagnostics;
    using System.Xml.XPath;
    using Pelvera.SharePoint.Remoting.RequestManagement;

    /// <summary>
    /// Interaction logic for ExportView.xaml
    /// </summary>
    public partial class ExportView : Page    
    {
        /// <summary>
        /// Holds only the list mounted by the last ExportSharePointLibraryAsync call, keyed by its
        /// ID. It is handed to ListExport when the modern export starts.
        /// </summary>
        internal ConcurrentDictionary<Guid, SPListCache> _allListsCache;        
        /// <summary>
        /// Set to true when a loader has filled the column list, and false when the library could
        /// not be read. A caught exception leaves it unchanged.
        /// </summary>
        public bool IsExport;        
        /// <summary>
        /// The owning connection page, which supplies the view model, settings, organizer,
        /// cancellation source, progress bar and status page used throughout.
        /// </summary>
        internal SPConnectionPageView _spConnectionPage;
        /// <summary>
        /// Result of the last PrepareExport run. It is reset to false at the start of each run, so
        /// any early exit reports failure.
        /// </summary>
        private bool validateresult;
        /// <summary>
        /// ID and title of the loaded library. Both loaders clear them first. The modern export
        /// copies them into the settings, and the title also becomes the sheet name and a folder in
        /// the export path.
        /// </summary>
        public string _listId = string.Empty;
        public string _listTitle = string.Empty;
        /// <summary>
        /// Internal names of fields that are listed even when marked hidden. Every other hidden
        /// field is left out of the column list.
        /// </summary>
        private List<string> SystemFieldsList = new List<string>
        { "Author", "Created", "Editor", "Modified", "File_x0020_Size",
                "ItemChildCount", "FolderChildCount", "_ModerationStatus",
                "_IsCurrentVersion"
        };
        /// <summary>
        /// One extractor instance kept for the page's lifetime and passed to each ListExport
        /// created by the start button.
        /// </summary>
        internal XlsxMetadataExtractor _metadataExtractor = new XlsxMetadataExtractor();
        /// <summary>
        /// Temporary folder passed to the legacy ExportMetadata call.
        /// </summary>
        private string _tempFolderPath = string.Empty;
        private string _fileName = string.Empty;
        /// <summary>
        /// Combined output path and its normalized form from the last PrepareExport.
        /// Checkdestination compares the two.
        /// </summary>
        private string _filepath = string.Empty;
        private string destinationpath = string.Empty;
        public ExportView(SPConnectionPageView connectionPage, string tempFolderPath)
        {
            InitializeComponent();
            _spConnectionPage = connectionPage;
            _tempFolderPath = tempFolderPath;
        }
       
        /// <summary>
        /// Reads the library's view document, takes the list ID and title from it, mounts the list
        /// cache, and appends one SPConnectionModel per visible or system field to ListItems. Any
        /// exception is only logged, so IsExport is not updated and the progress bar stays as it
        /// was.
        /// </summary>
        internal async Task ExportSharePointLibraryAsync(SPConnection connectionViewModel, string listUrl)
        {
            try
            {
                _listId = string.Empty;
                _listTitle = string.Empty;
                Uri webUri = new Uri(connectionViewModel.SPSiteConnectionUrl);
                // The list path used in the request is the path part of the connection URL,
                // without host or query. The listUrl argument is overwritten before use.
                listUrl = webUri.AbsolutePath;
                // Fetches the XML view document with retries. A null result is treated as an
                // invalid library in the else branch below.
                var result = await connectionViewModel._context.GetDocumentAsyncWithRetry(string.Format(Constants.ListViewURL, connectionViewModel._context.Web.Url, listUrl));
                if (result != null)
                {
                    var navigator = result.CreateNavigator();
                    // If the publishing node is absent, SelectSingleNode returns null and the
                    // invalid-library message is shown as for a missing ID node.
                    var pubnode = navigator.SelectSingleNode(Constants.PubNodePath,SPClaimsContext.DefaultNamespaces);
                    // Both the publishing node and the list ID node under it must exist. Otherwise
                    // the library is reported as invalid.
                    if (pubnode != null && pubnode.SelectSingleNode(Constants.ListPath, SPClaimsContext.DefaultNamespaces) != null)
                    {
                        // The node's text becomes the list ID. A value that is not a GUID makes
                        // the Guid constructor throw, and the catch below logs it.
                        _listId = pubnode.SelectSingleNode(Constants.ListPath, SPClaimsContext.DefaultNamespaces).ToString();
                        if (pubnode.SelectSingleNode(Constants.TitlePath, SPClaimsContext.DefaultNamespaces) != null)
                        {
                            // The title node is optional. When it is missing, the title comes from
                            // the mounted list cache further down.
                            _listTitle = pubnode.SelectSingleNode(Constants.TitlePath, SPClaimsContext.DefaultNamespaces).ToString();
                        }
                        connectionViewModel.id = new Guid(_listId);
                        connectionViewModel.listCache = new SPListCache(connectionViewModel._context, connectionViewModel._context.Web, connectionViewModel.id);
                        // MountAsync must finish before Title and CachedFields are read below.
                        await connectionViewModel.listCache.MountAsync();
                        if (string.IsNullOrEmpty(_listTitle))
                        {
                            _listTitle = connectionViewModel.listCache.Title;
                        }
                        foreach (SPFieldCache field in connectionViewModel.listCache.CachedFields)
                        {
                            // Keeps every non-hidden field, plus hidden fields whose internal name
                            // is in SystemFieldsList.
                            if (field.Hidden == false || SystemFieldsList.Contains(field.InternalName))
                            {
                                string res = "";
                                string current = field.FieldType;
                                // Maps the SharePoint type name to the label shown in the column
                                // grid. For example, DateTime becomes "Date & Time" and
                                // MultiChoice becomes "Multiple Choice". An unlisted type such as
                                // Text passes through unchanged.
                                switch (current)
                                {
                                    case "User":
                                        res = "User";
                                        break;
                                    case "Attachments":
                                        res = "Attachment";
                                        break;
                                    case "DateTime":
                                        res = "Date & Time";
                                        break;
                                    case "Lookup":
                                        res = "Lookup";
                                        break;
                                    case "Boolean":
                                        res = "Boolean";
                                        break;
                                    case "MultiChoice":
                                        res = "Multiple Choice";
                                        break;
                                    case "AllDayEvent":
                                        res = "All Day Event";
                                        break;
                                    case "Choice":
                                        res = "Choice";
                                        break;
                                    case "Computed":
                                        res = "Computed";
                                        break;
                                    default:
                                        res = field.FieldType;
                                        break;
                                }
                                // Entries are appended and start unselected. ListItems is not
                                // cleared here, so entries from an earlier load stay unless the
                                // caller clears them.
                                connectionViewModel.ListItems.Add(new SPConnectionModel() { FieldInternalName = field.InternalName, ColumnType = res, IsSelected = false, FieldDisplayName = field.DisplayName });
                            }
                        }
                        // A new dictionary replaces any earlier one, so it never carries lists
                        // from previous loads.
                        _allListsCache = new ConcurrentDictionary<Guid, SPListCache>();
                        if (_allListsCache.FirstOrDefault(m => m.Key == connectionViewModel.listCache.ID).Value == null)
                        {
                            _allListsCache.TryAdd(connectionViewModel.listCache.ID, connectionViewModel.listCache);
                        }
                        // Proposes the library title as the output file name.
                        txtMetadataFileName.Text = _listTitle;
                        IsExport = true;
                    }
                    else
                    {
                        System.Windows.Forms.MessageBox.Show(Note.INVALID_LIBRARY);
                        IsExport = false;
                        _spConnectionPage.loadingProgressBar.Visibility = Visibility.Collapsed;
                    }
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(Note.INVALID_LIBRARY);
                    IsExport = false;
                    _spConnectionPage.loadingProgressBar.Visibility = Visibility.Collapsed;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.Module_AppErrors, Constants.Category_GetListMetadata, ex.Message);
            }
        }

        /// <summary>
        /// Legacy counterpart of ExportSharePointLibraryAsync. It takes ID, title and fields from
        /// an already loaded Data.List instead of a view document and a mounted cache. It applies
        /// the same visibility filter and type labels. A null list shows the invalid-library
        /// message.
        /// </summary>
        internal async Task ExportLegacySharePointLibraryAsync(SPConnection connectionViewModel, Data.List list)
        {
            try
            {
                _listId = string.Empty;
                _listTitle = string.Empty;
                if (list != null)
                {
                    _listId = list.ID().ToString();
                    _listTitle = list.Title();
                    foreach (Data.Field field in list.Fields())
                    {
                        if (field.Hidden() == false || SystemFieldsList.Contains(field.InternalName()))
                        {
                            string res = "";
                            string current = field.Type();
                            // Same type-to-label mapping as the modern loader. Unlisted types are
                            // shown by their raw name.
                            switch (current)
                            {
                                case "User":
                                    res = "User";
                                    break;
                                case "Attachments":
                                    res = "Attachment";
                                    break;
                                case "DateTime":
                                    res = "Date & Time";
                                    break;
                                case "Lookup":
                                    res = "Lookup";
                                    break;
                                case "Boolean":
                                    res = "Boolean";
                                    break;
                                case "MultiChoice":
                                    res = "Multiple Choice";
                                    break;
                                case "AllDayEvent":
                                    res = "All Day Event";
                                    break;
                                case "Choice":
                                    res = "Choice";
                                    break;
                                case "Computed":
                                    res = "Computed";
                                    break;
                                default:
                                    res = field.Type();
                                    break;
                            }
                            connectionViewModel.ListItems.Add(new SPConnectionModel() { FieldInternalName = field.InternalName(), ColumnType = res, IsSelected = false, FieldDisplayName = field.getDisplayName() });
                        }
                    }
                    txtMetadataFileName.Text = _listTitle;
                    IsExport = true;
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(Note.INVALID_LIBRARY);
                    IsExport = false;
                    _spConnectionPage.loadingProgressBar.Visibility = Visibility.Collapsed;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.Module_AppErrors, Constants.Category_GetListMetadata, ex.Message);
            }

        }

        /// <summary>
        /// Handles the select-all checkbox. It rebinds this page to the connection page's view
        /// model, then sets IsSelected on every column to the checkbox state.
        /// </summary>
        private void chkSelectAllColumn_Click(object sender, RoutedEventArgs e)
        {            
            SPConnection connectionViewModel = _spConnectionPage.DataContext as SPConnection;
            this.DataContext = connectionViewModel;
            if ((sender as CheckBox).IsChecked.Value)
            {
                if (connectionViewModel.ListItems.Count > 0)
                {
                    foreach (var item in connectionViewModel.ListItems)
                    {
                        item.IsSelected = true;
                    }
                }
            }
            else
            {                
                foreach (var item in connectionViewModel.ListItems)
                {
                    item.IsSelected = false;
                }
            }
        }

        /// <summary>
        /// Applies SelectAllColumn to every column, then recomputes it from the columns. On an
        /// empty list no column is unselected, so SelectAllColumn ends as true even if it was
        /// false.
        /// </summary>
        public void CheckAllColumns(SPConnection connectionViewModel)
        {
            if (connectionViewModel.SelectAllColumn)
            {
                if (connectionViewModel.ListItems.Count > 0)
                {
                    foreach (var item in connectionViewModel.ListItems)
                    {
                        item.IsSelected = true;
                    }
                }
            }
            else
            {
                if (connectionViewModel.ListItems.Count > 0)
                {
                    foreach (var item in connectionViewModel.ListItems)
                    {
                        item.IsSelected = false;
                    }
                }
            }
            // SelectAllColumn is true only when no column is unselected. With 5 columns and 1
            // cleared, FirstOrDefault finds that column and the flag becomes false.
            if (connectionViewModel.ListItems.Where(i => i.IsSelected == false).FirstOrDefault() == null)
            {
                connectionViewModel.SelectAllColumn = true;
            }
            else
            {
                connectionViewModel.SelectAllColumn = false;
            }
        }
        /// <summary>
        /// Binds the page to the connection page's view model on load. The click handlers and
        /// PrepareExport read it back from DataContext.
        /// </summary>
        private void Export_PageLoaded(object sender, RoutedEventArgs e)
        {
            SPConnection connectionViewModel = _spConnectionPage.DataContext as SPConnection;
            this.DataContext = connectionViewModel;
        }
        /// <summary>
        /// Keeps the select-all box in step after a single column is toggled. With no columns the
        /// flag is left as it was.
        /// </summary>
        private void chkColumnName_Click(object sender, RoutedEventArgs e)
        {
            SPConnection connectionViewModel = this.DataContext as SPConnection;
            if (connectionViewModel.ListItems.Count > 0)
            {
                if (connectionViewModel.ListItems.Where(i => i.IsSelected == false).FirstOrDefault() == null)
                {
                    connectionViewModel.SelectAllColumn = true;
                }
                else
                {
                    connectionViewModel.SelectAllColumn = false;
                }
            }
            
        }
      
        /// <summary>
        /// Waits for the export pipeline to drain, then closes the xlsx writer if one was created,
        /// and the extractor's document. ConfigureAwait(false) affects only the rest of this
        /// method, and the caller's own await resumes on its captured context.
        /// </summary>
        private async Task CompleteSharePointExportForLibrary(ListExport listExport, EnumerateFileInfo info)
        {
            await listExport.Completion().ConfigureAwait(continueOnCapturedContext: false);
            if (listExport._xlsxFileWriter != null)
            {
                listExport._xlsxFileWriter.CloseWriter();
            }
            listExport._xlsxMetadataExtractor.CloseDocument();
        }
        /// <summary>
        /// Counts one exported item and shows it on the status page. Progress controls can only be
        /// touched on the UI thread, so ItemCount is only changed on that thread.
        /// </summary>
        private async Task ShowProgress(ListExport export)
        {
            // Awaiting the DispatcherOperation waits until the queued action has run on the UI
            // thread. Any exception inside the action is swallowed and does not reach the export.
            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {


                try
                {
                    var connection = new SPConnection();
                    _spConnectionPage._statusPageView.statusGrid.Visibility = Visibility.Visible;
                    _spConnectionPage._statusPageView.LoadingGrid.Visibility = Visibility.Collapsed;
                    _spConnectionPage._statusPageView.tbItemCount.Visibility = Visibility.Visible;
                    export.ItemCount++;
                    // Shows progress as processed of total, for example "37 of 120" after the 37th
                    // item.
                    _spConnectionPage._statusPageView.tbItemCount.Text = export.ItemCount + " of " + export._listCache.ItemCount;
                    _spConnectionPage._statusPageView.totalItemsProcessed.Text = export.ItemCount.ToString();
                    _spConnectionPage._statusPageView.totalItems.Text = export._listCache.ItemCount.ToString();
                    connection.SkippedItems = connection.listCache.ItemCount - connection.ItemsProcessed;

                }
                catch (Exception)
                {
                    
                }


            }));
        }

        /// <summary>
        /// Validates the form in a fixed order and shows the message for the first failed check. It
        /// returns true only when the destination check also passes. An exception in the checks
        /// themselves is logged and yields false.
        /// </summary>
        public bool PrepareExport()
        {
            try
            {
                SPConnection connectionViewModel = this.DataContext as SPConnection;
                _fileName = txtMetadataFileName.Text;
                validateresult = false;
                if (string.IsNullOrEmpty(txtMetadataFileName.Text))
                {
                    System.Windows.MessageBox.Show(Note.MetadataEmpty);
                }
                else if (string.IsNullOrWhiteSpace(txtExportLocation.Text))
                {
                    System.Windows.MessageBox.Show(Note.NullExportPath);
                }
                else if (_fileName.Length > 100)
                {
                    System.Windows.MessageBox.Show(Note.FileNameLenthExceeds);
                }
                else if (_fileName.StartsWith(Constants.CloseMetadata))
                {
                    System.Windows.MessageBox.Show(Note.FileNameStartWith);
                }
                else if (!(IsValidFileName(_fileName)))
                {
                    System.Windows.MessageBox.Show(Note.ProvideValidFileName);
                }
                else if (connectionViewModel.ListItems.Where(i => i.IsSelected).ToList().Count() == 0)
                {
                    System.Windows.MessageBox.Show(Note.PleaseSelectColumn);
                }
                else
                {
                    try
                    {
                        // The file checked here is the name plus the chosen extension, the file
                        // the export writes and the name searched for when it is opened afterwards.
                        _filepath = Path.Combine(txtExportLocation.Text, txtMetadataFileName.Text + cmbFileType.Text);
                        // GetFullPath normalizes the combined path. Checkdestination rejects the
                        // export when the normalized form differs from what the user typed.
                        destinationpath = Path.GetFullPath(_filepath);
                        validateresult = Checkdestination(destinationpath);
                    }
                    catch (Exception ex)
                    {
                        validateresult = false;
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ModuleCreatingFilesandFoldersmodule, Constants.CategoryCreatingFilesandFolders, ex.Message);
                        System.Windows.Forms.MessageBox.Show(string.Format(Note.UnknownError, ex.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ModuleCreatingFilesandFoldersmodule, Constants.CategoryCreatingFilesandFolders, ex.Message);
            }
            return validateresult;
        }
        /// <summary>
        /// Returns false when the name contains any character from Path.GetInvalidFileNameChars.
        /// For example, "a/b" fails on '/'. An empty name passes.
        /// </summary>
        public bool IsValidFileName(string filename)
        {
            var invalidChars = Path.GetInvalidFileNameChars();
            foreach (char item in invalidChars)
            {
                if (filename.Contains(item))
                {
                    return false;
                }
            }
            return true;

        }
        /// <summary>
        /// Checks the normalized destination in order: unchanged by normalization, has a file name,
        /// asks before overwriting an existing file, and offers to create a missing folder. Only
        /// the first matching case applies.
        /// </summary>
        public bool Checkdestination(string DestinationPath)
        {
            bool Valid = false;
            // A relative location, or one with "." or ".." segments, changes under GetFullPath and
            // is rejected here.
            if (!String.Equals(_filepath, DestinationPath))
            {
                System.Windows.MessageBox.Show(Note.NotCorrectpath);
                Valid = false;
            }
            else if (Path.GetExtension(DestinationPath) == null)
            {
                System.Windows.MessageBox.Show(Note.ExtensionNotProvided);
                Valid = false;
            }
            else if (Path.GetFileNameWithoutExtension(_filepath) == string.Empty)
            {
                System.Windows.MessageBox.Show(Note.NullFileName);
                Valid = false;
            }
            else if (File.Exists(_filepath))
            {
                if (System.Windows.Forms.MessageBox.Show(Note.FileNameAlreadyExists1 + _fileName + Note.FileNameAlreadyExists2, Note.overriteFile, System.Windows.Forms.MessageBoxButtons.OKCancel) == System.Windows.Forms.DialogResult.OK)
                {
                    Valid = true;
                }
                else
                {
                    Valid = false;
                }
            }
            else if (!System.IO.Directory.Exists(Path.GetDirectoryName(DestinationPath)))
            {
                if (System.Windows.Forms.MessageBox.Show(Note.DirectoryNotFoundMessage, Note.CreateDirectoryTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.OK)
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(DestinationPath));
                    Valid = true;
                }
                else
                {
                    Valid = false;
                }
            }
            else
            {
                Valid = true;
            }
            return Valid;
        }

        /// <summary>
        /// Runs the export for the chosen server version. The button is disabled at the start and
        /// re-enabled when validation fails, when the modern export finishes, or when the legacy
        /// task's continuation runs. If an exception is thrown after the button was disabled, this
        /// handler reports it and enables the button again.
        /// </summary>
        private async void btnStartExport_Click(object sender, RoutedEventArgs e)
        {
            // The outer catch covers the whole handler, including the awaited modern export. The
            // final log line below runs in every outcome.
            try
            {
                btnStartExport.IsEnabled = false;
                if (PrepareExport() == true)
                {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, Constants.ModuleExportdatatoexcelmodule, Constants.CategoryExportingMetadata, Constants.ExportingMetadataSubject);
                    NavigationService.Navigate(_spConnectionPage._statusPageView);

                    var connectionViewModel = this.DataContext as SPConnection;

                    // Version families up to 2, which include SharePoint 2010 as the branch below
                    // shows, use the organizer-based legacy export. All others use ListExport.
                    if ((int)connectionViewModel._context.VersionFamily <= 2)
                    {
                        string fileExtensionLegacy = Constants.CsvExt;
                        // In this branch, index 1 of the file type box means xlsx and any other
                        // index means CSV.
                        if (cmbFileType.SelectedIndex == 1)
                        {
                            fileExtensionLegacy = Constants.XlsxExt;
                        }
                        _spConnectionPage._settings.MetadataFile.FileName = txtMetadataFileName.Text;
                        _spConnectionPage._settings.ExportFile.MetadatafilePath = txtExportLocation.Text;
                        // The legacy path writes to the name plus extension, the name
                        // OnLegacyExportCompleted searches for.
                        _spConnectionPage._organizer.Data().filepath = Path.Combine(txtExportLocation.Text, txtMetadataFileName.Text + fileExtensionLegacy);
                        _spConnectionPage._organizer.Data().sheetname = Constants.CloseMetadata;
                        // The legacy export receives selected columns by display name. The field
                        // lists below are built from every column, selected or not.
                        _spConnectionPage._settings.MetadataFile.SelectedColumns = connectionViewModel.ListItems.Where(i => i.IsSelected).Select(i => i.FieldDisplayName).ToList();
                        _spConnectionPage._organizer.Data().dictfieldtypes = new Dictionary<string, string>();
                        _spConnectionPage._organizer.Data().fields = new List<Data.Field>();
                        // Index 0 of the version box turns off alldetails. Any other index turns
                        // it on.
                        if (cmbVersion.SelectedIndex == 0)
                        {
                            _spConnectionPage._organizer.Data().alldetails = false;
                        }
                        else
                        {
                            _spConnectionPage._organizer.Data().alldetails = true;
                        }
                        foreach (var item in connectionViewModel.ListItems)
                        {
                            // Dictionary.Add throws on a repeated internal name. The outer catch
                            // then reports the error and re-enables the button.
                            _spConnectionPage._organizer.Data().dictfieldtypes.Add(item.FieldInternalName, item.ColumnType);
                            _spConnectionPage._organizer.Data().fields.Add(_spConnectionPage._organizer.List().Field(item.FieldInternalName));
                        }
                        // With alldetails on and at least one column, the file reference field is
                        // added with type "Special". SharePoint 2010 uses its own internal name
                        // for that field.
                        if (_spConnectionPage._organizer.Data().alldetails && connectionViewModel.ListItems.Count() > 0)
                        {
                            if (connectionViewModel._context.VersionFamily == SPVersionFamily.SharePoint2010)
                            {
                                _spConnectionPage._organizer.Data().dictfieldtypes.Add(Constants.InternalNameFileRef2010, "Special");
                                if (_spConnectionPage._organizer.List() != null)
                                {
                                    _spConnectionPage._organizer.Data().fields.Add(_spConnectionPage._organizer.List().Field(Constants.InternalNameFileRef2010));
                                }
                            }
                            else
                            {
                                _spConnectionPage._organizer.Data().dictfieldtypes.Add(Constants.InternalNameFileRef, "Special");
                                if (_spConnectionPage._organizer.List() != null)
                                {
                                    _spConnectionPage._organizer.Data().fields.Add(_spConnectionPage._organizer.List().Field(Constants.InternalNameFileRef));
                                }
                            }
                        }
                        // The legacy export runs on a worker task that is not awaited. The handler
                        // returns at once, and the button stays disabled until
                        // OnLegacyExportCompleted runs. The closing log line is therefore written
                        // before the export ends.
                        Task.Factory.StartNew(() =>
                        {
                            (_spConnectionPage._organizer.Data()).OutputCultureInfo = CultureInfo.CurrentCulture;
                            string legacyPath = (_spConnectionPage._organizer.Data()).filepath;
                            // The writer follows the chosen file type, as the file name does.
                            (_spConnectionPage._organizer.Data()).writer = fileExtensionLegacy == Constants.CsvExt
                                ? (IMetadataWriter)new CsvFileWriter(Path.GetFileNameWithoutExtension(legacyPath), new CsvMetadataExtractor(), new List<string>(), new List<string>(), legacyPath)
                                : new XlsxFileWriter(legacyPath);
                            (_spConnectionPage._organizer.Data()).overwrite();
                            // The organizer's data is prepared, the list metadata is exported, and
                            // the data is closed, in that order, all on the worker thread.
                            _spConnectionPage._organizer.List().ExportMetadata(@"\", connectionViewModel.SPSiteConnectionUrl, ListCache.Version.current, _tempFolderPath);
                            (_spConnectionPage._organizer.Data()).close();
                        }).ContinueWith(this.OnLegacyExportCompleted);
                    }
                    else
                    {
                        //============ Prepareing Arguments========================
                        _spConnectionPage._settings.ListURL = connectionViewModel.SPSiteConnectionUrl;
                        // The modern export takes its connection details, column choices, output
                        // file and traversal options from the settings object shared with the
                        // connection page.
                        _spConnectionPage._settings.UserName = _spConnectionPage.ProfileComboBox.Text;
                        _spConnectionPage._settings.Authentication = (Pelvera.DocKIT.Utilities.RequestManagement.SPAuthenticationMode)_spConnectionPage.SPConnectionOptions.SelectedIndex;
                        _spConnectionPage._settings.SiteName = connectionViewModel._context.Web.Title;
                        _spConnectionPage._settings.profileManager.ProfileName = _spConnectionPage.SPConnectionOptions.Text;
                        _spConnectionPage._settings.listdetails.listid = _listId;
                        _spConnectionPage._settings.listdetails.listname = _listTitle;

                        _spConnectionPage._settings.MetadataFile.SelectedColumns = connectionViewModel.ListItems.Where(i => i.IsSelected).Select(i => i.FieldDisplayName).ToList();
                        _spConnectionPage._settings.MetadataFile.SelectedColumnTypes = connectionViewModel.ListItems.Where(i => i.IsSelected).Select(i => i.ColumnType).ToList();
                        _spConnectionPage._settings.ExportFile.OpenExcel = chkOpenMetadata.IsChecked.Value;
                        _spConnectionPage._settings.ExportFile.MetadatafilePath = txtExportLocation.Text;
                        string fileExtension = null;
                        // Index CSV of FileTypeOption gives the CSV extension. Every other index
                        // gives xlsx.
                        if (cmbFileType.SelectedIndex == (int)FileTypeOption.CSV)
                        {
                            fileExtension = Constants.CsvExt;
                        }
                        else
                        {
                            fileExtension = Constants.XlsxExt;
                        }
                        _spConnectionPage._settings.MetadataFile.FilePath = (Path.Combine(txtExportLocation.Text, txtMetadataFileName.Text + fileExtension));
                        _spConnectionPage._settings.MetadataFile.FileType = (FileTypeOption)cmbFileType.SelectedIndex;
                        _spConnectionPage._settings.MetadataFile.SheetName = _listTitle;
                        _spConnectionPage._settings.FolderOptions.TraversalOption = cmbTraversalOptions.SelectedIndex == 0 ? FolderTraversalOption.AllFilesAndFolders : FolderTraversalOption.TopLevelFoldersAndFilesOnly;
                        _spConnectionPage._settings.ExportFile.ExportAbsolute = RadExportAbsolute.IsChecked.Value;
                        _spConnectionPage._settings.VersionOption.VersionOption = (VersionType)cmbVersion.SelectedIndex;
                        _spConnectionPage._settings.MetadataFile.FileName = txtMetadataFileName.Text;
                        // A top-level folder is created only when all files and folders are
                        // traversed.
                        if (_spConnectionPage._settings.FolderOptions.TraversalOption == FolderTraversalOption.AllFilesAndFolders)
                        {
                            _spConnectionPage._settings.FolderOptions.CreateTopLevelFolder = true;
                        }
                        else
                        {
                            _spConnectionPage._settings.FolderOptions.CreateTopLevelFolder = false;
                        }

                        // The working path is the export folder, then the file name, then the
                        // export time in Constants.DateTimeFormat, then the list title. Both path
                        // fields of info start at this location.
                        string combinedPath = System.IO.Path.Combine(ListMetadataCollatorSettings.ExportFolderPath, txtMetadataFileName.Text);
                        var listurl = connectionViewModel._context.Web.Url + string.Format(Constants.ListURLText, connectionViewModel.ID.ToString());
                        var exporttime = DateTime.Now.ToString(Constants.DateTimeFormat);
                        var strMetadataPathTime = Path.Combine(combinedPath, exporttime, _listTitle);
                        EnumerateFileInfo info = new EnumerateFileInfo
                        {
                            URL = listurl,
                            SiteURL = connectionViewModel._context.Web.Url,
                            ListName = _listTitle,
                            Splititemid = "",
                            ListID = connectionViewModel.ID.ToString(),
                            WebId = connectionViewModel._context.Web.ID.ToString(),
                            path = strMetadataPathTime,
                            originalMetadataPath = strMetadataPathTime,
                            ListServerRelativeUrl = connectionViewModel.listCache.ServerRelativeUrl,
                        };
                        info.fields = connectionViewModel.ListItems.Where(i => i.IsSelected).Select(i => i.FieldInternalName).ToList();
                        info.DisplayFields = connectionViewModel.ListItems.Where(i => i.IsSelected).Select(i => i.FieldDisplayName).ToList();
                        // "_Level" is placed first in both the display and internal name lists so
                        // their positions stay aligned. Selecting Title and Modified gives
                        // ["_Level", "Title", "Modified"] on each side.
                        List<string> levelFields = new List<string>();
                        levelFields.Add("_Level");
                        levelFields.AddRange(info.DisplayFields);
                        info.DisplayFields = levelFields;
                        List<string> levelFields1 = new List<string>();
                        levelFields1.Add("_Level");
                        levelFields1.AddRange(info.fields);
                        info.fields = levelFields1;
                        int itemCount = 0;
                        // ListExport is disposed only after the export and the writer and
                        // extractor cleanup have finished. ItemCount is read before disposal.
                        using (ListExport exportlibrary = new ListExport(_spConnectionPage._settings, _spConnectionPage._cts, _allListsCache, _metadataExtractor, connectionViewModel.listCache))
                        {
                            // Each progress call runs ShowProgress, which increments ItemCount on
                            // the UI thread.
                            exportlibrary.ShowProgress = () => ShowProgress(exportlibrary);
                            exportlibrary.ItemCount = 0;
                                // Execution resumes on the UI thread after these awaits, so the
                                // status controls below can be updated directly.
                                await exportlibrary.ExportMetadata(info);
                                await CompleteSharePointExportForLibrary(exportlibrary, info);
                                itemCount = exportlibrary.ItemCount;
                         }
                        _spConnectionPage._statusPageView.totalItems.Visibility = System.Windows.Visibility.Visible;
                        _spConnectionPage._statusPageView.totalItemsProcessed.Visibility = System.Windows.Visibility.Visible;
                        _spConnectionPage._statusPageView.skippedCount.Visibility = System.Windows.Visibility.Visible;
                        connectionViewModel.ItemsProcessed = itemCount;
                        // Skipped items are the list's item count minus the processed count. For
                        // example, 120 items with 118 processed gives 2.
                        connectionViewModel.SkippedItems = connectionViewModel.listCache.ItemCount - connectionViewModel.ItemsProcessed;
                        connectionViewModel.TotalItemsProcessed = itemCount;
                        // Looks in the export folder for the file named by the name box plus the
                        // file type box text, case-insensitively. The first match is passed to
                        // Process.Start.
                        if (_spConnectionPage._settings.ExportFile.OpenExcel)
                        {
                            DirectoryInfo destinationFolderPath = new DirectoryInfo(_spConnectionPage._settings.ExportFile.MetadatafilePath);
                            foreach (FileInfo f in destinationFolderPath.EnumerateFiles())
                            {
                                if (string.Equals(f.Name.Trim(), txtMetadataFileName.Text.Trim() + cmbFileType.Text.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    Process.Start(f.FullName);
                                    break;
                                }
                            }
                        }
                        _spConnectionPage._statusPageView.completedStatus.Visibility = System.Windows.Visibility.Visible;

                        btnStartExport.IsEnabled = true;
                        _spConnectionPage._statusPageView.btnCancel.IsEnabled = true;
                        // Both conditions hold, because the lines just above set them. The OK
                        // button is shown and the page navigates back to the connection page.
                        if ((_spConnectionPage._statusPageView.completedStatus.Visibility) == Visibility.Visible)
                            _spConnectionPage._statusPageView.btnOk.Visibility = Visibility.Visible;
                        if (_spConnectionPage._statusPageView.btnCancel.IsEnabled)
                        {
                            _spConnectionPage.loadingProgressBar.Visibility = System.Windows.Visibility.Collapsed;
                            NavigationService.Navigate(_spConnectionPage);
                        }
                        info = null;
                    }
                }
                else
                {
                    btnStartExport.IsEnabled = true;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ModuleExportdatatoexcelmodule, Constants.CategoryExportingMetadata, ex.Message);
                btnStartExport.IsEnabled = true;
                System.Windows.Forms.MessageBox.Show(string.Format(Note.UnknownError, ex.Message));

            }
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteLine(Guid.Empty, Constants.ModuleExportdatatoexcelmodule, Constants.CategoryExportingMetadata, Constants.End_Message);
        }
        /// <summary>
        /// If the dialog returns an empty path, for example when it is cancelled, the location box
        /// keeps its text. Otherwise the chosen folder replaces it.
        /// </summary>
        private void btnBrowseExportLocation_Click(object sender, RoutedEventArgs e)
        {
            FolderBrowserDialog folder = new FolderBrowserDialog();
            folder.ShowDialog();
            if (folder.SelectedPath == "")
            {
                folder.SelectedPath = txtExportLocation.Text;
            }
            else
            {
                txtExportLocation.Text = folder.SelectedPath;
            }

        }

        private void cmbFileType_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }

        /// <summary>
        /// Continuation for the legacy worker task. It marshals to the UI thread with
        /// Dispatcher.Invoke because it touches controls. A faulted export is reported as an error
        /// rather than shown as completed.
        /// </summary>
        void OnLegacyExportCompleted(Task T)
        {
            // The status controls are updated the same way in both outcomes: the grids are
            // collapsed and the legacy OK button is shown. The completed status appears only when
            // the task did not fault.
            this.Dispatcher.Invoke(() =>
            {
                
                // The innermost exception message is logged and shown, and the output file is not
                // opened.
                if (T.IsFaulted)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ModuleExportdatatoexcelmodule, Constants.CategoryExportingMetadata, T.Exception.GetBaseException().Message);
                    System.Windows.Forms.MessageBox.Show(string.Format(Note.UnknownError, T.Exception.GetBaseException().Message));
                }
                else if ((bool)(_spConnectionPage._settings.ExportFile.OpenExcel == true))
                {
                    DirectoryInfo destinationFolderPath = new DirectoryInfo(_spConnectionPage._settings.ExportFile.MetadatafilePath);
                    // Opens the first file in the export folder whose name matches the file name
                    // plus the file type box text, ignoring case.
                    foreach (FileInfo f in destinationFolderPath.EnumerateFiles())
                    {
                        if (string.Equals(f.Name.Trim(), txtMetadataFileName.Text.Trim() + cmbFileType.Text.Trim(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            Process.Start(f.FullName);
                            break;
                        }
                    }
                }
                btnStartExport.IsEnabled = true;
                _spConnectionPage._statusPageView.statusGrid.Visibility = Visibility.Collapsed;
                _spConnectionPage._statusPageView.LoadingGrid.Visibility = Visibility.Collapsed;
                _spConnectionPage._statusPageView.btnOkLegacy.Visibility = Visibility.Visible;
                if (!T.IsFaulted)
                    _spConnectionPage._statusPageView.completedStatus.Visibility = System.Windows.Visibility.Visible;
            });
        }
    }

}
