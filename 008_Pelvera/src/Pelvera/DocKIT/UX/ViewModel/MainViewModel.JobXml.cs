/*
 * Writes several XML settings files for the current project and user, and refreshes parts of the
 * main window from the view model's state. PrepareXMLForFMS builds the column-mapping file under
 * the project folder: it reads ColumnMappingViewModel on the UI dispatcher and, when that view
 * model is absent, falls back to default metadata columns. SaveTimeZoneMappingDetails and
 * WriteRenamingRuleMetadataValues write time-zone and renaming-rule files. RefreshExplorerTitle
 * rebinds a new Explorer page to ExplorerViewModel and navigates to it.
 * AddMenuToContentLeftUserDefinedMenu adds a left menu entry once per name. The methods share
 * _settings, ColumnMappingViewModel, ExplorerViewModel and LeftMenuItems with the rest of the
 * partial class.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using DockitMigrator;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel : ViewModelBase, IProcessIndicator
    {
        /// <summary>
        /// To prepare XML for FMS
        /// </summary>
        public async void PrepareXMLForFMS()
        {
            // Because the method is async void, an exception escaping the await would have no
            // caller to observe it, so it is caught and logged here.
            try
            {
                await WriteColumnMappingMetatdaValuesAsync();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SharePointMigrationResource.General_Message_FormView(), SharePointMigrationResource.Log_Message_WriteColumnMappingData(), ex.Message);
            }
        }

        /// <summary>
        /// Collects folder metadata columns either from the current mapping grid or from defaults,
        /// then saves them only if at least one column was gathered.
        /// </summary>
        private async Task WriteColumnMappingMetatdaValuesAsync()
        {
            string filePath = string.Empty;

            ColumnMappingSettings columnMappingSettings = new ColumnMappingSettings();

            filePath = String.Empty;

            // The file path is built from the projects folder and _settings.Name, so _settings
            // must be set with a name before this runs.
            filePath = Path.Combine(Product.ProjectsFolderPath, _settings.Name, Pelvera.DocKIT.Core.Product.FileSystemMigration_ColumnMappingSettings);

            // The mapping collection is read on the UI thread, and awaiting the dispatcher
            // operation waits until that work finishes. A return inside this lambda only leaves
            // the lambda, so execution still reaches the fallback and save steps below.
            await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
             {
                 try
                 {
                     if (ColumnMappingViewModel != null)
                     {
                         // With no mapping rows the lambda exits before deleting anything,
                         // columnMappingSettings stays empty, and the existing file is left
                         // untouched.
                         if (ColumnMappingViewModel.MappingFileColumns.Count == 0)
                             return;

                         // The delete happens before the count check below, so if that check fails
                         // the project ends up with no mapping file.
                         if (File.Exists(filePath))
                         {
                             File.Delete(filePath);
                         }

                         ObservableCollection<ColumnMappingModel> mappings = ColumnMappingViewModel.MappingFileColumns;

                         // Counts the distinct target columns fed from FileName or FolderColumn
                         // sources, for example rows FileName→Date1, FolderColumn→Date1 and
                         // FolderColumn→Date2 give 2.
                         int columnsCount = mappings
                         .Where(x => x.Source == SourceReportColumn.FileName.ToString() || x.Source == SourceReportColumn.FolderColumn.ToString())
                         .Select(x => x.TargetColumn)
                         .Distinct().Count();

                         // Counts every row typed as date-time, without removing duplicates, so
                         // the three example rows above, if all are date-time, give 3.
                         int dateTimeColumnsCount = mappings
                         .Where(x => x.DataType == FieldType.FieldDateTime.ToString())
                         .Select(x => x.Source)
                         .Count();

                         // With the example counts of 3 and 2 the lambda exits here, nothing is
                         // collected, and no file is saved.
                         if (dateTimeColumnsCount != columnsCount)
                             return;

                         // The folder name comes from SPConnectionViewModel.projectName, whereas
                         // filePath was built from _settings.Name.
                         CreateProjectFolder(SPConnectionViewModel.projectName);

                         // Only rows marked MapColumn are written, with TargetColumn stored as the
                         // SharePoint column.
                         foreach (ColumnMappingModel colMapModel in ColumnMappingViewModel.MappingFileColumns.Where(x => x.MapColumn == true))
                         {
                             ColumnSettings colSettings = new ColumnSettings();
                             colSettings.SharePointColumn = colMapModel.TargetColumn;
                             colSettings.SourceColumn = colMapModel.SourceColumn;
                             colSettings.Source = colMapModel.Source;
                             colSettings.DefaultValue = colMapModel.DefaultValue;
                             columnMappingSettings.FolderMetadataColumns.Add(colSettings);
                         }
                     }
                 }
                 catch (Exception ex)
                 {
                     LogService.ActiveLogWriter.WriteError(Guid.Empty, SharePointMigrationResource.General_Message_FormView(), SharePointMigrationResource.Log_Message_WriteColumnMappingData(), ex.Message);
                 }
             }));

            // This branch runs only when no mapping view model exists. It assigns a new one to the
            // property, so later calls take the dispatcher path instead.
            if (ColumnMappingViewModel == null)
            {
                if (File.Exists(filePath))
                {
                    // When the saved file already holds columns, nothing is added here, so the
                    // save below is skipped and the file stays as it was.
                    ColumnMappingSettings settings = await ColumnMappingSettings.LoadAsync(filePath);

                    // A file that loads as null or holds no columns is treated like a missing file
                    // and replaced with the defaults.
                    if (settings == null || settings.FolderMetadataColumns.Count <= 0)
                    {
                        ColumnMappingViewModel = new ColumnMappingViewModel();

                        foreach (ColumnMappingModel colMapModel in await ColumnMappingViewModel.AddDefaultMetadataColumns())
                        {
                            ColumnSettings colSettings = new ColumnSettings();
                            colSettings.SharePointColumn = colMapModel.TargetColumn;
                            colSettings.SourceColumn = colMapModel.SourceColumn;
                            colSettings.Source = colMapModel.Source;
                            colSettings.DefaultValue = colMapModel.DefaultValue;
                            columnMappingSettings.FolderMetadataColumns.Add(colSettings);
                        }
                    }
                }
                else
                {
                    ColumnMappingViewModel = new ColumnMappingViewModel();

                    foreach (ColumnMappingModel colMapModel in await ColumnMappingViewModel.AddDefaultMetadataColumns())
                    {
                        ColumnSettings colSettings = new ColumnSettings();
                        colSettings.SharePointColumn = colMapModel.TargetColumn;
                        colSettings.SourceColumn = colMapModel.SourceColumn;
                        colSettings.Source = colMapModel.Source;
                        colSettings.DefaultValue = colMapModel.DefaultValue;
                        columnMappingSettings.FolderMetadataColumns.Add(colSettings);
                    }
                }
            }

            // Saving only when columns were gathered means an empty run never writes an empty
            // mapping file.
            if (columnMappingSettings.FolderMetadataColumns.Count > 0)
                await columnMappingSettings.SaveAsync(filePath);
        }

        /// <summary>
        /// To save Timezone mappings to XML
        /// </summary>
        public async void SaveTimeZoneMappingDetails()
        {
            try
            {
                // If WebTimeZoneItems is null, the settings object is saved with whatever
                // TimeZoneMappings it was constructed with. SaveAsync takes no path, so
                // TimeZoneMappingSettings chooses where to write.
                TimeZoneMappingSettings settings = new TimeZoneMappingSettings();

                if (WebTimeZoneItems != null)
                {
                    // ToList copies the items into a new list, so later changes to the observable
                    // collection do not alter this list.
                    settings.TimeZoneMappings = WebTimeZoneItems.ToList<TimeZoneMapping>();
                }

                await settings.SaveAsync();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SharePointMigrationResource.Log_Message_FormView(), SharePointMigrationResource.Log_Message_SaveTimeZoneMappingDetails(), ex.Message);
            }
        }

        /// <summary>
        /// Used to Write Renamingrule Metadata Values
        /// </summary>
        public async void WriteRenamingRuleMetadataValues()
        {
            // Both paths are declared outside the lambda so that the values assigned on the
            // dispatcher are visible to SaveAsync after the await.
            string folderpath = string.Empty;
            string filePath = string.Empty;

            try
            {
                folderpath = String.Empty;
                filePath = String.Empty;

                RenamingRulesSettings renamingRuleSettings = new RenamingRulesSettings();

                await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                 {

                     // The file lives in a shared user-data folder rather than a project folder,
                     // so every project uses the same renaming rules.
                     folderpath = Path.Combine(Product.CommonUserDataFolderPath, "Migration");
                     filePath = Path.Combine(folderpath, "RenamingRules_Settings.xml");

                     if (!Directory.Exists(folderpath))
                     {
                         Directory.CreateDirectory(folderpath);
                     }

                     // The rule list is rebuilt from scratch on each call, so the saved file
                     // always holds these fixed find/replace pairs mapped to Constants.Hash and
                     // Constants.And.
                     List<RenamingRule> renamingRulelist = new List<RenamingRule>()
                       {
                           new RenamingRule
                           {
                               FindChars = "_x0023_",
                               ReplaceChars = Constants.Hash
                           },
                           new RenamingRule
                           {
                               FindChars="_x0026_",
                               ReplaceChars=Constants.And,
                           },
                       };


                     // Both lists receive the same RenamingRule instances, so changing a rule
                     // object in one list before the save also changes it in the other.
                     renamingRuleSettings.RenamingRule.AddRange(renamingRulelist);
                     renamingRuleSettings.RenamingFolderRule.AddRange(renamingRulelist);
                     // Folder rules get a third rule that turns spaces into underscores; file
                     // rules keep only the two shared ones.
                     renamingRuleSettings.RenamingFolderRule.Add(new RenamingRule
                     {
                         FindChars = " ",
                         ReplaceChars = "_"
                     });
                 }));

                await renamingRuleSettings.SaveAsync(filePath);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SharePointMigrationResource.Log_Message_MainViewModel(), SharePointMigrationResource.Log_Message_WriteRenamingRuleMetadataValues(), ex.Message);
            }
        }

        /// <summary>
        /// To refresh the ExplorerTitle
        /// </summary>
        public async void RefreshExplorerTitle()
        {
            try
            {
                // If the window content is not a MainPage, mainWindow is null and the later
                // dereference throws, which the empty catch below absorbs.
                var mainWindow = ((MainWindow)(System.Windows.Application.Current.MainWindow)).ContentHolder.Content as MainPage;
                // A fresh Explorer is created on every call, so the checks below inspect the newly
                // built control rather than the one on screen.
                Explorer ucrExplorer = new Explorer();

                await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    if (ucrExplorer.Explorer_ViewColumn.Children[0] is SharePointExplorer)
                    {
                        SharePointExplorer control = (SharePointExplorer)ucrExplorer.Explorer_ViewColumn.Children[0];

                        if (control != null)
                        {
                            SharePointExplorerListViewModel dataobject = control.FolderList_ListView.DataContext as SharePointExplorerListViewModel;

                            if (dataobject != null && dataobject._sharePointExplorerViewModel != null)
                            {
                                // The add-folder template is hidden when a SharePoint context is
                                // present and shown when there is none.
                                if (dataobject._sharePointExplorerViewModel._spContextContainer._currentContext != null)
                                {
                                    ucrExplorer.Explorer_AddFolderTemplate.Visibility = System.Windows.Visibility.Hidden;
                                }
                                else
                                {
                                    ucrExplorer.Explorer_AddFolderTemplate.Visibility = System.Windows.Visibility.Visible;
                                }
                            }
                        }
                    }

                    this.ExplorerViewModel._projectSettings = _settings;
                    this.ExplorerViewModel.SiteName = _settings.SiteName;
                    this.ExplorerViewModel.Url = _settings.Url;
                    // Clearing the view model and DataContext before assigning them means WPF sees
                    // a change even when the same object is assigned again.
                    ucrExplorer._explorerViewModel = null;
                    ucrExplorer.DataContext = null;
                    ucrExplorer._explorerViewModel = this.ExplorerViewModel;
                    ucrExplorer.DataContext = this.ExplorerViewModel;
                    // The tab header is set to the project name from _settings.
                    mainWindow._mainViewModel.TabHeader = _settings.Name;

                }));

                // Navigation runs only after the dispatcher work has completed. Any failure in
                // this method leaves the current view unchanged, because the catch ignores it.
                mainWindow.Explorer_View.Navigate(ucrExplorer);

            }

            catch
            {
            }
        }

        /// <summary>
        /// To display Azure Settings View
        /// </summary>
        [Obsolete("Method Replaced with external login")]
        public async void OpenAzureSettingsViewAsync()
        {
            try
            {
                object contentHolder = ((MainWindow)System.Windows.Application.Current.MainWindow).ContentHolder.Content;
                AzureSettingsView azureSettingsView = new AzureSettingsView();
                AzureAccountDetailsViewModel azureAccountDetailsViewModel = new AzureAccountDetailsViewModel();
                // Azure settings are loaded before the view model is bound to the popup text box.
                await azureAccountDetailsViewModel.LoadAzureSettingsAsync();
                azureSettingsView.popupTxtBox.DataContext = null;
                azureSettingsView.popupTxtBox.DataContext = azureAccountDetailsViewModel;
                azureSettingsView = null;
                azureAccountDetailsViewModel = null;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SharePointMigrationResource.Log_Message_MainViewModel(), SharePointMigrationResource.Log_Message_OpenAzureSettingsViewAsync(), ex.Message);
            }
        }
        public async void AddMenuToContentLeftUserDefinedMenu(string menuName)
        {
            // The menu item is created before dispatching, with an empty second argument.
            var LeftMenuMetadata = new MainViewModelMenu(menuName, string.Empty);
            await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                // The check and the add both run on the UI thread, so repeated calls with the same
                // name add only one entry.
                if (new ObservableCollection<MainViewModelMenu>(this.LeftMenuItems.Where(a => a.MetroMenuName == menuName)).Count == 0)
                {
                    this.LeftMenuItems.Add(LeftMenuMetadata);
                }
            }));
        }
    }
}
