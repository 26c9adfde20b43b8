/*
 * Code-behind for a panel that picks one metadata file. A file counts when its extension matches
 * the Excel or CSV resource, and it can come from an OS drag, a drag from the in-app explorer, a
 * browse dialog, or a drop on a node border. The chosen file's name, path and icon go into a
 * MetadataListViewModel, and SPMetadataCollection holds only that one entry. The main drop handler
 * swaps in a fresh view model on each drop, while OpenSelectedFile updates the control's
 * DataContext instead. Check-box handlers select columns and slide a column-mapping panel open by
 * animating its width. A button writes a bundled sample CSV to a temp folder and opens it.
 */
#region Namespaces

using System;
using DockitMigrator;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using DragEventArgs = System.Windows.DragEventArgs;
using MouseEventArgs = System.Windows.Input.MouseEventArgs;
using ComboBox = System.Windows.Controls.ComboBox;
using ListBoxItem = System.Windows.Controls.ListBoxItem;
using Label = System.Windows.Controls.Label;
using MessageBox = System.Windows.MessageBox;
using System.Collections.Generic;
using System.Linq;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows.Media.Imaging;
using System.Diagnostics;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Utilities;
using Microsoft.Win32;
using System.IO.Packaging;
using DockitMigrator.Properties;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Core.Logging;
using System.Windows.Media.Animation;

#endregion

namespace Pelvera.DocKIT.UX.View
{
    public partial class MetadataListView : UserControl
    {
        #region Constructors

        public MetadataListView()
        {
            InitializeComponent();
        }

        #endregion

        #region Events

        #region Control Events

        #region MetadataViewListCtrl

        /// <summary>
        /// Handles a drop on the metadata list. The first item whose extension matches the Excel or
        /// CSV resource becomes the single metadata entry. Any non-matching item seen before that
        /// match sets invalidItem, so a drop of [a.txt, b.csv] loads b.csv but still shows the
        /// error message.
        /// </summary>
        void MetadataViewListCtrl_Drop(object sender, DragEventArgs e)
        {
            // Reaches the main page through the application's main window, whose View content is
            // cast to MainPage.
            MainPage mainpage = (Application.Current.MainWindow as DockitMigrator.MainWindow).View.Content as MainPage;

            // Replaces the main view model's metadata list view model on every drop; nothing is
            // copied from the old one, and only the settings reference is taken from the main view
            // model.
            mainpage._mainViewModel.MetadataListViewModel = new MetadataListViewModel();

            MetadataListViewModel viewModel = mainpage._mainViewModel.MetadataListViewModel;
            viewModel._settings = mainpage._mainViewModel._settings;
            try
            {
                // Set before the data is inspected, so even a rejected or failing drop marks the
                // main view model as edited.
                mainpage._mainViewModel.IsEdited = true;
                Explorer explorer = mainpage.explorerView.Content as Explorer;
                int invalidItem = 0;
                // File drops from outside the app are handled here and explorer drags in the
                // else-if branch; when neither applies, nothing is loaded and no error is shown.
                if (e.Data is DataObject && ((DataObject)e.Data).ContainsFileDropList())
                {
                    foreach (String location in ((DataObject)e.Data).GetFileDropList())
                    {
                        String mdFilename = "";

                        BitmapSource mdFileIcon = null;
                        // DirectoryInfo only splits the dropped path into name, full path and
                        // extension here; the constructor does not check that the path exists.
                        DirectoryInfo info = new DirectoryInfo(location);
                        mdFilename = info.Name;

                        BitmapSource source = null;
                        source = FileIconCache.GetFileImage(info.FullName);
                        if (string.Equals(info.Extension, MigrationResources.ExcelFileExt, StringComparison.InvariantCultureIgnoreCase) || string.Equals(info.Extension, MigrationResources.CSVFileExt, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // A file whose name is already in the collection is skipped and does
                            // not count as invalid.
                            if (viewModel.SPMetadataCollection.Any(md => md.MDFileName == mdFilename))
                            {
                                continue;
                            }

                            // Static dirty flag on SharePointOnlineItemsViewModel, set on this
                            // OS-drop path but not on the explorer path.
                            SharePointOnlineItemsViewModel._isDirty = true;
                            mdFileIcon = source;
                            viewModel.MetadataFileIcon = mdFileIcon;
                            viewModel.MetadataFileName = info.Name;
                            viewModel.MetadataFilePath = info.FullName;
                            mainpage._mainViewModel.ExplorerViewModel.SPDragDrpContentVisiblity = System.Windows.Visibility.Collapsed;

                            // Substring(1) drops the leading dot of the extension, so ".csv" is
                            // stored as "csv".
                            SPListViewMetadataItem selectedMdItem = new SPListViewMetadataItem(info.Name, info.FullName, info.Extension.Substring(1), mdFileIcon);

                            // Clearing before adding keeps at most one metadata file in the
                            // collection.
                            if (viewModel.SPMetadataCollection.Count > 0)
                            {
                                viewModel.SPMetadataCollection.Clear();
                            }

                            viewModel.SPMetadataCollection.Add(selectedMdItem);

                            // If the explorer pane already shows the metadata content view, the
                            // double-click command loads the new path. If that command can't run,
                            // the loop stops with the item added but not loaded. Otherwise only
                            // the sheet list is read through GetSheets.
                            if (mainpage.explorerView.Content is MetadataContentView)
                            {
                                if (!mainpage._mainViewModel.MetadataListViewModel.MetadataDoubleClickCommand.CanExecute(null))
                                    break;

                                viewModel.MetadataDoubleClickCommand.Execute(mainpage._mainViewModel.MetadataListViewModel.MetadataFilePath);
                            }
                            else
                            {
                                viewModel.GetSheets();
                            }

                            // Only the first matching file is taken; later entries in the drop
                            // list are never examined.
                            break;
                        }
                        else
                        {
                            invalidItem = 1;
                        }
                    }
                }
                else if (explorer != null)
                {
                    // Explorer drags carry their payload under the first listed format, as either
                    // one FSListModel or an IList of them.
                    String[] droppableFormats = e.Data.GetFormats();
                    object obj = e.Data.GetData(droppableFormats[0]);

                    FSListModel destinationItem = obj as FSListModel;
                    List<FSListModel> destinationItems = new List<FSListModel>();
                    if (destinationItem != null)
                    {
                        destinationItems.Add(destinationItem);
                    }
                    else
                    {
                        // A payload that is neither an FSListModel nor an IList of them throws
                        // here, and the catch below logs it and shows the error message.
                        destinationItems = ((System.Collections.IList)obj).Cast<FSListModel>().ToList();
                    }
                    foreach (FSListModel item in destinationItems)
                    {
                        if (string.Equals(item.Ext, MigrationResources.ExcelFileExt, StringComparison.InvariantCultureIgnoreCase) || string.Equals(item.Ext, MigrationResources.CSVFileExt, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (viewModel.SPMetadataCollection.Any(md => md.MDFileName == item.Name))
                            {
                                continue;
                            }

                            BitmapSource mdFileIcon = item.MyIcon;
                            viewModel.MetadataFileIcon = mdFileIcon;
                            viewModel.MetadataFileName = item.Name;
                            viewModel.MetadataFilePath = item.FullPath;
                            // Unlike the OS-drop path, this path clears the sheet choice, reads
                            // sheets at once and sets IsMetadataColumns, as OpenSelectedFile does.
                            viewModel.SelectedSheetName = null;
                            viewModel.GetSheets();
                            mainpage._mainViewModel.IsMetadataColumns = true;
                            mainpage._mainViewModel.ExplorerViewModel.SPDragDrpContentVisiblity = System.Windows.Visibility.Collapsed;

                            SPListViewMetadataItem selectedMdItem = new SPListViewMetadataItem(item.Name, item.FullPath, item.Ext, mdFileIcon);

                            if (viewModel.SPMetadataCollection.Count > 0)
                            {
                                viewModel.SPMetadataCollection.Clear();
                            }

                            viewModel.SPMetadataCollection.Add(selectedMdItem);
                            break;
                        }
                        else
                        {
                            invalidItem = 1;
                        }
                    }
                }
                // Shown once however many items failed, and only when a non-matching item came
                // before any match or no match was found.
                if (invalidItem != 0)
                {
                    SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(MigrationResources.MetadataDragNDropErrMsg);
                }
            }
            catch (Exception ex)
            {
                // Any exception in the drop is logged with an empty Guid and reported with the
                // same message as an invalid file.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MigrationResources.LogCategory, MigrationResources.MetadataDragDrop, ex.Message);
                SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(MigrationResources.MetadataDragNDropErrMsg);
            }
        }

        /// <summary>
        /// Sets every column's selection to match the SelectAll check box, then opens the mapping
        /// panel if it is closed. IsChecked == true treats an indeterminate (null) state as
        /// unchecked.
        /// </summary>
        private void SelectAll_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MetadataListViewModel metadataListViewModel = this.DataContext as MetadataListViewModel;
                if (metadataListViewModel != null)
                {
                    if (SelectAll.IsChecked == true)
                    {
                        metadataListViewModel.SelectAllColumns(true);
                    }
                    else
                    {
                        metadataListViewModel.SelectAllColumns(false);
                    }
                    DoAnimation();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), MigrationResources.LogCategory, MigrationResources.CheckBoxClickErrMsg, ex.Message);
            }
        }

        /// <summary>
        /// Width reads back the last animated value, so the panel slides open only when it is fully
        /// closed; any non-zero width, including one mid-animation, leaves it as it is.
        /// </summary>
        private void DoAnimation()
        { 
            Double width = MappingColumnsPanel.Width;
            if (width == 0)
            {
                MappingColumnsPanel.Visibility = Visibility.Visible;
                Animate(250);
            }
        }

        /// <summary>
        /// Unchecking any column box turns ColumnMappingIsChecked off. Checking one turns it on
        /// only when no column in MetadataFileTableColumns has IsVisible false, which includes an
        /// empty list. In both cases the panel opens if closed, and exceptions are swallowed.
        /// </summary>
        private void Mapping_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                CheckBox checkBox = sender as CheckBox;
                if (checkBox != null)
                {
                    MetadataListViewModel metadataListViewModel = this.DataContext as MetadataListViewModel;
                    if (metadataListViewModel != null)
                    {
                        if (checkBox.IsChecked == false)
                        {
                            metadataListViewModel.ColumnMappingIsChecked = false;
                        }
                        else if (metadataListViewModel.MetadataFileTableColumns.Where(c => !c.IsVisible).FirstOrDefault() == null)
                        {
                            metadataListViewModel.ColumnMappingIsChecked = true;
                        }
                        DoAnimation();
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Opens a sample metadata CSV. A file already in the temp folder whose name contains the
        /// sample name is reused; otherwise the embedded SampleMetadata bytes go into a new
        /// time-stamped file there. The button is disabled meanwhile, and the finally block
        /// re-enables it on every exit, including the early returns.
        /// </summary>
        private void btn_DownloadTemplate_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                DownloadTemplateFileBtn.IsEnabled = false;
                string dockitTemptFilePath = Product.TempFolder;

                //Check Temp folder available or not
                if (!Directory.Exists(dockitTemptFilePath))
                    Directory.CreateDirectory(dockitTemptFilePath);
                else
                {
                    DirectoryInfo dockitDirectoryInfo = new DirectoryInfo(dockitTemptFilePath);
                    foreach (FileInfo file in dockitDirectoryInfo.EnumerateFiles())
                    {
                        // Contains matches any earlier copy whatever its time stamp, so the first
                        // one enumerated is opened and no new copy is written.
                        if (file.Name.Contains(MigrationResources.SampleMetadataFileName))
                        {
                            // Process.Start on a document path lets the shell open it with the
                            // program associated with its extension.
                            Process.Start(file.FullName);
                            return;
                        }
                    }
                }

                string dtNow = string.Format(MigrationResources.MetaDataDownloadTemptFileNameFormat,System.DateTime.Now);
                // File name is the sample name, then the formatted current time, then the CSV
                // extension.
                string TemplateFileName = MigrationResources.SampleMetadataFileName + dtNow + MigrationResources.CSVFileExt;
                string templateFilePath = System.IO.Path.Combine(dockitTemptFilePath, TemplateFileName);
                byte[] bytes = DockitMigrator.Properties.Resources.SampleMetadata;

                using (FileStream stream = new FileStream(templateFilePath, System.IO.FileMode.OpenOrCreate, FileAccess.ReadWrite))
                {
                    BinaryWriter writer = new BinaryWriter(stream);
                    writer.Write(bytes, 0, bytes.Length);
                    writer.Flush();
                    writer.Dispose();
                }

                Process.Start(templateFilePath);
                return;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), MigrationResources.LogCategory, MigrationResources.Exception, ex.Message);
                return;
            }
            finally
            {
                DownloadTemplateFileBtn.IsEnabled = true;
            }
        }
        #endregion MetadataViewListCtrl
        
        #region OpenButton

        /// <summary>
        /// Toggles a ComboBox's drop-down when its templated Border is clicked. The toggle is
        /// queued on the dispatcher and awaited rather than done inline. Senders that are not a
        /// Border templated by a ComboBox are ignored.
        /// </summary>
        private async void OpenButton_Click(object sender, MouseButtonEventArgs e)
        {
            var myThumb = sender;
            await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                if (myThumb != null)
                {
                    if (myThumb is Border && ((Border)myThumb).TemplatedParent is System.Windows.Controls.ComboBox)
                    {
                        System.Windows.Controls.ComboBox thedropdown = (System.Windows.Controls.ComboBox)((Border)myThumb).TemplatedParent;

                        if (thedropdown.IsDropDownOpen)
                        {
                            thedropdown.IsDropDownOpen = false;
                        }
                        else
                        {
                            thedropdown.IsDropDownOpen = true;
                        }
                    }
                }
            }));
        }

        /// <summary>
        /// Lets the user pick a metadata file with the resource-defined filter; a cancelled dialog
        /// or a path that no longer exists loads nothing.
        /// </summary>
        private void btnBrowseFile_Click(object sender, RoutedEventArgs e)
        {
            OpenFileDialog openFile = new OpenFileDialog();
            openFile.Filter = MigrationResources.MetadataFileSelectFilter;
            if (openFile.ShowDialog().Value)
            {
                FileSystemInfoCache info = new FileSystemInfoCache(openFile.FileName, System.IO.FileAttributes.Normal);

                if (!info.Exists) return;

                OpenSelectedFile(info);
            }
        }
        /// <summary>
        /// Loads the file into the control's own DataContext view model rather than a new one. It
        /// sets icon, name and path, clears the sheet choice, reads sheets, flags the main view
        /// model as showing metadata columns, hides the drag-drop hint and leaves the file as the
        /// single collection entry. Used by both the browse button and node drops.
        /// </summary>
        private void OpenSelectedFile(FileSystemInfoCache info)
        {
            MainPage mainpage = (Application.Current.MainWindow as DockitMigrator.MainWindow).View.Content as MainPage;
            MetadataListViewModel mViewModel = this.DataContext as MetadataListViewModel;
            mViewModel.MetadataFileIcon = FileIconCache.GetFileImage(info.FullName);
            mViewModel.MetadataFileName = info.Name;
            mViewModel.MetadataFilePath = info.FullName;
            mViewModel.SelectedSheetName = null;
            mViewModel.GetSheets();
            mainpage._mainViewModel.IsMetadataColumns = true;
            mainpage._mainViewModel.ExplorerViewModel.SPDragDrpContentVisiblity = System.Windows.Visibility.Collapsed;

            SPListViewMetadataItem selectedMdItem = new SPListViewMetadataItem(info.Name, info.FullName, info.Extension, mViewModel.MetadataFileIcon);

            if (mViewModel.SPMetadataCollection.Count > 0)
            {
                mViewModel.SPMetadataCollection.Clear();
            }

            mViewModel.SPMetadataCollection.Add(selectedMdItem);
        }

        private void ButtonColMapping_Click(object sender, RoutedEventArgs e)
        {
            // Closing the mapping panel hides it and animates its width back to zero.
            MappingColumnsPanel.Visibility = Visibility.Collapsed;
            Animate(0);
        }

        /// <summary>
        /// Slides MappingColumnsPanel's Width from its current value to value over 350 ms: 250
        /// opens it and 0 closes it. The storyboard's default fill behaviour holds the final value,
        /// which is what DoAnimation reads back.
        /// </summary>
        public void Animate(double value)
        {
            DoubleAnimation animation = new DoubleAnimation();
            animation.To = value;
            animation.Duration = new Duration(TimeSpan.FromMilliseconds(350));

            Storyboard.SetTarget(animation, MappingColumnsPanel);
            Storyboard.SetTargetProperty(animation, new PropertyPath(Border.WidthProperty));

            Storyboard sb = new Storyboard();
            sb.Children.Add(animation);

            sb.Begin(MappingColumnsPanel);
        }
        #endregion

        #region node Border

        /// <summary>
        /// Handles OS file drops on a node border. The first dropped path that exists, is not a
        /// directory and has a CSV or Excel extension is loaded through OpenSelectedFile. Other
        /// paths are ignored with no error shown.
        /// </summary>
        private void node_Drop(object sender, DragEventArgs e)
        {
            if (e.Data is DataObject && ((DataObject)e.Data).ContainsFileDropList())
            {
                foreach (String location in ((DataObject)e.Data).GetFileDropList())
                {
                    FileSystemInfoCache info = new FileSystemInfoCache(location, System.IO.FileAttributes.Normal);
                    if (info.Exists && !info.IsDirectory)
                    {
                        if (string.Equals(info.Extension, MigrationResources.CSVFileExt, StringComparison.InvariantCultureIgnoreCase) || string.Equals(info.Extension, MigrationResources.ExcelFileExt, StringComparison.InvariantCultureIgnoreCase))
                        {
                            OpenSelectedFile(info);
                            return;
                        }
                    }
                }
            }
        }

        #endregion
        #endregion

        #endregion
    }
}
