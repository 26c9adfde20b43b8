/*
 * Code-behind for a control where the user pairs source names with target names and then saves
 * those pairs as a template or loads a saved one. Row selection, toggle clicks and clicks on
 * child-item borders hand the clicked model object to the SiteListTemplateViewModel held in
 * DataContext, which does the mapping work. The save and load buttons reach the MainPage shown in
 * the application's main window, empty its MigratorMainGrid, show its TemplateManagerOverlay and
 * insert a template view at index 0. That view gets a promote flag worked out from whether the job
 * is an Office-to-Office 365 migration.
 */
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows.Data;
using System;
using System.ComponentModel;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Logging;
using System.Linq;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for SiteListTemplateView.xaml
    /// </summary>
    public partial class SiteListTemplateView : UserControl
    {
        public SiteListTemplateView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The source and target filters accept every item, so a Refresh of either collection view
        /// shows the whole collection again.
        /// </summary>
        private void FilterDataSourceItems(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }
        private void FilterDataTargetItems(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        private void sourceLstMapping_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // SelectionChanged also fires when the selection is cleared, so a null
                // SelectedItem is ignored and is not passed to the view model.
                if (null != sourceLstMapping && sourceLstMapping.SelectedItem != null)
                {
                    SiteListTemplateViewModel currentContext = this.DataContext as SiteListTemplateViewModel;
                    if (currentContext != null)
                    {
                        currentContext.ChangeSelectedItem(sourceLstMapping.SelectedItem as Model.UserMappingModel);
                    }
                }
            
            }            
            catch (Exception)
            {
                
            }
        }

        private void ToggleButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The row comes from the button's Tag, not from the list selection, so a toggle
                // works even on a row that is not selected. The row is first made the selected
                // item and then its source children are enumerated, in that order.
                System.Windows.Controls.Primitives.ToggleButton button = sender as System.Windows.Controls.Primitives.ToggleButton;
                if (null != button)
                {
                    Model.UserMappingModel rowItem = button.Tag as Model.UserMappingModel;
                    if (rowItem != null)
                    {
                        SiteListTemplateViewModel vm = this.DataContext as SiteListTemplateViewModel;
                        vm.ChangeSelectedItem(rowItem);
                        vm.EnumurateSourceChildren(rowItem);

                    }
                }
            }            
            catch (Exception)
            {
                
            }
        }
        public void CollectionViewSourceRefresh()
        {
            try
            {                
                // FindResource throws if the key is missing, and that lands in the catch; a
                // resource of another type becomes null through the as cast and ends the method
                // here.
                CollectionViewSource source = this.FindResource(Constants.SourceCollectionView) as CollectionViewSource;
                if (source == null)
                {
                    return;
                }
                ICollectionView view = source.View;
                if (view != null)
                {
                    // Refresh runs the view's filter, sort and grouping again over the current
                    // items.
                    view.Refresh();
                }
            }        
            catch (Exception)
            {
                
            }
        }        

        private void optSourceShowAll_Checked(object sender, RoutedEventArgs e)
        {

        }

        private void txtBlock_MouseLeftButtonDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            try
            {
                var element = sender as System.Windows.Controls.Border;
                if (null != element)
                {
                    // Each child entry's Border carries its UserMappingSourceChildrenItem in Tag;
                    // a left click sets that item as the source value through the view model.
                    UserMappingSourceChildrenItem rowItem = element.Tag as UserMappingSourceChildrenItem;
                    if (rowItem != null)
                    {
                        (this.DataContext as SiteListTemplateViewModel).ChangeSourceItemValue(rowItem);
                    }

                }
            }            
            catch (Exception)
            {
                
            }
        }

        private void SourceText_TextChanged(object sender, TextChangedEventArgs e)
        {
            
        }

        private void TargetText_TextChanged_1(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            try
            {
                var element = sender as System.Windows.Controls.Border;
                if (null != element)
                {
                    // Mirror of the source-side click handler: the Border's Tag item is given to
                    // ChangeTargetItemValue instead.
                    UserMappingSourceChildrenItem rowItem = element.Tag as UserMappingSourceChildrenItem;
                    if (rowItem != null)
                    {
                        (this.DataContext as SiteListTemplateViewModel).ChangeTargetItemValue(rowItem);
                    }

                }
            }            
            catch (Exception)
            {

            }
        }
        private void FilterMapping(object sender, RoutedEventArgs e)
        {            

        }
        private void bttnSaveTemplate_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                bool isPromoteAsJobTemplate = false;
                // Finds the MainPage through the main window's fnw frame; the template view is
                // hosted in that page's grid, not in this control.
                MainPage migratorMainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).fnw.Content as MainPage;
                // Emptying the grid before inserting keeps at most one template view in it at a
                // time.
                if (migratorMainPage.MigratorMainGrid.Children.Count > 0) // clear existing template view
                {
                    migratorMainPage.MigratorMainGrid.Children.Clear();
                }
                // Only rows whose SourceName and TargetName are both non-blank become pairs. For
                // example, three rows, one with a whitespace-only TargetName, give two
                // TemplateContent pairs.
                var sourceTargetMapping = (this.DataContext as SiteListTemplateViewModel).UserMappingItems
                                            .Where(mappingItem => !string.IsNullOrWhiteSpace(mappingItem.SourceName) && !string.IsNullOrWhiteSpace(mappingItem.TargetName))
                                            .Select(mappingItem => new TemplateContent(mappingItem.SourceName, mappingItem.TargetName)).ToList();
                // With no complete pair the method returns before the overlay is shown, though the
                // grid has already been emptied.
                if (sourceTargetMapping.Count == 0)
                {
                    return;
                }

                migratorMainPage.TemplateManagerOverlay.Visibility = Visibility.Visible;
                SaveAsTemplateView sourceTargetMappingTemplate = new SaveAsTemplateView();
                // For a new job the flag comes from comparing JobCategoryText with the description
                // text of MigrationType.OfficeToO365. For an existing job it comes from the saved
                // settings' MigrationJobType. Either way it is true only for Office-to-Office 365.
                if (migratorMainPage._mainViewModel.IsNewJob)
                {
                    if (migratorMainPage._mainViewModel.JobCategoryText == EnumHelper.GetDescription(MigrationType.OfficeToO365))
                    {
                        isPromoteAsJobTemplate = true;
                    }
                    else
                    {
                        isPromoteAsJobTemplate = false;
                    }
                }
                else if (migratorMainPage._mainViewModel._settings.MigrationJobType == JobType.OfficeToO365)
                {
                    isPromoteAsJobTemplate = true;
                }
                else
                {
                    isPromoteAsJobTemplate = false;
                }
                // The save view is loaded with the site-or-list category, the complete pairs and
                // the promote flag before it is inserted into the grid.
                sourceTargetMappingTemplate.Load(TemplateCategory.SiteOrListTemplates, sourceTargetMapping, isPromoteAsJobTemplate);
                migratorMainPage.MigratorMainGrid.Children.Insert(0, sourceTargetMappingTemplate);
            }
            catch (Exception ex)
            {
                // Errors are logged with an empty Guid as the identifier, together with the file
                // and handler name.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SiteListTemplateView.xaml.cs", "bttnSaveTemplate_Click", new[] { ex.Message });
            }
        }

        private void bttnLoadTemplate_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                bool isPromoteAsJobTemplate = false;
                MainPage migratorMainPage = (Application.Current.MainWindow as DockitMigrator.MainWindow).fnw.Content as MainPage;
                // Unlike the save handler, this one shows the overlay first and in every case,
                // because loading needs no mapping rows.
                migratorMainPage.TemplateManagerOverlay.Visibility = Visibility.Visible;
                if (migratorMainPage.MigratorMainGrid.Children.Count > 0) // clear existing template view
                {
                    migratorMainPage.MigratorMainGrid.Children.Clear();
                }
                
                LoadAllTemplatesView allTemplateView = new LoadAllTemplatesView();
                if (migratorMainPage._mainViewModel.IsNewJob)
                {
                    if (migratorMainPage._mainViewModel.JobCategoryText == EnumHelper.GetDescription(MigrationType.OfficeToO365))
                    {
                        isPromoteAsJobTemplate = true;
                    }
                    else
                    {
                        isPromoteAsJobTemplate = false;
                    }
                }
                else if (migratorMainPage._mainViewModel._settings.MigrationJobType == JobType.OfficeToO365)
                {
                    isPromoteAsJobTemplate = true;
                }
                else
                {
                    isPromoteAsJobTemplate = false;
                }
                // The view model gets the category, the calling view's name as a string and the
                // promote flag. It is set as DataContext and then loaded before the view is
                // inserted at index 0.
                Pelvera.DocKIT.UX.ViewModel.LoadAllTemplatesViewModel loadAllTemplateViewModel = new Pelvera.DocKIT.UX.ViewModel.LoadAllTemplatesViewModel(TemplateCategory.SiteOrListTemplates, "SiteListTemplateView", isPromoteAsJobTemplate);
                allTemplateView.DataContext = loadAllTemplateViewModel;
                loadAllTemplateViewModel.Load();
                migratorMainPage.MigratorMainGrid.Children.Insert(0, allTemplateView);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SiteListTemplateView.xaml.cs", "bttnLoadTemplate_Click", new[] { ex.Message });
            }
        }
    }
}
