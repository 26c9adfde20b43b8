/*
 * Code-behind for the site migration settings form. Radio-button handlers read the sender's Name,
 * compare it case-insensitively with names in Constants, and write the matching enum value into
 * the site or list options of CurrentItemToImportItem. That object is held by the
 * SiteMigrationSettingsViewModel in DataContext. Each change also sets the static
 * SharePointOnlineItemsViewModel._isDirty flag. A template click sets the target template name,
 * and the exception-configuration button either loads web templates or asks the explorer to
 * connect in edit mode.
 */
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.ViewModel;
using System;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Logging;
using System.Windows.Input;

namespace Pelvera.DocKIT.UX.View
{    
    public partial class SiteMigrationSettings : UserControl
    {
        public SiteMigrationSettings()
        {
            InitializeComponent();
        }
        
        private void JobTypeMigration_Changed(object sender, RoutedEventArgs e)
        {
            // The option comes from the control's Name, not its content, so renaming a radio
            // button in the markup breaks the match unless Constants changes with it.
            RadioButton _TypeMigrationOption = sender as RadioButton;
            if (_TypeMigrationOption != null)
            {
                var currentContext = this.DataContext as SiteMigrationSettingsViewModel;
                if (currentContext == null) return;
                // The dirty flag is set before matching, so a button whose name matches none of
                // the three cases still marks the settings changed while the option stays as it
                // was.
                SharePointOnlineItemsViewModel._isDirty = true;
                if (String.Equals(_TypeMigrationOption.Name.ToString(), Constants.SiteMigrationType, StringComparison.InvariantCultureIgnoreCase))
                {
                    // The three names map to SiteOnly, SiteAndList and MigrateAsSites; any other
                    // name leaves MigrationOption unchanged.
                    currentContext.CurrentItemToImportItem.SiteMigrationOption.MigrationOption = SiteOption.SiteOnly;
                }
                else if (String.Equals(_TypeMigrationOption.Name.ToString(), Constants.MigrateSitewithSubSites, StringComparison.InvariantCultureIgnoreCase))
                {
                    currentContext.CurrentItemToImportItem.SiteMigrationOption.MigrationOption = SiteOption.SiteAndList;
                }
                else if (String.Equals(_TypeMigrationOption.Name.ToString(), Constants.MigrateasSites, StringComparison.InvariantCultureIgnoreCase))
                {
                    currentContext.CurrentItemToImportItem.SiteMigrationOption.MigrationOption = SiteOption.MigrateAsSites;
                }                
            }
        }

        private void JobNavigationMigration_Changed(object sender, RoutedEventArgs e)
        {
            RadioButton mappingOption = sender as RadioButton;
            if (mappingOption != null)
            {
                var currentContext = this.DataContext as SiteMigrationSettingsViewModel;

                if (currentContext == null)
                {
                    return;
                }
                SharePointOnlineItemsViewModel._isDirty = true;
                // Only two navigation choices exist: added to navigation or added as a subsite.
                if (String.Equals(mappingOption.Name.ToString(), Constants.AddedToTopNavigation, StringComparison.InvariantCultureIgnoreCase))
                {
                    currentContext.CurrentItemToImportItem.SiteMigrationOption.TraversalOption = SiteTraversalOption.AddedToNavigation;
                }
                else if (String.Equals(mappingOption.Name.ToString(), Constants.AddedasSubSites, StringComparison.InvariantCultureIgnoreCase))
                {
                    currentContext.CurrentItemToImportItem.SiteMigrationOption.TraversalOption = SiteTraversalOption.AddedAsSubsite;
                }
            }
        }

        private void txtblockSTemplate_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            try
            {
                var txtblockSTemplate = sender as System.Windows.Controls.Border;
                if (null != txtblockSTemplate)
                {
                    if (txtblockSTemplate.Tag != null)
                    {
                        // Each template entry's Border carries a SiteMigrationTemplateModel in
                        // Tag; an entry with a missing or differently typed Tag is ignored.
                        Model.SiteMigrationTemplateModel currentTemplateSource = txtblockSTemplate.Tag as Model.SiteMigrationTemplateModel;
                        if (currentTemplateSource != null)
                        {                            
                            // An entry titled with the NothingSelectedAtSource placeholder resets
                            // the target to the source template. Any other entry sets the target
                            // to its own Name, but only when that Name is non-blank.
                            if (!String.Equals(currentTemplateSource.Title, Constants.NothingSelectedAtSource, StringComparison.InvariantCultureIgnoreCase))
                            {
                                var currentContext = this.DataContext as SiteMigrationSettingsViewModel;
                                if (currentContext != null)
                                {
                                    if (currentContext != null && currentContext.CurrentItemToImportItem != null && !string.IsNullOrWhiteSpace(currentTemplateSource.Name))
                                    {
                                        currentContext.CurrentItemToImportItem.SiteMigrationOption.TargetTemplateName = (currentTemplateSource.Name);
                                        // The name is written both into the item's
                                        // SiteMigrationOption and into the view model's
                                        // TargetTemplateName, so the saved option and the
                                        // displayed value agree.
                                        currentContext.TargetTemplateName = currentContext.CurrentItemToImportItem.SiteMigrationOption.TargetTemplateName;
                                    }
                                }
                            }
                            else if (currentTemplateSource != null && String.Equals(currentTemplateSource.Title, Constants.NothingSelectedAtSource, StringComparison.InvariantCultureIgnoreCase))
                            {
                                var currentContext = this.DataContext as SiteMigrationSettingsViewModel;
                                if (currentContext != null)
                                {
                                    if (currentContext != null && currentContext.CurrentItemToImportItem != null)
                                    {
                                        // A chained assignment copies SourceTemplateName into the
                                        // item's option first and then into the view model's
                                        // TargetTemplateName.
                                        currentContext.TargetTemplateName = currentContext.CurrentItemToImportItem.SiteMigrationOption.TargetTemplateName = currentContext.SourceTemplateName;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SiteMigrationSettings.xaml.cs", "txtblockSTemplate_MouseLeftButtonUp", new[] { ex.Message });
            }
            // This sits outside the try, so the form is marked dirty even when no branch applied
            // or an exception was logged.
            SharePointOnlineItemsViewModel._isDirty = true;
        }         

        private void bttnExceptionConfiguration_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // LoadExplorer is async void, so this call returns at its first await. Errors
                // after that point are caught inside LoadExplorer, not by this catch.
                LoadExplorer();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SiteMigrationSettings.xaml.cs", "bttnExceptionConfiguration_Click", new[] { ex.Message });
            }
        }

        private async void LoadExplorer()
        {
            try
            {
                MainPage migratorMainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).fnw.Content as MainPage;
                var _explorer = migratorMainPage._mainViewModel.ExplorerView;
                if (null != _explorer)
                {
                    // Only the first child of the explorer container is checked. If it is a
                    // SharePointExplorer, the web templates are loaded; otherwise the explorer is
                    // asked to connect in edit mode.
                    if (_explorer.ExplorerContainer.Children[0] is SharePointExplorer)
                    {
                        var currentContext = this.DataContext as SiteMigrationSettingsViewModel;
                        if (currentContext != null)
                        {
                            await currentContext.LoadWebTemplates();
                        }
                    }
                    else
                    {
                        await _explorer.ConnectWithEditMode(true);
                    }
                }
                else
                {
                    await _explorer.ConnectWithEditMode(true);
                }
            }            
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SiteMigrationSettings.xaml.cs", "LoadExplorer", new[] { ex.Message });
            }
        }

        private void JobListMigration_Changed(object sender, RoutedEventArgs e)
        {
            RadioButton mappingOption = sender as RadioButton;
            if (mappingOption != null)
            {
                var currentContext = this.DataContext as SiteMigrationSettingsViewModel;
                if (currentContext == null)
                {
                    return;
                }
                SharePointOnlineItemsViewModel._isDirty = true;
                // The three list options map to Both, Structure and Content; any other name leaves
                // the list option unchanged but the dirty flag is already set.
                if (String.Equals(mappingOption.Name.ToString(), Constants.onlylistornotsurethecontent, StringComparison.InvariantCultureIgnoreCase))
                {
                    currentContext.CurrentItemToImportItem.ListMigrationOption.MigrationOption = ListMigrationOption.Both;
                }
                else if (String.Equals(mappingOption.Name.ToString(), Constants.onlythelistandnocontents, StringComparison.InvariantCultureIgnoreCase))
                {
                    currentContext.CurrentItemToImportItem.ListMigrationOption.MigrationOption = ListMigrationOption.Structure;
                }
                else if (String.Equals(mappingOption.Name.ToString(), Constants.Onlythecontentsandnolist, StringComparison.InvariantCultureIgnoreCase))
                {
                    currentContext.CurrentItemToImportItem.ListMigrationOption.MigrationOption = ListMigrationOption.Content;
                }
            }
        }
    }
}
