/*
 * Exports file and folder metadata from the folders listed in the shared ProjectViewModel into one
 * output, through the XLSX extractor, the CSV writer or TxtFileWriter, at a path built from the
 * page's folder, name and format fields. The Generate handler either creates a new output and
 * handles the first item itself, passing each later item to AdavncedProperty, or, when the output
 * already exists and the user agrees, hands the whole run to AppendProperty. Each item is read
 * either one level deep or through one of the three recursive IncludeSubFolders helpers, and every
 * path they find goes to GetFileProperties or GetFolderProperties. Those two build one row per
 * path, keyed by the selected column names, and write it through the writer field the caller
 * opened. A writer must therefore be created before any row method runs and closed after the item.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Diagnostics;
using Pelvera.SPArchiver.Core.Export;
using System.IO;
using System.Data;
using System.Threading.Tasks;
using System.Security.AccessControl;
using System.Security.Principal;
using FileSystem = Pelvera.DocKIT.Utilities.FileSystem;
using MVVMSample;
using MVVMSample.ViewModel;
using System.Windows.Threading;
using System.IO.Compression;

namespace Pelvera.FSMetaX
{
    /// <summary>
    /// Interaction logic for FSMetaXMetaDataExport.xaml
    /// </summary>
    public partial class FSMetaXMetaDataExport : Page
    {
        DataTable _propertyTable = new DataTable();
        /// <summary>
        /// Scratch list for the recursive helpers. Each call clears it and refills it through the
        /// dispatcher with the paths of one folder level, then reads those paths back. All levels
        /// share it, so a level reads the whole list before it recurses, and the next call clears
        /// it.
        /// </summary>
        ListView Exportlistview = new ListView();
        /// <summary>
        /// Second scratch list, used only by AllItemsIncludeSubFolders. It holds one level's file
        /// paths while Exportlistview holds that level's folder paths.
        /// </summary>
        ListView Filelistview = new ListView();
        public StreamWriter _gstreamWriter;
        public string[] _inputProperties;

        /// <summary>
        /// Folder of the item being exported, set by the Generate loop before each item.
        /// AdavncedProperty reads this field instead of taking the folder as a parameter.
        /// </summary>
        public string TargetedPath = "";
        /// <summary>
        /// Subfolder option text of the current item. A value equal to Global.Includesubfolder
        /// selects only the direct children of the folder. A value equal to
        /// StringTable.StringAt7074Len38() selects the recursive helpers.
        /// </summary>
        public string IsIncludeSubFolder = "";
        /// <summary>
        /// Selected column names for the row being built. Both row methods overwrite it from their
        /// UsersList argument at the start of every row.
        /// </summary>
        public string[] _specificProperties;

        /// <summary>
        /// XLSX document of the current item. The row methods write into it, so the caller must
        /// create or open it, add a sheet and write the headers before any row, and close it
        /// afterwards.
        /// </summary>
        XlsxMetadataExtractor _xlsxMetadataExtractor;
        private CsvMetadataExtractor _csvMetadataExtractor;
        /// <summary>
        /// CSV writer of the current item. GetFileProperties and GetFolderProperties write their
        /// CSV rows through it.
        /// </summary>
        private CsvFileWriter _csvFileWriter;
        /// <summary>
        /// Used when the format text equals StringTable.StringAt6888Len6(). The folder row method
        /// also writes through it for any format that is neither XLSX nor CSV.
        /// </summary>
        private TxtFileWriter _txtFileWriter;
        public int changecount=1;
        /// <summary>
        /// Carries a row from the non-XLSX lookup to the CSV or TXT writer. It holds one entry
        /// keyed by StringTable.StringAt3640Len6(), whose value maps each selected column name to
        /// its text.
        /// </summary>
        private Dictionary<string, Dictionary<string, string>> Data;

        FsMetaDataRequiredFileUI FSMetaXUi;
        /// <summary>
        /// Root-row flag for AllItemsIncludeSubFolders. The Generate and Append loops set it to
        /// zero before each item.
        /// </summary>
        private int count;
        /// <summary>
        /// The page takes the DataContext of the given FsMetaDataRequiredFileUI once, here. Every
        /// later `DataContext as ProjectViewModel` therefore reads that page's view model. The
        /// sheet name box starts disabled until the format list enables it.
        /// </summary>
        public FSMetaXMetaDataExport(FsMetaDataRequiredFileUI fsMetaDataRequiredFileUI)
        {
            InitializeComponent();
            metadataSheetName.IsEnabled = false;
            FSMetaXUi = fsMetaDataRequiredFileUI;
            this.DataContext = FSMetaXUi.DataContext;
            
            // Creates Global.ProgramFiles when it is missing. Directory.CreateDirectory also
            // succeeds for a folder that already exists, so the check only skips a call that is
            // not needed.
            if (!Directory.Exists(Global.ProgramFiles))
            {
                Directory.CreateDirectory(Global.ProgramFiles);
            }
        }

        /// <summary>
        /// To fetch the directory by clicking the "Browser" button
        /// </summary>
        private void BrowseButton_Click(object sender, RoutedEventArgs e)
        {
            // Any exception from the folder dialog is swallowed, and the path box keeps its old
            // text.
            try
            {
                var dialog = new System.Windows.Forms.FolderBrowserDialog();
                dialog.ShowDialog(); //Opens a Dialog Box to select the Folder.
                string folderName = dialog.SelectedPath;
                // SelectedPath stays empty when the dialog is cancelled without a selection. In
                // that case the text box is left as it was.
                if (folderName != "")
                {
                    MetadataFolderPathTextBox.Text = folderName;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Runs the export on the UI thread's async flow. It disables the button and checks, in
        /// order, that the output folder exists and the file name is non-blank. It then either
        /// appends to an existing output or creates a new one item by item. The failure paths and
        /// the catch hide the progress bar and enable the button again.
        /// </summary>
        private async void cmdGenerate_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Kept disabled for the length of the run, so a second click cannot start another
                // export over the same writer fields and scratch lists.
                cmdGenerate.IsEnabled = false;
                string metadataFolderPath = string.Empty;
                string metadataFileNameTextBox = string.Empty;
                string metadataFileFormat = string.Empty;
                string metadatasheetname = string.Empty;
                ProjectViewModel connectionviewModel = null;
                // Awaiting the DispatcherOperation waits until the lambda has run, so the captured
                // texts and view model are set before the code below reads them.
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    loadingProgrssBar.Visibility = Visibility.Visible;
                    metadataFolderPath = MetadataFolderPathTextBox.Text;
                    metadataFileNameTextBox = MetadataFileNameTextBox.Text;
                    metadataFileFormat = MetadataFileFormat.Text;
                    metadatasheetname = metadataSheetName.Text;
                    // `as` yields null when DataContext is not a ProjectViewModel. The first use
                    // below then throws, and the catch at the end reports the message.
                    connectionviewModel = this.DataContext as ProjectViewModel;
                }));

                List<string> temp = new List<string>();
                // Makes sure the column named by StringTable.StringAt1038Len8() is in the list and
                // comes first. When _userList lacks it, the list is copied, cleared, given that
                // name and refilled in its old order, so [A, B] becomes [key, A, B]. A list that
                // already holds the key anywhere is left unchanged. The row methods store each
                // item's full path under this same key in their value dictionaries.
                if (!connectionviewModel._userList.Contains(StringTable.StringAt1038Len8()))
                {
                    foreach (var s in connectionviewModel._userList)
                    {
                        temp.Add(s);
                    }
                    connectionviewModel._userList.Clear();
                    connectionviewModel._userList.Add(StringTable.StringAt1038Len8());
                    foreach (var s in temp)
                    {
                        connectionviewModel._userList.Add(s);
                    }
                }

                // A missing output folder skips everything below and goes to the last else branch.
                if (Directory.Exists(metadataFolderPath))
                {
                    if (metadataFileNameTextBox != "")
                    {
                        // Output path: folder, a backslash, the name, a dot and the format text.
                        // For folder C:\Out, name report and format text csv, the path is
                        // C:\Out\report.csv. The same concatenation is repeated wherever the
                        // writers need the path.
                        string URL = metadataFolderPath + @"\" + metadataFileNameTextBox + "." +metadataFileFormat;

                        // An existing output is never overwritten here. The user chooses between
                        // appending through AppendProperty and stopping.
                        if (System.IO.File.Exists(URL))
                        {
                            // Hidden before the modal question so the bar is not left running
                            // behind it. AppendProperty shows the bar again when it starts.
                            loadingProgrssBar.Visibility = Visibility.Collapsed;
                            if (System.Windows.Forms.MessageBox.Show(StringTable.StringAt13154Len38() + System.Environment.NewLine + System.Environment.NewLine + StringTable.StringAt11828Len72(), StringTable.StringAt10968Len38(), System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                            {
                                // AppendProperty loops over all items itself, reports its own
                                // errors and enables the button when it ends. Nothing else in this
                                // branch follows it.
                                await AppendProperty();
                            }
                            else
                            {
                                cmdGenerate.IsEnabled = true;
                            }
                        }
                        else
                        {
                            // One pass per entry of ItemsCollection. The first pass creates the
                            // output and writes its headers here. Each later pass goes through
                            // AdavncedProperty, which reopens the same output and adds to it. With
                            // no items, the loop is skipped and only the completion question
                            // follows.
                            for (int val = 0; val < connectionviewModel.ItemsCollection.Count; val++)
                            {
                                // Stored in fields rather than locals because AdavncedProperty
                                // reads them without parameters.
                                TargetedPath = connectionviewModel.ItemsCollection[val].folderpath;
                                IsIncludeSubFolder = connectionviewModel.ItemsCollection[val].FolderoptionsText;
                                count = 0;
                                if (val != 0)
                                {
                                    await AdavncedProperty();
                                }
                                else
                                {
                                    // A new XLSX output needs a non-blank sheet name. The first
                                    // item's sheet uses the name as typed, while each later item
                                    // gets a number appended in AdavncedProperty.
                                    if (metadataFileFormat == Global.XLSX)
                                    {
                                        if (!string.IsNullOrWhiteSpace(metadataSheetName.Text))
                                        {
                                            _xlsxMetadataExtractor = new XlsxMetadataExtractor();
                                            _xlsxMetadataExtractor._fileName = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + MetadataFileFormat.Text;
                                            // CreateDocument makes the new XLSX file. A false
                                            // result stops the whole run with a message that names
                                            // the path, before any sheet or row is written.
                                            if (!_xlsxMetadataExtractor.CreateDocument())
                                            {
                                                loadingProgrssBar.Visibility = Visibility.Collapsed;
                                                MessageBox.Show(StringTable.StringAt10304Len104() + _xlsxMetadataExtractor._fileName + ".Please try again.", Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                                                cmdGenerate.IsEnabled = true;
                                                return;
                                            }
                                            // The sheet must exist before WriteColumnsInSheet
                                            // writes the header row. A false result also stops the
                                            // run.
                                            if (!_xlsxMetadataExtractor.CreateNewWorkSheetPartForLibrary(metadataSheetName.Text))
                                            {
                                                loadingProgrssBar.Visibility = Visibility.Collapsed;
                                                cmdGenerate.IsEnabled = true;
                                                MessageBox.Show(StringTable.StringAt8740Len38(), Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                                                return;
                                            }                                        

                                            // Headers come from UserList, and the row methods
                                            // later receive the same UserList as their column
                                            // list.
                                            _xlsxMetadataExtractor.WriteColumnsInSheet(connectionviewModel.UserList);

                                        }
                                        else
                                        {
                                            loadingProgrssBar.Visibility = Visibility.Collapsed;
                                            cmdGenerate.IsEnabled = true;
                                            MessageBox.Show(StringTable.StringAt8740Len38(), Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                                            return;
                                        }
                                    }
                                    else if (metadataFileFormat == Global.CSV)
                                    {
                                        // This path equals URL, and the writer receives both.
                                        string _fileName = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + metadataFileFormat;
                                        var extractor = new CsvMetadataExtractor();
                                        // The CSV writer gets a fresh CsvMetadataExtractor, the
                                        // path and the column list. CreateDocument then creates
                                        // the file, and WriteColumnsInSheet writes the header
                                        // line. A false result from CreateDocument stops the run.
                                        _csvFileWriter = new CsvFileWriter(_fileName, extractor, connectionviewModel.UserList, URL);
                                        if (!_csvFileWriter.CreateDocument(URL, connectionviewModel.UserList))
                                        {
                                            loadingProgrssBar.Visibility = Visibility.Collapsed;
                                            MessageBox.Show(StringTable.StringAt10304Len104() + _fileName + ".Please try again.", Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                                            cmdGenerate.IsEnabled = true;
                                            return;
                                        }
                                        _csvFileWriter.WriteColumnsInSheet();
                                    }
                                    else if (metadataFileFormat == StringTable.StringAt6888Len6())
                                    {
                                        // Same sequence as for CSV, but through TxtFileWriter, for
                                        // the format text StringTable.StringAt6888Len6(). It still
                                        // uses a CsvMetadataExtractor.
                                        string _fileName = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + metadataFileFormat;
                                        var extractor = new CsvMetadataExtractor();
                                        _txtFileWriter = new TxtFileWriter(_fileName, extractor, connectionviewModel.UserList, URL);
                                        if (!_txtFileWriter.CreateDocument(URL, connectionviewModel.UserList))
                                        {
                                            loadingProgrssBar.Visibility = Visibility.Collapsed;
                                            MessageBox.Show(StringTable.StringAt10304Len104() + _fileName + ".Please try again.", Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                                            cmdGenerate.IsEnabled = true;
                                            return;
                                        }
                                        _txtFileWriter.WriteColumnsInSheet();
                                    }
                                    // With Global.Includesubfolder, only the direct children of
                                    // TargetedPath are read, with no recursion. Files reads the
                                    // files, Folders the subfolders, and Both the subfolders first
                                    // and then the files. TargetedPath itself gets no row on these
                                    // paths.
                                    if (connectionviewModel._radioButtonOption == Global.Files && IsIncludeSubFolder == Global.Includesubfolder)
                                    {
                                        // Each path gets one row through GetFileProperties. The
                                        // row is written inside that call, so nothing is collected
                                        // here.
                                        foreach (string dirname in Directory.GetFiles(TargetedPath))
                                        {
                                            var fileName = new DirectoryInfo(dirname).Name;
                                            await GetFileProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                                        }
                                    }
                                    if (connectionviewModel._radioButtonOption == Global.Folders && IsIncludeSubFolder == Global.Includesubfolder)
                                    {
                                        foreach (string dirname in Directory.GetDirectories(TargetedPath))
                                        {
                                            var fileName = new DirectoryInfo(dirname).Name;
                                            await GetFolderProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                                        }
                                    }
                                    // For Both, folder rows come before file rows, which is the
                                    // same order AllItemsIncludeSubFolders uses at each level.
                                    if (connectionviewModel._radioButtonOption == Global.Both && IsIncludeSubFolder == Global.Includesubfolder)
                                    {
                                        foreach (string dirname in Directory.GetDirectories(TargetedPath))
                                        {
                                            var fileName = new DirectoryInfo(dirname).Name;
                                            await GetFolderProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                                        }
                                        foreach (string dirname in Directory.GetFiles(TargetedPath))
                                        {
                                            var fileName = new DirectoryInfo(dirname).Name;
                                            await GetFileProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                                        }
                                    }
                                    // With the option text StringTable.StringAt7074Len38(), the
                                    // recursive helpers walk the whole tree below TargetedPath.
                                    // Each helper swallows its own errors, so a failure there
                                    // never reaches this handler's catch.
                                    if (connectionviewModel._radioButtonOption == Global.Files && IsIncludeSubFolder == StringTable.StringAt7074Len38())
                                    {
                                        await FileOnlyIncludeSubFolders(TargetedPath, connectionviewModel);
                                    }
                                    if (connectionviewModel._radioButtonOption == Global.Folders && IsIncludeSubFolder == StringTable.StringAt7074Len38())
                                    {
                                        await FolderOnlyIncludeSubFolders(TargetedPath, connectionviewModel);
                                    }
                                    if (connectionviewModel._radioButtonOption == Global.Both && IsIncludeSubFolder == StringTable.StringAt7074Len38())
                                    {
                                        await AllItemsIncludeSubFolders(TargetedPath, connectionviewModel);
                                    }

                                    // Closes the writer chosen by the format text in the combo
                                    // box. Any format other than XLSX or CSV closes
                                    // _txtFileWriter. A later item reopens the output in
                                    // AdavncedProperty.
                                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        if (MetadataFileFormat.Text == Global.XLSX)
                                        {
                                            _xlsxMetadataExtractor.CloseWriter();
                                            _xlsxMetadataExtractor.CloseDocument();
                                        }
                                        else if (MetadataFileFormat.Text == Global.CSV)
                                        {
                                            _csvFileWriter.Closewriter();
                                        }
                                        else
                                        {
                                            _txtFileWriter.Closewriter();
                                        }
                                    }));
                                }
                            }
                            DirectoryInfo dirPath = new DirectoryInfo(URL);

                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                loadingProgrssBar.Visibility = Visibility.Collapsed;
                            }));
                            // Offers to open the result. On Yes, the output path is passed to
                            // Process.Start.
                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                loadingProgrssBar.Visibility = Visibility.Collapsed;
                                if (System.Windows.Forms.MessageBox.Show(StringTable.StringAt478Len76() + URL + System.Environment.NewLine + System.Environment.NewLine + StringTable.StringAt15182Len78(), "FSMetaX", System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                                {
                                    Process.Start(URL);
                                }
                            }));
                            cmdGenerate.IsEnabled = true;
                        }
                    }
                    else
                    {
                        // A blank file name ends the run with the Global.enterintofilenametextbox
                        // message.
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            loadingProgrssBar.Visibility = Visibility.Collapsed;
                            cmdGenerate.IsEnabled = true;
                            MessageBox.Show(Global.enterintofilenametextbox, Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                        }));
                    }
                }
                else
                {
                    // A missing output folder ends the run with the Global.metadatafoldernotexist
                    // message.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        loadingProgrssBar.Visibility = Visibility.Collapsed;
                        cmdGenerate.IsEnabled = true;
                        MessageBox.Show(Global.metadatafoldernotexist, Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                    }));
                }
            }
            catch (Exception ex)
            {
                // Every exception thrown in this handler ends the run here with its message,
                // including the ones AdavncedProperty rethrows.
                loadingProgrssBar.Visibility = Visibility.Collapsed;
                cmdGenerate.IsEnabled = true;
                MessageBox.Show(ex.Message, Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
        }

        /// <summary>
        /// Handles the second and later items of a new export. It reopens the output written for
        /// the first item and adds a numbered sheet or calls AppendWriteColumnsInSheet. It then
        /// writes the current item's rows from the TargetedPath and IsIncludeSubFolder fields and
        /// closes the output again.
        /// </summary>
        public async Task AdavncedProperty()
        {
            try
            {
                string metadataFolderPath = string.Empty;
                string metadataFileNameTextBox = string.Empty;
                string metadataFileFormat = string.Empty;
                string metadatasheetname = string.Empty;
                ProjectViewModel connectionviewModel = null;
                // Reads the UI state again through the dispatcher, in the same way as the Generate
                // handler.
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    loadingProgrssBar.Visibility = Visibility.Visible;
                    metadataFolderPath = MetadataFolderPathTextBox.Text;
                    metadataFileNameTextBox = MetadataFileNameTextBox.Text;
                    metadataFileFormat = MetadataFileFormat.Text;
                    metadatasheetname = metadataSheetName.Text;
                    connectionviewModel = this.DataContext as ProjectViewModel;
                }));

                // Output path built as in the Generate handler. Here it is only passed on to the
                // CSV and TXT writers.
                string URL = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + metadataFileFormat;

                if (metadataFileFormat == Global.XLSX)
                {
                    if (!string.IsNullOrWhiteSpace(metadatasheetname))
                    {
                        _xlsxMetadataExtractor = new XlsxMetadataExtractor();
                        _xlsxMetadataExtractor._fileName = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + metadataFileFormat;

                        // OpenDocument works on the existing file. The names tried are the typed
                        // sheet name plus 1, 2 and so on, so sheet name Data gives Data1, then
                        // Data2, in that order. The first name CreateNewWorkSheetPartForLibrary
                        // accepts is used, and the loop ends only once a call returns true.
                        _xlsxMetadataExtractor.OpenDocument();
                        int value = 0, i = 1;
                        while (value != 1)
                        {
                            if (_xlsxMetadataExtractor.CreateNewWorkSheetPartForLibrary(metadatasheetname + i))
                            {
                                value = 1;
                            }
                            i++;
                        }
                        // Each new sheet gets its own header row before this item's rows are
                        // written into it.
                        _xlsxMetadataExtractor.WriteColumnsInSheet(connectionviewModel.UserList);
                    }
                    else
                    {
                        loadingProgrssBar.Visibility = Visibility.Collapsed;
                        cmdGenerate.IsEnabled = true;
                        MessageBox.Show(StringTable.StringAt8740Len38(), Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                        return;
                    }
                }
                if (metadataFileFormat == Global.CSV)
                {
                    _csvMetadataExtractor = new CsvMetadataExtractor();

                    // The extractor carries the existing file's path into the CSV writer.
                    // CreateDocument is not called on this path; AppendWriteColumnsInSheet is
                    // called instead.
                    _csvMetadataExtractor._fileName = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + metadataFileFormat;

                    int numberOfLines = File.ReadLines(_csvMetadataExtractor._fileName).Count();
                    _csvFileWriter = new CsvFileWriter(_csvMetadataExtractor._fileName, _csvMetadataExtractor, connectionviewModel.UserList, URL);
                    
                    _csvFileWriter.AppendWriteColumnsInSheet();
                }
                if (metadataFileFormat == StringTable.StringAt6888Len6())
                {
                    // TxtFileWriter gets a fresh extractor, as on the first item, and
                    // AppendWriteColumnsInSheet in place of CreateDocument.
                    string _fileName = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + metadataFileFormat;
                    var extractor = new CsvMetadataExtractor();
                    _txtFileWriter = new TxtFileWriter(_fileName, extractor, connectionviewModel.UserList, URL);

                    _txtFileWriter.AppendWriteColumnsInSheet();
                }
                // Same choice of children as in the Generate handler, but read from the
                // TargetedPath and IsIncludeSubFolder fields that handler set for this item.
                if (connectionviewModel._radioButtonOption == Global.Files && IsIncludeSubFolder == Global.Includesubfolder)
                {
                    foreach (string dirname in Directory.GetFiles(TargetedPath))
                    {
                        var fileName = new DirectoryInfo(dirname).Name;
                        await GetFileProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                    }
                }
                if (connectionviewModel._radioButtonOption == Global.Folders && IsIncludeSubFolder == Global.Includesubfolder)
                {
                    foreach (string dirname in Directory.GetDirectories(TargetedPath))
                    {
                        var fileName = new DirectoryInfo(dirname).Name;
                        await GetFolderProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                    }
                }
                if (connectionviewModel._radioButtonOption == Global.Both && IsIncludeSubFolder == Global.Includesubfolder)
                {
                    foreach (string dirname in Directory.GetDirectories(TargetedPath))
                    {
                        var fileName = new DirectoryInfo(dirname).Name;
                        await GetFolderProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                    }
                    foreach (string dirname in Directory.GetFiles(TargetedPath))
                    {
                        var fileName = new DirectoryInfo(dirname).Name;
                        await GetFileProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                    }
                }
                if (connectionviewModel._radioButtonOption == Global.Files && IsIncludeSubFolder == StringTable.StringAt7074Len38())
                {
                    await FileOnlyIncludeSubFolders(TargetedPath, connectionviewModel);
                }
                if (connectionviewModel._radioButtonOption == Global.Folders && IsIncludeSubFolder == StringTable.StringAt7074Len38())
                {
                    await FolderOnlyIncludeSubFolders(TargetedPath, connectionviewModel);
                }
                if (connectionviewModel._radioButtonOption == Global.Both && IsIncludeSubFolder == StringTable.StringAt7074Len38())
                {
                    await AllItemsIncludeSubFolders(TargetedPath, connectionviewModel);
                }
                // Reads the combo box directly. This method starts on the UI thread, and its
                // awaits resume there. The output is closed after each item so that the next item
                // can open it again.
                if (MetadataFileFormat.Text == Global.XLSX)
                {
                    _xlsxMetadataExtractor.CloseWriter();
                    _xlsxMetadataExtractor.CloseDocument();
                }
                else if (MetadataFileFormat.Text == Global.CSV)
                {
                    _csvFileWriter.Closewriter();
                }
                else
                {
                    _txtFileWriter.Closewriter();
                }
            }
            catch (Exception)
            {
                // The Generate handler reports the error, as it does for the first item.
                throw;
            }
        }

        /// <summary>
        /// Adds every item to an output file that already exists. For each entry of ItemsCollection
        /// it opens the output and adds a numbered sheet or calls AppendWriteColumnsInSheet. It
        /// then writes that item's rows, closes the output and, at the end, offers to open the
        /// file. Errors are reported here and not passed back to the Generate handler.
        /// </summary>
        public async Task AppendProperty()
        {
            try
            {
                string metadataFolderPath = string.Empty;
                string metadataFileNameTextBox = string.Empty;
                string metadataFileFormat = string.Empty;
                string metadatasheetname = string.Empty;
                ProjectViewModel connectionviewModel = null;
                loadingProgrssBar.Visibility = Visibility.Visible;
                // Awaited, so the texts and view model below are set before use, in the same way
                // as in the Generate handler.
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    loadingProgrssBar.Visibility = Visibility.Visible;
                    metadataFolderPath = MetadataFolderPathTextBox.Text;
                    metadataFileNameTextBox = MetadataFileNameTextBox.Text;
                    metadataFileFormat = MetadataFileFormat.Text;
                    metadatasheetname = metadataSheetName.Text;
                    connectionviewModel = this.DataContext as ProjectViewModel;
                }));

                string URL = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + metadataFileFormat;

                for (int val = 0; val < connectionviewModel.ItemsCollection.Count; val++)
                {
                    // These locals shadow the TargetedPath and IsIncludeSubFolder fields. Every
                    // read in this loop uses the locals, and the recursive helpers receive the
                    // folder as an argument.
                    string TargetedPath = connectionviewModel.ItemsCollection[val].folderpath;
                    string IsIncludeSubFolder = connectionviewModel.ItemsCollection[val].FolderoptionsText;
                    count = 0;

                    // The sheet name must be non-blank and must pass CheckCondition, which is
                    // given the output path with a fixed .xlsx extension. A false result stops the
                    // whole run with a message that names the sheet.
                    if (MetadataFileFormat.Text == Global.XLSX)
                    {
                        if (!string.IsNullOrWhiteSpace(metadataSheetName.Text))
                        {
                            string directory = metadataFolderPath + @"\" + metadataFileNameTextBox + @".xlsx";
                            _xlsxMetadataExtractor = new XlsxMetadataExtractor();
                            if (!(_xlsxMetadataExtractor.CheckCondition(directory, metadatasheetname))) // To check whetherthe sheet name provided already exists, if exist then return false else return true.
                            {
                                loadingProgrssBar.Visibility = Visibility.Collapsed;
                                cmdGenerate.IsEnabled = true;
                                MessageBox.Show(Global.Thesheetname + metadatasheetname + StringTable.StringAt2080Len164(), Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                                return;
                            }
                            _xlsxMetadataExtractor._fileName = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + metadataFileFormat;

                            // Numbering starts at 0 here, unlike in AdavncedProperty. Sheet name
                            // Data gives Data0, then Data1, Data2 and so on, and the loop ends
                            // only when a call returns true.
                            _xlsxMetadataExtractor.OpenDocument();
                            int value = 0, i = 0;
                            while (value != 1)
                            {
                                if (_xlsxMetadataExtractor.CreateNewWorkSheetPartForLibrary(metadatasheetname + i))
                                {
                                    value = 1;
                                }
                                i++;
                            }
                            _xlsxMetadataExtractor.WriteColumnsInSheet(connectionviewModel.UserList);
                        }
                        else
                        {
                            loadingProgrssBar.Visibility = Visibility.Collapsed;
                            cmdGenerate.IsEnabled = true;
                            MessageBox.Show(StringTable.StringAt8740Len38(), Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Asterisk);
                            return;
                        }
                    }
                    // Same reopen step as AdavncedProperty for CSV: the extractor carries the
                    // existing path, and AppendWriteColumnsInSheet is called instead of
                    // CreateDocument.
                    if (MetadataFileFormat.Text == Global.CSV)
                    {
                        _csvMetadataExtractor = new CsvMetadataExtractor();

                        _csvMetadataExtractor._fileName = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + metadataFileFormat;

                        int numberOfLines = File.ReadLines(_csvMetadataExtractor._fileName).Count();
                        _csvFileWriter = new CsvFileWriter(_csvMetadataExtractor._fileName, _csvMetadataExtractor, connectionviewModel.UserList, URL);

                        _csvFileWriter.AppendWriteColumnsInSheet();
                    }
                    if (MetadataFileFormat.Text == StringTable.StringAt6888Len6())
                    {
                        string _fileName = metadataFolderPath + @"\" + metadataFileNameTextBox + "." + metadataFileFormat;
                        var extractor = new CsvMetadataExtractor();
                        _txtFileWriter = new TxtFileWriter(_fileName, extractor, connectionviewModel.UserList, URL);

                        _txtFileWriter.AppendWriteColumnsInSheet();
                    }
                    if (connectionviewModel._radioButtonOption == Global.Files && IsIncludeSubFolder == Global.Includesubfolder)
                    {
                        foreach (string dirname in Directory.GetFiles(TargetedPath))
                        {
                            var fileName = new DirectoryInfo(dirname).Name;
                            await GetFileProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                        }
                    }
                    if (connectionviewModel._radioButtonOption == Global.Folders && IsIncludeSubFolder == Global.Includesubfolder)
                    {
                        foreach (string dirname in Directory.GetDirectories(TargetedPath))
                        {
                            var fileName = new DirectoryInfo(dirname).Name;
                            await GetFolderProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                        }
                    }
                    if (connectionviewModel._radioButtonOption == Global.Both&&IsIncludeSubFolder == Global.Includesubfolder)
                    {
                        foreach (string dirname in Directory.GetDirectories(TargetedPath))
                        {
                            var fileName = new DirectoryInfo(dirname).Name;
                            await GetFolderProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                        }
                        foreach (string dirname in Directory.GetFiles(TargetedPath))
                        {
                            var fileName = new DirectoryInfo(dirname).Name;
                            await GetFileProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, dirname, connectionviewModel.UserList);
                        }
                    }
                    if (connectionviewModel._radioButtonOption == Global.Files&&IsIncludeSubFolder== StringTable.StringAt7074Len38())
                    {
                        await FileOnlyIncludeSubFolders(TargetedPath, connectionviewModel);
                    }
                    if (connectionviewModel._radioButtonOption == Global.Folders&&IsIncludeSubFolder== StringTable.StringAt7074Len38())
                    {
                        await FolderOnlyIncludeSubFolders(TargetedPath, connectionviewModel);
                    }
                    if (connectionviewModel._radioButtonOption == Global.Both&&IsIncludeSubFolder== StringTable.StringAt7074Len38())
                    {
                        await AllItemsIncludeSubFolders(TargetedPath, connectionviewModel);
                    }
                    // Closed after every item, so the next pass of the loop opens the output
                    // again.
                    if (MetadataFileFormat.Text == Global.XLSX)
                    {
                        _xlsxMetadataExtractor.CloseWriter();
                        _xlsxMetadataExtractor.CloseDocument();
                    }
                    else if (MetadataFileFormat.Text == Global.CSV)
                    {
                        _csvFileWriter.Closewriter();
                    }
                    else
                    {
                        _txtFileWriter.Closewriter();
                    }
                }

                DirectoryInfo dirPath = new DirectoryInfo(URL);

                // Hidden before the modal question. On Yes, the output path is passed to
                // Process.Start.
                loadingProgrssBar.Visibility = Visibility.Collapsed;
                if (System.Windows.Forms.MessageBox.Show(StringTable.StringAt478Len76() + URL + System.Environment.NewLine + System.Environment.NewLine + StringTable.StringAt15182Len78(), "FSMetaX", System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                {
                    Process.Start(URL);
                }

                cmdGenerate.IsEnabled = true;

            }
            catch (Exception ex)
            {
                // Failures are shown and swallowed here, so the Generate handler's own catch never
                // sees them.
                loadingProgrssBar.Visibility = Visibility.Collapsed;
                cmdGenerate.IsEnabled = true;
                MessageBox.Show(ex.Message, Global.FSMetaX, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
        }

        /// <summary>
        /// Writes a row for every file in TargetedPath and in all folders below it, depth first. A
        /// folder's own files come before the files of its subfolders, and subfolders are visited
        /// in the order GetDirectories returns them. The folders themselves get no row.
        /// </summary>
        public async Task FileOnlyIncludeSubFolders(string TargetedPath, ProjectViewModel connectionviewModel)
        {
            try
            {
                DirectoryInfo Info = new DirectoryInfo(TargetedPath);
                // The subfolders are listed before Task.Run. If this or a later step throws, the
                // catch ends this call without a row, and the parent call carries on with its next
                // subfolder.
                DirectoryInfo[] dirPath = Info.GetDirectories();

                // The work runs on a pool thread. The reads of UI state and the filling of the
                // scratch list go through the dispatcher.
                await Task.Run(async () =>
                {
                    string metadataFolderPath = string.Empty;
                    string myDocuments = string.Empty;
                    string metadataFileFormat = string.Empty;
                    string metadatasheetname = string.Empty;
                    // The lambda clears the shared scratch list, reads the output settings anew
                    // and fills the list with this level's file paths only.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        Exportlistview.Items.Clear();
                        metadataFolderPath = MetadataFolderPathTextBox.Text;
                        metadataFileFormat = MetadataFileFormat.Text;
                        metadatasheetname = metadataSheetName.Text;
                        foreach (string dirname in Directory.GetFiles(TargetedPath))
                        {
                            var fileName = new DirectoryInfo(dirname).Name;
                            Exportlistview.Items.Add(dirname);
                        }
                    }));

                    // The list is read completely before the recursion below clears it for the
                    // next level.
                    foreach (string dirname in Exportlistview.Items)
                    {
                        var foldername = dirname;
                        await GetFileProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, foldername, connectionviewModel.UserList);
                    }

                    foreach (DirectoryInfo dir in dirPath)
                    {
                        string foldername = TargetedPath + @"\" + dir.ToString();

                        // Awaited one at a time, so rows from different subfolders are never
                        // written at the same time.
                        await FileOnlyIncludeSubFolders(foldername, connectionviewModel);
                    }
                });
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Writes a row for every folder below TargetedPath, depth first. Each folder's row is
        /// written by its parent's call, so TargetedPath itself gets no row. Errors end the current
        /// level silently, as in FileOnlyIncludeSubFolders.
        /// </summary>
        public async Task FolderOnlyIncludeSubFolders(string TargetedPath, ProjectViewModel connectionviewModel)
        {
            try
            {
                DirectoryInfo Info = new DirectoryInfo(TargetedPath);
                DirectoryInfo[] dirPath = Info.GetDirectories();
                // Items returns the ListView's single ItemCollection, so this reference sees the
                // clear and the refill done in the dispatcher lambda below.
                var exportListItems = Exportlistview.Items;

                await Task.Run(async () =>
                {
                    string metadataFolderPath = string.Empty;
                    string myDocuments = string.Empty;
                    string metadataFileFormat = string.Empty;
                    string metadatasheetname = string.Empty;
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        Exportlistview.Items.Clear();
                        metadataFolderPath = MetadataFolderPathTextBox.Text;
                        metadataFileFormat = MetadataFileFormat.Text;
                        metadatasheetname = metadataSheetName.Text;
                        foreach (string dirname in Directory.GetDirectories(TargetedPath))
                        {
                            var fileName = new DirectoryInfo(dirname).Name;
                            Exportlistview.Items.Add(dirname);
                        }
                    }));

                    // After the refill, the list holds the direct subfolders of TargetedPath.
                    foreach (string dirname in exportListItems)
                    {
                        var foldername = dirname;
                        await GetFolderProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, foldername, connectionviewModel.UserList);
                    }

                    foreach (DirectoryInfo dir in dirPath)
                    {
                        string foldername = TargetedPath + @"\" + dir.ToString();

                        await FolderOnlyIncludeSubFolders(foldername, connectionviewModel);
                    }
                });
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Writes rows for the item's root folder once per item, then at each level the subfolders
        /// followed by the files, and then recurses into each subfolder. The order matches the
        /// one-level Both case in the Generate handler.
        /// </summary>
        public async Task AllItemsIncludeSubFolders(string targetPath, ProjectViewModel connectionviewModel)
        {
            try
            {
                DirectoryInfo Info = new DirectoryInfo(targetPath);
                DirectoryInfo[] dirPath = Info.GetDirectories();
                // Both references point at the live item collections, which the lambda below
                // refills for this level.
                var exportListItems = Exportlistview.Items;
                var fileListItems = Filelistview.Items;

                await Task.Run(async () =>
                {
                    string metadataFolderPath = string.Empty;
                    string myDocuments = string.Empty;
                    string metadataFileFormat = string.Empty;
                    string metadatasheetname = string.Empty;
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        Exportlistview.Items.Clear();
                        Filelistview.Items.Clear();
                        metadataFolderPath = MetadataFolderPathTextBox.Text;
                        metadataFileFormat = MetadataFileFormat.Text;
                        metadatasheetname = metadataSheetName.Text;
                        // The root folder is listed only while count is 0. The field is raised on
                        // the first call and is reset before each folder item, so the root folder's
                        // own row is written once per item. Recursive calls do not list it
                        // again.
                        if (count == 0)
                        {
                            Exportlistview.Items.Add(targetPath);
                            count = count + 1;
                        }
                        foreach (string dirname in Directory.GetDirectories(targetPath))
                        {
                            var fileName = new DirectoryInfo(dirname).Name;
                            Exportlistview.Items.Add(dirname);
                        }
                        foreach (string dirname in Directory.GetFiles(targetPath))
                        {
                            var fileName = new DirectoryInfo(dirname).Name;
                            Filelistview.Items.Add(dirname);
                        }
                    }));

                    // Folder rows for this level come first, then file rows from Filelistview.
                    // Each row is written inside GetFolderProperties or GetFileProperties.
                    foreach (string dirname in exportListItems)
                    {
                        var foldername = dirname;
                        await GetFolderProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, foldername, connectionviewModel.UserList);
                    }
                    foreach (string dirname in fileListItems)
                    {
                        var foldername = dirname;
                        await GetFileProperties(metadataFolderPath, metadataFileFormat, metadatasheetname, foldername, connectionviewModel.UserList);
                    }

                    foreach (DirectoryInfo dir in dirPath)
                    {
                        string foldername = targetPath + @"\" + dir.ToString();
                        await AllItemsIncludeSubFolders(foldername, connectionviewModel);
                    }
                });
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Builds and writes one row for a single file. It gathers the file's values from FSFile
        /// and FileInfo into dictionaries keyed by property name and looks up each selected column
        /// name in them. It then writes the row through the writer field for the chosen format: the
        /// XLSX row inside the lookup block, and the CSV and TXT rows at the end. Any exception
        /// drops the row silently.
        /// </summary>
        private async Task GetFileProperties(string MetadataFolderPathTextBox, string MetadataFileFormat, string metadataSheetName, string dirname, List<string> UsersList)
        {
            try
            {
                // Runs on a pool thread. Only the view model is fetched through the dispatcher.
                await Task.Run(async () =>
                {
                    ProjectViewModel connectionviewModel = null;
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        connectionviewModel = this.DataContext as ProjectViewModel;
                    }));

                //when in separate thread, access the dispatcher object from UI thread to update UI

                int i = 0;
                    string fileVersion = null;
                    string itemProductName = null;
                    string itemCompanyName = null;
                    string itemFileVersion = null;
                    string itemProductVersion = null;
                    string itemFileDescription = null;
                    string itemOriginalFileName = null;
                    FileSystem.FSFile fsfiles = new FileSystem.FSFile();
                    IDictionary<string, object> filevalue = new Dictionary<string, object>();
                    IDictionary<string, object> specialValues = new Dictionary<string, object>();
                    IDictionary<string, object> specficattributes = new Dictionary<string, object>();
                    IDictionary<string, object> customattributes = new Dictionary<string, object>();
                    string listProperty = null;
                    // Opening with read access and read sharing tests that the file can be read. A
                    // file that cannot be opened this way throws, and the catch at the end drops
                    // its row.
                    FileStream fs = new FileStream(dirname, FileMode.Open, FileAccess.Read, FileShare.Read);
                    if (fs.CanRead)
                    {
                        // Closed before FSFile opens the file, so the test stream does not keep a
                        // handle open during the read.
                        fs.Close();
                        // The path is lower-cased before FSFile opens it.
                        fsfiles.Open(dirname.ToLower(), false);
                        // SpecialProperties becomes the base of the value dictionary when it is
                        // present. Otherwise the empty dictionary created above is kept.
                        if (fsfiles.SpecialProperties != null)
                        {
                            specialValues = fsfiles.SpecialProperties;
                        }
                        // Summary and advanced properties are turned into dictionaries here so
                        // they can be searched by name below.
                        specficattributes = fsfiles.SummaryProperties.SummaryEnum();
                        customattributes = fsfiles.AdvancedSummaryProperties.AdvancedEnum();

                        // Adds fixed values under StringTable keys: the full path, the summary
                        // Title, Subject, Author, Keywords and Comments, then the creation time,
                        // last write time and extension from FileInfo. Add throws on a key that is
                        // already present, and the catch then drops this file's row. The path key
                        // is the one the Generate handler puts first in the column list.
                        specialValues.Add(StringTable.StringAt1038Len8(), dirname);
                        specialValues.Add(StringTable.StringAt7988Len10(), fsfiles.SummaryProperties.Title);
                        specialValues.Add(StringTable.StringAt6266Len14(), fsfiles.SummaryProperties.Subject);
                        specialValues.Add(StringTable.StringAt9376Len12(), fsfiles.SummaryProperties.Author);
                        specialValues.Add(StringTable.StringAt12698Len16(), fsfiles.SummaryProperties.Keywords);
                        specialValues.Add(StringTable.StringAt13832Len16(), fsfiles.SummaryProperties.Comments);
                        FileInfo fileinfo = new FileInfo(dirname);
                        specialValues.Add(StringTable.StringAt13480Len14(), fileinfo.CreationTime);
                        specialValues.Add(StringTable.StringAt616Len16(), fileinfo.LastWriteTime);
                        specialValues.Add(StringTable.StringAt13126Len28(), fileinfo.Extension);
                        
                        string[] s = new string[fsfiles.CustomProperties.GetItem.Count + 1];
                        fsfiles.CustomProperties.GetItem.Keys.CopyTo(s, 0);

                        // Rebuilt from UsersList for every row, so the columns follow the list
                        // passed by the caller.
                        _specificProperties = UsersList.ToArray();
                        if (_inputProperties != null)
                        {
                            for (i = 0; i <= _inputProperties.Length - 1; i++)
                            {
                                if (fsfiles.CustomProperties.GetItem.ContainsKey(_inputProperties[i].ToLower()))
                                {
                                    listProperty = listProperty + StringTable.StringAt1684Len4() + fsfiles.CustomProperties.GetItem.ContainsKey(_inputProperties[i].ToLower()) + Global.Char;
                                }
                                else
                                {
                                    listProperty = listProperty + StringTable.StringAt1684Len4() + Global.Char;
                                }
                            }
                        }

                        // XLSX branch. Each selected name is searched in this order:
                        // specialValues, customattributes and specficattributes, by the part after
                        // the first backslash with leading spaces trimmed; then the custom
                        // properties, by the whole name in lower case; last, specficattributes by
                        // the whole name.
                        if (MetadataFileFormat == Global.XLSX)
                        {                            
                            if (_specificProperties != null)
                            {
                                int k = 0;
                                string value= null;

                                string SpecificfileProperties = "";

                                Dictionary<string, string> PropertyValuesDictionary = new Dictionary<string, string>();

                                for (k = 0; k <=_specificProperties.Length - 1; k++)
                                {
                                    // IndexOf returns -1 when there is no backslash, so Remove(0,
                                    // 0) keeps the whole name. For Summary\ Title, ind is 7,
                                    // Remove(0, 8) gives " Title", and TrimStart gives Title.
                                    int ind = _specificProperties[k].IndexOf(@"\");
                                    var tst = _specificProperties[k].Remove(0, ind + 1).TrimStart();
                                    if (specialValues.ContainsKey(tst))
                                    {
                                        var a = string.Empty;

                                        // The entry is keyed by the full selected name, while the
                                        // lookup used the shortened name.
                                        SpecificfileProperties = _specificProperties[k];
                                        var o = specialValues.Where(m => m.Key == tst).Select(n => n.Value).FirstOrDefault();

                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            // For a non-null value, the first entry for a name
                                            // wins, and a repeated selected name is skipped.
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            // A null value is stored as an empty string.
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else if (customattributes.ContainsKey(_specificProperties[k].Remove(0, ind + 1).TrimStart()))
                                    {
                                        var a = string.Empty;
                                        SpecificfileProperties = _specificProperties[k];
                                        var o = customattributes.Where(m => m.Key == tst).Select(n => n.Value).FirstOrDefault();
                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else if (specficattributes.ContainsKey(_specificProperties[k].Remove(0, ind + 1).TrimStart()))
                                    {
                                        var a = string.Empty;
                                        SpecificfileProperties = _specificProperties[k];
                                        var o = specficattributes.Where(m => m.Key == tst).Select(n => n.Value).FirstOrDefault();
                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else if (fsfiles.CustomProperties.GetItem.ContainsKey(_specificProperties[k].ToLower()))
                                    {
                                        var a = string.Empty;
                                        SpecificfileProperties = _specificProperties[k];
                                        // Custom properties are looked up by the whole selected
                                        // name in lower case, with no backslash split.
                                        object o = fsfiles.CustomProperties.GetItem[_specificProperties[k].ToLower()];
                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else
                                    {
                                        var a = string.Empty;

                                        SpecificfileProperties = _specificProperties[k];
                                        // Last fallback: specficattributes by the whole selected
                                        // name. When nothing matches, the cell is an empty string.
                                        var o = specficattributes.Where(m => m.Key == SpecificfileProperties).Select(n => n.Value).FirstOrDefault();
                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }


                                }

                                // This local Data hides the field of the same name. The XLSX row
                                // goes straight to WriteRowsInSheet with UserList and a single
                                // entry keyed by StringTable.StringAt3640Len6().
                                Dictionary<string, Dictionary<string, string>> Data = new Dictionary<string, Dictionary<string, string>>();
                                Data.Add(StringTable.StringAt3640Len6(), PropertyValuesDictionary);

                                _xlsxMetadataExtractor.WriteRowsInSheet(connectionviewModel.UserList, Data);

                            }
                            else if (_specificProperties != null)
                            {
                                _gstreamWriter.WriteLine(Global.Char + dirname + Global.Char + itemOriginalFileName);
                            }
                            else
                            {
                                _gstreamWriter.WriteLine(Global.Char + dirname + StringTable.StringAt1952Len6() + itemCompanyName + StringTable.StringAt1952Len6() + itemProductName + StringTable.StringAt1952Len6() + itemFileVersion + StringTable.StringAt1952Len6() + itemProductVersion + StringTable.StringAt1952Len6() + itemFileDescription + StringTable.StringAt1952Len6() + itemOriginalFileName + Global.Char);

                            }
                        }

                        else
                        {
                            // Non-XLSX branch. Only the specialValues lookup uses the part after
                            // the backslash, and without TrimStart, so Summary\ Title is looked up
                            // as " Title". customattributes and specficattributes are searched by
                            // the whole name, and the custom properties by the whole name in lower
                            // case. A name found nowhere gets an empty string.
                            if (_specificProperties != null)
                            {
                                _specificProperties = UsersList.ToArray();
                                int k = 0;
                                

                                Dictionary<string, string> PropertyValuesDictionary = new Dictionary<string, string>();

                                for (k = 0; k <=_specificProperties.Length - 1; k++)
                                {
                                    int ind = _specificProperties[k].IndexOf(@"\");
                                    string value = "";

                                    string SpecificfileProperties = "";
                                    if (specialValues.ContainsKey(_specificProperties[k].Remove(0, ind + 1)))
                                    {
                                        var a = string.Empty;

                                        SpecificfileProperties = _specificProperties[k];
                                        var o = specialValues.Where(m => m.Key == _specificProperties[k].Remove(0, ind + 1)).Select(n => n.Value).FirstOrDefault();

                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }

                                    }
                                    else if (customattributes.ContainsKey(_specificProperties[k]))
                                    {
                                        var a = string.Empty;

                                        SpecificfileProperties = _specificProperties[k];
                                        var o = customattributes.Where(m => m.Key == SpecificfileProperties).Select(n => n.Value).FirstOrDefault();
                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else if (specficattributes.ContainsKey(_specificProperties[k]))
                                    {
                                        var a = string.Empty;

                                        SpecificfileProperties = _specificProperties[k];
                                        var o = specficattributes.Where(m => m.Key == SpecificfileProperties).Select(n => n.Value).FirstOrDefault();
                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else if (fsfiles.CustomProperties.GetItem.ContainsKey(_specificProperties[k].ToLower()))
                                    {
                                        SpecificfileProperties = _specificProperties[k];
                                        object o = fsfiles.CustomProperties.GetItem[_specificProperties[k].ToLower()];
                                        // A null custom value is written as an empty string.
                                        value = o != null ? o.ToString() : "";
                                        if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                        {
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else
                                    {
                                        SpecificfileProperties = _specificProperties[k];
                                        value = "";
                                        PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                    }


                                    // Each pass wraps the same PropertyValuesDictionary in a new
                                    // field Data. After the loop, the field holds every column of
                                    // this row for the CSV or TXT writer below.
                                    Data = new Dictionary<string, Dictionary<string, string>>();
                                    Data.Add(StringTable.StringAt3640Len6(), PropertyValuesDictionary);
                                }
                            }
                        }

                        // Only one writer gets the row. For a file, a format text matching none of
                        // XLSX, CSV or StringTable.StringAt6888Len6() writes no row.
                        if (MetadataFileFormat == Global.XLSX)
                        {
                            // The XLSX row has already been written in the block above.
                        }
                        else if (MetadataFileFormat == Global.CSV)
                        {
                            // CSV and TXT rows are written from the field Data filled in the loop
                            // above.
                            _csvFileWriter.WriteRowsInSheet(Data);
                        }
                        else if (MetadataFileFormat == StringTable.StringAt6888Len6())
                        {
                            _txtFileWriter.WriteRowsInSheet(Data);
                        }
                    }
                });
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Builds and writes one row for a folder. Its values come only from the folder itself:
        /// path, owner, creation, write and access times, name, parent and root. The two attribute
        /// dictionaries stay empty, so any column that is not among these values gets an empty
        /// string. Any exception drops the row silently.
        /// </summary>
        private async Task GetFolderProperties(string MetadataFolderPathTextBox, string MetadataFileFormat, string metadataSheetName, string dirname, List<string> UsersList)
        {
            try
            {
                await Task.Run(async () =>
                {
                    ProjectViewModel connectionviewModel = null;
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        connectionviewModel = this.DataContext as ProjectViewModel;
                    }));

                //when in separate thread, access the dispatcher object from UI thread to update UI

                string fileVersion = null;
                    string itemProductName = null;
                    string itemCompanyName = null;
                    string itemFileVersion = null;
                    string itemProductVersion = null;
                    string itemFileDescription = null;
                    string itemOriginalFileName = null;
                    FileSystem.FSFile fsfile = new FileSystem.FSFile();
                    IDictionary<string, object> specialValues = new Dictionary<string, object>();
                    IDictionary<string, object> specficattributes = new Dictionary<string, object>();
                    IDictionary<string, object> customattributes = new Dictionary<string, object>();
                    string listProperty = null;
                    // A path that is no longer a directory writes no row.
                    if (Directory.Exists(dirname))
                    {

                        // The owner is stored under the same StringTable key that the file method
                        // uses for the summary Author, so files and folders share that column.
                        string foldervalue = this.FetchFileOwnerValue(dirname);

                        System.IO.DirectoryInfo dirfileinfovalue = new System.IO.DirectoryInfo(dirname);
                        specialValues.Add(StringTable.StringAt1038Len8(), dirname);
                        specialValues.Add(StringTable.StringAt9376Len12(), foldervalue);
                        specialValues.Add(StringTable.StringAt13480Len14(), dirfileinfovalue.CreationTime);
                        specialValues.Add(StringTable.StringAt616Len16(), dirfileinfovalue.LastWriteTime);
                        specialValues.Add(StringTable.StringAt160Len8(), dirfileinfovalue.Name);
                        specialValues.Add(StringTable.StringAt2478Len12(), dirfileinfovalue.Parent.ToString());
                        specialValues.Add(StringTable.StringAt134Len8(), dirfileinfovalue.Root.ToString());
                        specialValues.Add(StringTable.StringAt8836Len28(), dirfileinfovalue.LastAccessTime);

                        // Rebuilt from UsersList for each folder row.
                        _specificProperties = UsersList.ToArray();

                        // XLSX branch, with the same matching as for files: the name after the
                        // first backslash, with leading spaces trimmed, is looked up in
                        // specialValues. Because the attribute dictionaries are empty, the other
                        // branches yield empty strings.
                        if (MetadataFileFormat == Global.XLSX)
                        {
                     
                            if (_specificProperties != null)
                            {
                                int k = 0;
                                string value = null;

                                string SpecificfileProperties = "";

                                Dictionary<string, string> PropertyValuesDictionary = new Dictionary<string, string>();

                                for (k = 0; k <=_specificProperties.Length - 1; k++)
                                {
                                    // As in the file method, ind is -1 when there is no backslash,
                                    // and the whole name is then used.
                                    int ind = _specificProperties[k].IndexOf(@"\");
                                    if (specialValues.ContainsKey(_specificProperties[k].Remove(0, ind + 1).TrimStart()))
                                    {
                                        var a = string.Empty;

                                        SpecificfileProperties = _specificProperties[k];
                                        var o = specialValues.Where(m => m.Key == _specificProperties[k].Remove(0, ind + 1).TrimStart()).Select(n => n.Value).FirstOrDefault();

                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else if (customattributes.ContainsKey(_specificProperties[k].Remove(0, ind + 1).TrimStart()))
                                    {
                                        var a = string.Empty;
                                        SpecificfileProperties = _specificProperties[k];
                                        var o = customattributes.Where(m => m.Key == SpecificfileProperties).Select(n => n.Value).FirstOrDefault();
                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else if (specficattributes.ContainsKey(_specificProperties[k].Remove(0, ind + 1).TrimStart()))
                                    {
                                        var a = string.Empty;
                                        SpecificfileProperties = _specificProperties[k];
                                        var o = specficattributes.Where(m => m.Key == SpecificfileProperties).Select(n => n.Value).FirstOrDefault();
                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else
                                    {
                                        var a = string.Empty;

                                        SpecificfileProperties = _specificProperties[k];
                                        var o = specficattributes.Where(m => m.Key == SpecificfileProperties).Select(n => n.Value).FirstOrDefault();
                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                }

                                // Local Data, written at once to the XLSX sheet together with
                                // UserList.
                                Dictionary<string, Dictionary<string, string>> Data = new Dictionary<string, Dictionary<string, string>>();
                                Data.Add(StringTable.StringAt3640Len6(), PropertyValuesDictionary);

                                _xlsxMetadataExtractor.WriteRowsInSheet(connectionviewModel.UserList, Data);

                            }
                            else if (_specificProperties != null)
                            {
                                _gstreamWriter.WriteLine(Global.Char + dirname + Global.Char + listProperty);
                            }
                            else
                            {
                                _gstreamWriter.WriteLine(Global.Char + dirname + StringTable.StringAt1952Len6() + itemCompanyName + StringTable.StringAt1952Len6() + itemProductName + StringTable.StringAt1952Len6() + itemFileVersion + StringTable.StringAt1952Len6() + itemProductVersion + StringTable.StringAt1952Len6() + itemFileDescription + StringTable.StringAt1952Len6() + itemOriginalFileName + Global.Char);
                            }
                        }
                        else
                        {
                            // Non-XLSX branch. The part after the backslash, without TrimStart, is
                            // looked up in specialValues. Any other name gets an empty string,
                            // because the two attribute dictionaries are empty here.
                            if (_specificProperties != null)
                            {
                                _specificProperties = UsersList.ToArray();
                                int k = 0;
                                
                                Dictionary<string, string> PropertyValuesDictionary = new Dictionary<string, string>();

                                for (k = 0; k <=_specificProperties.Length - 1; k++)
                                {
                                    int ind = _specificProperties[k].IndexOf(@"\");
                                    string value = "";

                                    string SpecificfileProperties = "";
                                    var a = string.Empty;
                                    SpecificfileProperties = _specificProperties[k];
                                    // Both the lookup and the value use the name after the
                                    // backslash.
                                    if (specialValues.ContainsKey(_specificProperties[k].Remove(0, ind + 1)))
                                    {
                                        var o = specialValues.Where(m => m.Key == _specificProperties[k].Remove(0, ind + 1)).Select(n => n.Value).FirstOrDefault();

                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else if (customattributes.ContainsKey(_specificProperties[k]))
                                    {
                                        var o = customattributes.Where(m => m.Key == SpecificfileProperties).Select(n => n.Value).FirstOrDefault();

                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else if (specficattributes.ContainsKey(_specificProperties[k]))
                                    {
                                        var o = specficattributes.Where(m => m.Key == SpecificfileProperties).Select(n => n.Value).FirstOrDefault();
                                        if (o != null)
                                        {
                                            value = o.ToString();
                                            if (!PropertyValuesDictionary.ContainsKey(SpecificfileProperties))
                                            {
                                                PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                            }
                                        }
                                        else
                                        {
                                            value = "";
                                            PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                        }
                                    }
                                    else
                                    {
                                        value = "";
                                        PropertyValuesDictionary.Add(SpecificfileProperties, value);
                                    }
                                    // Rebuilt on each pass around the same dictionary, so after
                                    // the loop the field Data carries the full row.
                                    Data = new Dictionary<string, Dictionary<string, string>>();
                                    Data.Add(StringTable.StringAt3640Len6(), PropertyValuesDictionary);
                                }
                            }
                        }
                        // Unlike the file method, this method writes every format other than XLSX
                        // and CSV through _txtFileWriter.
                        if (MetadataFileFormat == Global.XLSX)
                        {
                            // The XLSX row has already been written in the block above.
                        }
                        else if (MetadataFileFormat == Global.CSV)
                        {
                            _csvFileWriter.WriteRowsInSheet(Data);
                        }
                        else
                        {
                            _txtFileWriter.WriteRowsInSheet(Data);
                        }
                    }
                });
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Returns the owner of the path as an NTAccount name. It returns an empty string when the
        /// path exists as neither a directory nor a file, or when the owner cannot be read.
        /// </summary>
        private string FetchFileOwnerValue(string foldername)
        {
            DirectorySecurity directorySecurity = new DirectorySecurity();
            string fileowner = string.Empty;
            string directoryownerentity = string.Empty;
            System.IO.DirectoryInfo files_info = new System.IO.DirectoryInfo(foldername);
            try
            {
                if (Directory.Exists(foldername))
                {
                    // GetOwner(typeof(NTAccount)) translates the owner SID into an account name.
                    // If that translation or the access-control read throws, the catch leaves the
                    // result empty.
                    fileowner = files_info.GetAccessControl(AccessControlSections.Owner).GetOwner(typeof(NTAccount)).Value;
                }
                else if (System.IO.File.Exists(foldername))
                {
                    fileowner = files_info.GetAccessControl(AccessControlSections.Owner).GetOwner(typeof(NTAccount)).Value;

                }
            }
            catch (Exception)
            {
            }
            return fileowner;

        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// After OK in the confirmation box, this shuts down the whole application, not just this
        /// page.
        /// </summary>
        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (System.Windows.Forms.MessageBox.Show(Global.Closetheapplication, Global.Alert, System.Windows.Forms.MessageBoxButtons.OKCancel) == System.Windows.Forms.DialogResult.OK)
                {
                    Application.Current.Shutdown();
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Enables the sheet name box when the entry at index 2 is selected. Nothing here disables
        /// it again, and the Generate and Append handlers check the box's text, not whether it is
        /// enabled.
        /// </summary>
        private void MetadataFileFormat_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (MetadataFileFormat.SelectedIndex == 2)
                {
                    metadataSheetName.IsEnabled = true;
                }
            }
            catch (Exception)
            {
            }
        }

    }
}
