using System;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using FSUIManagement.NavigatePage;
using Microsoft.Win32;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// The batch file step: the CSV or Excel file that lists what the job moves, dropped on the
    /// page or browsed for, kept as the task's batch and content file.
    /// </summary>
    public partial class DragDrop : Page
    {
        private static readonly string[] Extensions = { ".csv", ".xlsx", ".xls" };
        private readonly NavigationPages _navigationPages;

        /// <summary>isImport tells the import and update steps from the export step; both keep the same file.</summary>
        public DragDrop(NavigationPages navigationPages, bool isImport)
        {
            _navigationPages = navigationPages;
            InitializeComponent();
            Pelvera.Dockit.Importing.Model.TaskSettings settings = Settings;
            if (settings != null)
            {
                txtFileName.Text = settings.BatchFile.BatchFileName;
                txtSheetName.Text = settings.BatchFile.BatchSheetName;
            }
        }

        /// <summary>The job's settings; a list job keeps them in the list task settings.</summary>
        private Pelvera.Dockit.Importing.Model.TaskSettings Settings => _navigationPages.TaskSettings ?? _navigationPages.ListTaskSettings;

        private void DragDrop_Loaded(object sender, RoutedEventArgs e)
        {
            _navigationPages.CurrentSettingsPage = SavePage.BatchFilePage;
        }

        private void DropBorder_Drop(object sender, DragEventArgs e)
        {
            string[] files = e.Data.GetData(DataFormats.FileDrop) as string[];
            if (files != null && files.Length > 0)
            {
                txtFileName.Text = files[0];
            }
        }

        private void btnBrowse_Click(object sender, RoutedEventArgs e)
        {
            OpenFileDialog dialog = new OpenFileDialog { Filter = "Batch files (*.csv;*.xlsx;*.xls)|*.csv;*.xlsx;*.xls" };
            if (dialog.ShowDialog() == true)
            {
                txtFileName.Text = dialog.FileName;
            }
        }

        public bool Validate()
        {
            string file = txtFileName.Text.Trim();
            bool valid = File.Exists(file) && Extensions.Contains(Path.GetExtension(file).ToLowerInvariant());
            ErrorTxtBlk.Visibility = valid ? Visibility.Collapsed : Visibility.Visible;
            return valid;
        }

        public void Save()
        {
            Pelvera.Dockit.Importing.Model.TaskSettings settings = Settings;
            settings.BatchFile.BatchFileName = txtFileName.Text.Trim();
            settings.BatchFile.BatchSheetName = txtSheetName.Text.Trim();
            settings.ContentFileName = settings.BatchFile.BatchFileName;
            settings.ContentSheetName = settings.BatchFile.BatchSheetName;
        }
    }
}
