/*
 * A WPF view that saves the current mapping or template data as a named template file in a
 * category-specific folder. Load must run first: it records the category and source-target rows,
 * sets the destination folder and creates it. When the user triggers CreateTemplate, the name is
 * validated. In replace mode any existing file is moved to a temp backup, then one
 * category-specific save method writes the file. If no file appears, the backup is restored;
 * otherwise the main page shows a success message and closes its popup.
 */
using DockitMigrator;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using TaskManagerBase = Pelvera.XPlica.TaskManagerBase;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for SaveAsTemplateView.xaml
    /// </summary>
    public partial class SaveAsTemplateView : UserControl
    {
        /// <summary>
        /// Source-target rows supplied by Load; the permission, domain, user and site-or-list saves
        /// read them, but the column save does not.
        /// </summary>
        List<TemplateContent> _content;
        /// <summary>
        /// Set from outside this view and read only by the column save, which uses it only if it is
        /// a sequence of ColumnMappingModel.
        /// </summary>
        public object _columnMappingTemplateContent;
        /// <summary>
        /// Folder that template files are written to, set by Load; every template path is built
        /// from it, so Load has to run before CreateTemplate.
        /// </summary>
        string destPath;
        /// <summary>
        /// Set from the combo box text during validation and then formatted into the file name by
        /// every save method.
        /// </summary>
        string templateName;
        /// <summary>
        /// Chooses the save method in CreateTemplate and is replaced by the category passed to
        /// Load.
        /// </summary>
        TemplateCategory _templateCategory = TemplateCategory.ColumnMappingTemplates;
        public SaveAsTemplateView()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Click handler that validates the name, saves by category and then either restores a
        /// replaced file or reports success; any exception outside the save methods is logged and
        /// no message is shown.
        /// </summary>
        private async void CreateTemplate(object sender, RoutedEventArgs e)
        {
            try
            {
                if (ValidateTamplateName())
                {
                    // Stays null unless an existing file was moved aside, which is the signal for
                    // the restore step after saving.
                    string backupPath = null;
                    if ((bool)ReplaceExisting.IsChecked)
                    {
                        string sourcePath;
                        sourcePath = Path.Combine(destPath, string.Format(Properties.Resources.TemplateFileName, templateName));
                        if (File.Exists(sourcePath))
                        {
                            // The existing template is copied to a temporary file and then
                            // deleted, so the save method writes a new file instead of merging
                            // into the old one.
                            backupPath = Path.GetTempFileName();
                            File.Copy(sourcePath, backupPath, true);
                            File.Delete(sourcePath);
                        }
                    }
                    // Exactly one branch runs; a category with no branch saves nothing.
                    if (_templateCategory == TemplateCategory.PermissionMappingTemplates)
                    {
                        await SeveTemplatePermission();
                    }
                    else if (_templateCategory == TemplateCategory.UserMappingTemplates)
                    {
                        await SaveTemplateuser();
                    }
                    else if (_templateCategory == TemplateCategory.DomainMappingTemplates)
                    {
                        await SeveTemplateDomain();
                    }
                    else if (_templateCategory == TemplateCategory.ColumnMappingTemplates)
                    {
                        await SeveTemplateColumn();
                    }
                    else if (_templateCategory == TemplateCategory.SiteOrListTemplates)
                    {
                        await SaveTemplateSiteOrList();
                    }
                    // The save methods log their own errors instead of throwing, so the absence of
                    // the file is the only sign of failure here. If "Alpha" is replaced and its
                    // save fails, the old file is copied back from the temp file, the temp file is
                    // deleted and the method returns without a success message.
                    if (backupPath != null)
                    {
                        string savedPath = Path.Combine(destPath, string.Format(Properties.Resources.TemplateFileName, templateName));
                        bool restored = !File.Exists(savedPath);
                        if (restored)
                        {
                            File.Copy(backupPath, savedPath);
                        }
                        File.Delete(backupPath);
                        if (restored)
                        {
                            return;
                        }
                    }
                    // The success popup lives on the MainPage hosted in the main window's frame;
                    // the cast fails with an exception if another page is shown, and that
                    // exception is logged by the catch below.
                    MainPage MP = ((System.Windows.Application.Current.MainWindow as MainWindow).CurrentPageFrame.Content as MainPage);
                    MP._mainViewModel.PopMessage = Properties.Resources.SavedSuccess;
                    MP._mainViewModel.DisplayPopupMessage();
                    // Hides the popup that hosts this view and clears its panel so this view is
                    // not left inside it.
                    MP.popUp.Visibility = Visibility.Collapsed;
                    if (MP.popUpPanel.Children.Count > 0)
                    {
                        MP.popUpPanel.Children.Clear();
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.resourcesErrorModule, Properties.Resources.UI_Manager_Copy_Error, new string[] { ex.Message });
            }
        }
        /// <summary>
        /// To Validate the template name
        /// </summary>
        bool ValidateTamplateName()
        {
            // Checks are made in order and the first failure writes its message to txtErrorText
            // and returns false; the text is cleared first so an old message does not remain after
            // a valid name.
            try
            {
                string errorMessage = LocalizedResources.DialogMessageErrorTemplateName;
                txtErrorText.Text = string.Empty;
                // The untrimmed text is stored, while the length, reserved-name and file-name
                // checks use the trimmed form.
                templateName = cmbTemplateName.Text;
                if (string.IsNullOrWhiteSpace(templateName))
                {
                    txtErrorText.Text = LocalizedResources.DialogMessageErrorTemplateNameEmpty;
                    return false;
                }
                else if (templateName.Trim().Length > 100)
                {
                    // Length is measured after trimming, so 100 letters followed by two spaces
                    // pass, but 101 letters fail.
                    txtErrorText.Text = LocalizedResources.DialogMessageErrorTemplateNameLength;
                    return false;
                }
                else if (templateName.Trim() == Consts.ReferenceListName || templateName.Trim() == Consts.ExcludedTemplateFileName)
                {
                    // Names equal to the reference list name or the excluded template file name
                    // are rejected so they cannot be overwritten by a user template.
                    txtErrorText.Text = string.Format(errorMessage, LocalizedResources.DialogMessageErrorTemplateSystemReserved);
                    return false;
                }
                else if (!Validate.IsValidFileName(templateName.Trim()))
                {
                    txtErrorText.Text = string.Format(errorMessage, LocalizedResources.DialogMessageErrorTemplateSpecialChars);
                    return false;
                }
                else if (ReplaceExisting.IsChecked == false && File.Exists(Path.Combine(destPath, string.Format(Properties.Resources.TemplateFileName, templateName))))
                {
                    // This check runs only when ReplaceExisting is unchecked; in replace mode an
                    // existing file is handled by the backup in CreateTemplate.
                    txtErrorText.Text = LocalizedResources.ExistingTemplateError;
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.resourcesErrorModule, Properties.Resources.UI_Manager_Copy_Error, new string[] { ex.Message });
            }
            // Reached only after an exception was logged, so a failing check never allows a save.
            return false;
        }
        /// <summary>
        /// Load combobox item
        /// </summary>
        public void Load(TemplateCategory category, List<TemplateContent> content, bool isSharePointTemplate)
        {
            try
            {
                // Category and rows are stored before the path is resolved, so they are kept even
                // if building the path throws.
                _templateCategory = category;
                _content = content;
                if (isSharePointTemplate)
                {
                    // SharePoint templates go under the SharePoint configuration folder, in a
                    // subfolder named by the template prefix resource followed by the category
                    // name.
                    destPath = Path.Combine(TaskManagerBase.ConfigFolderPath, Properties.Resources.spConfigFileName, Properties.Resources.spTemplates + category.ToString());
                }
                else
                {
                    destPath = GetSourcePath(category);
                }
                // The folder is created here so that later File.Exists and save calls have a
                // directory to work in.
                CheckDirectoryExistsInPath();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.resourcesErrorModule, Properties.Resources.UI_Manager_Error, new string[] { ex.Message });
            }
        }
        /// <summary>
        /// Maps each category to its folder under the config folder: column mappings go to the
        /// reference list folder, and the others go to named subfolders of the options folder.
        /// </summary>
        string GetSourcePath(TemplateCategory category)
        {
            string sourcePath = string.Empty;
            if (category == TemplateCategory.ColumnMappingTemplates)
            {
                sourcePath = Path.Combine(TaskManagerBase.ConfigFolderPath, Properties.Resources.ReferenceListFolderName);
            }
            else if (category == TemplateCategory.DomainMappingTemplates)
            {
                sourcePath = Path.Combine(TaskManagerBase.ConfigFolderPath, Properties.Resources.OptionsFolderName, Properties.Resources.DomainMappingTemplatesFolderName);
            }
            else if (category == TemplateCategory.PermissionMappingTemplates)
            {
                sourcePath = Path.Combine(TaskManagerBase.ConfigFolderPath, Properties.Resources.OptionsFolderName, Properties.Resources.PermissionMappingTemplatesFolderName);
            }
            else if (category == TemplateCategory.SiteOrListTemplates)
            {
                sourcePath = Path.Combine(TaskManagerBase.ConfigFolderPath, Properties.Resources.OptionsFolderName, Properties.Resources.ListTemplateOptionsFolderName);
            }
            else if (category == TemplateCategory.UserMappingTemplates)
            {
                sourcePath = Path.Combine(TaskManagerBase.ConfigFolderPath, Properties.Resources.OptionsFolderName, Properties.Resources.UserMappingTemplatesFolderName);
            }
            // For a category with no branch this stays empty, which CheckDirectoryExistsInPath
            // skips.
            return sourcePath;
        }
        /// <summary>
        /// Save permission template
        /// </summary>
        Task SeveTemplatePermission()
        {
            // Task.Run with an async lambda returns a task that completes only after the inner
            // SaveAsync finishes, so the awaiting caller checks for the file only after writing
            // ends.
            return Task.Run(async () =>
            {
                var settings = new PermissionMappingSetting();

                try
                {
                    // Null content writes no file, which CreateTemplate treats as a failed save
                    // when a backup exists.
                    if (_content == null)
                        return;

                    var items = new List<PermissionMapping>();
                    foreach (var item in _content)
                    {
                        var val = new PermissionMapping();
                        // Both sides are trimmed; a null Source or Target throws, the whole save
                        // is logged as an error and no file is written.
                        val.Source = item.Source.Trim();
                        val.Target = item.Target.Trim();
                        items.Add(val);
                    }
                    settings.PermissionMappingItems = items;
                    var fileName = Path.Combine(destPath, string.Format(Properties.Resources.TemplateFileName, templateName));
                    await settings.SaveAsync(fileName);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.resourcesErrorModule, Properties.Resources.UI_ManagerSaveFileError, new string[] { ex.Message });
                }
            });
        }
        /// <summary>
        /// Check  the directory exis or not
        /// </summary>
        void CheckDirectoryExistsInPath()
        {
            // Creation errors are logged rather than thrown, so Load finishes even when the folder
            // cannot be made.
            try
            {
                if (!string.IsNullOrWhiteSpace(destPath) && !Directory.Exists(destPath))
                {
                    Directory.CreateDirectory(destPath);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.resourcesErrorModule, Properties.Resources.Error_Fail_To_CreateFile, new string[] { ex.Message });
            }
        }
        /// <summary>
        /// Save teplate domain
        /// </summary>
        Task SeveTemplateDomain()
        {
            return Task.Run(async () =>
            {
                // This null check is outside the try block; returning here also leaves no file.
                if (_content == null)
                    return;

                var settings = new DomainMappingSettings();
                try
                {
                    foreach (var item in _content)
                    {
                        var val = new DomainMapping();
                        val.Source = item.Source.Trim();
                        val.Target = item.Target.Trim();
                        settings.DomainItems.Add(val);
                    }
                    var fileName = Path.Combine(destPath, string.Format(Properties.Resources.TemplateFileName, templateName));
                    // Awaited, so the file is written before the returned task finishes.
                    await settings.SaveAsync(fileName);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.resourcesErrorModule, Properties.Resources.UI_ManagerSaveFileError, new string[] { ex.Message });
                }
            });
        }
        /// <summary>
        /// Save template column
        /// </summary>
        async Task SeveTemplateColumn()
        {
            // Runs on the calling thread, unlike the permission, domain and user saves, which run
            // on the thread pool.
            try
            {
                var settings = new ColumnMappingSettings();
                string fileName = string.Empty;
                fileName = Path.Combine(destPath, string.Format(Properties.Resources.TemplateFileName, templateName));
                // The as cast gives null for any other type, and then nothing is saved.
                var _columnTemplateContent = _columnMappingTemplateContent as IEnumerable<ColumnMappingModel>;

                // The check counts all rows before filtering, so a collection whose rows are all
                // hidden or unmapped still writes a file with no columns.
                if (_columnTemplateContent != null && _columnTemplateContent.Count() > 0)
                {
                    // Keeps only visible rows with a target column; a null TargetColumn is not
                    // equal to the empty string, so such a row passes the filter.
                    foreach (var item in _columnTemplateContent.Where(m => m.IsVisible && m.TargetColumn != string.Empty))
                    {
                        var val = new ColumnSettings();
                        val.SharePointColumn = item.TargetColumn;
                        val.SourceColumn = item.SourceColumn;
                        val.Source = item.Source;
                        val.DefaultValue = item.DefaultValue;
                        // Each kept row becomes one folder metadata column entry, with the target
                        // column stored as the SharePoint column.
                        settings.FolderMetadataColumns.Add(val);
                    }
                    await settings.SaveAsync(fileName);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.resourcesErrorModule, Properties.Resources.UI_ManagerCreateProjectError, new string[] { ex.Message });
            }
        }
        /// <summary>
        /// Save template site and list
        /// </summary>
        async Task SaveTemplateSiteOrList()
        {
            try
            {
                // Like the column save, this runs on the calling thread.
                string filename = Path.Combine(destPath, string.Format(Properties.Resources.TemplateFileName, templateName));
                var settings = new ListTemplateOptionsManager();
                // If _content is null, the loop throws, the outer catch logs it and no file is
                // written.
                foreach (var item in _content)
                {
                    // Each row has its own try, so one bad row, such as one with a null Source, is
                    // logged and skipped while the others are still added.
                    try
                    {
                        settings.Templates.MappedTemplates.Add(new TemplatePair(item.Source.Trim(), item.Target.Trim()));
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.resourcesErrorModule, Properties.Resources.TemplateMappingError, new string[] { ex.Message });
                    }
                }
                // The file is saved even if some rows were skipped, so it may hold fewer pairs
                // than _content.
                await settings.SaveAsync(filename);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.resourcesErrorModule, Properties.Resources.UI_ManagerTemplateSaveError, new string[] { ex.Message });
            }
        }
        /// <summary>
        /// Save user template user
        /// </summary>
        Task SaveTemplateuser()
        {
            // Follows the same Task.Run pattern as the permission save; errors are logged and the
            // returned task still completes normally.
            return Task.Run(async () =>
            {
                try
                {
                    // Null content skips the save, so no file is written.
                    if (_content != null)
                    {
                        var settings = new UserMappingSettings();
                        foreach (var item in _content)
                        {
                            var val = new UserMapping();
                            val.Source = item.Source.Trim();
                            val.Target = item.Target.Trim();
                            settings.UserMappingItems.Add(val);
                        }
                        string destFile = Path.Combine(destPath, string.Format(Properties.Resources.TemplateFileName, templateName));
                        await settings.SaveAsync(destFile);
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.resourcesErrorModule, Properties.Resources.UserMapping, new string[] { ex.Message });
                }
            });
        }

        /// <summary>
        /// Fills the name box with the current settings name when the control loads, so saving
        /// defaults to that name.
        /// </summary>
        private void templateNameContent_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Any failure here, such as a missing MainPage or settings, is ignored and the box
                // keeps its existing text.
                var mainPage = (Application.Current.MainWindow as MainWindow).CurrentPageFrame.Content as MainPage;
                if (mainPage._mainViewModel != null && mainPage._mainViewModel._settings != null)
                {
                    cmbTemplateName.Text = mainPage._mainViewModel._settings.Name;
                }
            }
            catch (Exception)
            {
                // Nothing to do
            }
        }
    }
    /// <summary>
    /// One source-target row passed into Load and trimmed by the save methods when they build their
    /// mapping items.
    /// </summary>
    public class TemplateContent
    {
        public string Source;
        public string Target;
        /// <summary>
        /// The values are stored as given, and trimming happens only when saving.
        /// </summary>
        public TemplateContent(string s, string t)
        {
            Source = s;
            Target = t;
        }
    }
}
