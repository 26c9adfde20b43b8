/*
 * Fills a project details dashboard from saved project settings or from a live SharePoint elements
 * view model. The Display methods build a child view, fill its controls or data context, clear a
 * named grid and insert the new view at index 0, so a repeat call replaces earlier content instead
 * of stacking it. Inclusion and exclusion lists have two sources: the ProjectSettings path reads a
 * list file on a background task and sends the UI work to the dispatcher, while the view-model
 * path splits newline-separated text held in memory. When a list is empty, a matching panel is
 * made visible and the grid gets no new view. Exceptions raised while building the UI are caught
 * and written to the history log, not rethrown.
 */
using Pelvera.DocKIT.UX.ViewModel;
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.SPOnpremises.View;
using System.Diagnostics;
using Pelvera.DocKIT.Core.Settings;
using System.IO;
using Pelvera.DocKIT.UX;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for ProjectDetailsView.xaml
    /// </summary>
    public partial class ProjectDetailsView : UserControl
    {
        /// <summary>
        /// Initializes the project details view.
        /// </summary>
        public ProjectDetailsView()
        {
            // This must run before any other method here touches the named expanders and grids,
            // because those fields are assigned when the XAML is loaded.
            InitializeComponent();
        }

        private void ProjectSummaryView_SizeChanged(object sender, SizeChangedEventArgs e)
        {
          
        }

        private void FileSystemHyperlink_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The button's ToolTip doubles as the target. Its text goes to Process.Start,
                // which hands it to the shell, so a folder, file or URL opens in its default
                // handler.
                Button lnk = sender as Button;
                if (lnk != null)
                {
                    // A missing ToolTip, a path that does not exist or a failed launch all raise
                    // exceptions that the catch below absorbs, and then the click has no visible
                    // effect.
                    Process.Start(lnk.ToolTip.ToString());
                }
            }
            catch (Exception)
            {
            }
           
        }
        
        // Method that handles the expander template color and style to disaply in the project details dashboard
        public void ChangeExpStyle(bool isSummaryView )
        {
            // Every listed expander gets the same ControlTemplate, looked up by key.
            // TryFindResource returns null when the key is not found in the resource tree, and the
            // as cast keeps that null, so an expander would lose its template rather than throw. A
            // new expander added to the XAML needs its own line here to match the others.
            try
            {
                Expander_FolderFilter_Setting.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_spsUserList.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                Expander_PreferenceSettings.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_spselementsView.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                Expander_MetdataMapping.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                Expander_FileSystemScope.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                ExpanderMessageSettingList.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_preserveFolderFavourite.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_ptmsetting.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_userInclusionExclusion.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_reuseobject.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_webPartSettings.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_contentSettings.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                Expander_FileFilter_Setting.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_siteFeatureInclusion.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_listViewInclusion.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                expdr_listColumnInclusion.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
                Expander_OtherDetailSettings.Template = TryFindResource(Constant.TEMPLATE_STYLE_H) as ControlTemplate;
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty,
                   Pelvera.DocKIT.Core.ClassConstants.HistoryLog, Pelvera.DocKIT.Core.ProjectConstant.EXCEPTION_MESSAGE, new string[] { ex.Message });
            }
        }
        /// <summary>
        /// To be rendered when connection type is Office365
        /// </summary>
        public void Office365View()
        {
            // This collapses the four SharePoint-specific sections. No method in this class sets
            // them back to Visible, so the call is one-way for this control instance.
            Expander_OtherDetailSettings.Visibility = System.Windows.Visibility.Collapsed;
            expdr_siteFeatureInclusion.Visibility = System.Windows.Visibility.Collapsed;
            expdr_listViewInclusion.Visibility = System.Windows.Visibility.Collapsed;
            expdr_listColumnInclusion.Visibility = System.Windows.Visibility.Collapsed;
        }

        #region Metadata-Filter-display-methods
        /// <summary>
        /// Function view for metadata filter
        /// </summary>
        /// <param name="settings"></param>
        public async void DisplayFilterCondition(ProjectSettings settings)
        {
            // Because the method is async void, callers cannot await it. It returns at the first
            // await and resumes later on the dispatcher context.
            try
            {
                // A fresh FilterConditionView is built on each call. It is switched to the
                // read-only list style before its view model is attached, so its bindings first
                // come up in view mode.
                var filterConditionView = new FilterConditionView();
                filterConditionView.DataContext = null;
                filterConditionView.FileFilterFolder_filterListView.Tag = string.Empty;
                filterConditionView.BindListViewReadOnlyStyle();
                var filterViewModel = new FilterConditionViewModel(settings);
                filterConditionView.DataContext = filterViewModel;
                // Awaiting the dispatcher operation makes the two clears finish on the UI thread
                // before the loads below start, so the loads fill empty collections.
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    filterViewModel.MappingFileColumns.Clear();
                    filterViewModel.FilterFolderColumns.Clear();
                }));
                // File filters load before folder filters. Both must finish before the radio
                // buttons and the emptiness test below read the collections.
                await filterViewModel.LoadFileFiltersInViewMode();
                await filterViewModel.LoadFolderFiltersInViewMode();

                // Both file radio buttons are reset, then exactly one is checked from IsSatisfied;
                // for example, IsSatisfied false leaves only FileFilter_false_rbtn checked. When
                // the combo box is at index 0, the view's condition case is then applied from the
                // true button, and index 1 does the same for the folder case.
                if (settings.FileFilterCase != null)
                {
                    filterConditionView.FileFilter_true_rbtn.IsChecked = false;
                    filterConditionView.FileFilter_false_rbtn.IsChecked = false;

                    if (settings.FileFilterCase.IsSatisfied)
                    {
                        filterConditionView.FileFilter_true_rbtn.IsChecked = true;
                    }
                    else
                    {
                        filterConditionView.FileFilter_false_rbtn.IsChecked = true;
                    }

                    //At View mode to set the recored according to saved project settings
                    if (filterConditionView.FilerCase_cmbox.SelectedIndex == 0)
                        filterConditionView.ChangeFilterConditionCase(filterConditionView.FileFilter_true_rbtn.IsChecked.Value);
                }
                // These are the same steps for the folder case. When a case object is null, its
                // radio buttons keep whatever the new view set by default.
                if (settings.FolderFilterCase != null)
                {
                    filterConditionView.FolderFilter_true_rbtn.IsChecked = false;
                    filterConditionView.FolderFilter_False_rbtn.IsChecked = false;

                    if (settings.FolderFilterCase.IsSatisfied)
                    {
                        filterConditionView.FolderFilter_true_rbtn.IsChecked = true;
                    }
                    else
                    {
                        filterConditionView.FolderFilter_False_rbtn.IsChecked = true;
                    }

                    //At View mode to set the recored according to saved project settings
                    if (filterConditionView.FilerCase_cmbox.SelectedIndex == 1)
                        filterConditionView.ChangeFilterConditionCase(filterConditionView.FolderFilter_true_rbtn.IsChecked.Value);
                }

                // Earlier children are removed before the dispatcher step, so a repeat call leaves
                // either only the new view or an empty grid.
                if (grdfiltercondition.Children.Count > 0)
                {
                    grdfiltercondition.Children.Clear();
                }
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    // If both collections are still empty after loading, the view is not inserted
                    // and FileFilter_Expander is shown instead. With, say, two file filters and no
                    // folder filters, the expander collapses and the view goes in at index 0.
                    if (filterViewModel.MappingFileColumns.Count == 0 && filterViewModel.FilterFolderColumns.Count == 0)
                        FileFilter_Expander.Visibility = System.Windows.Visibility.Visible;
                    else
                    {
                        FileFilter_Expander.Visibility = System.Windows.Visibility.Collapsed;
                        grdfiltercondition.Children.Insert(0, filterConditionView);

                    }
                }));
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(),
                  Pelvera.DocKIT.Core.ClassConstants.HistoryLog, Pelvera.DocKIT.Core.ProjectConstant.EXCEPTION_MESSAGE, new string[] { ex.Message });
            }

           

        }
        #endregion
        #region SharePoint-Configuration-Display-Method

        public void DisplaySharePointElements(ProjectSettings settings)
        {
            try
            {
                // The elements view is shown in edit-mode display and gets a view model built and
                // loaded from the saved settings. After it is swapped into grd_spselements, the
                // list file named in the settings drives the inclusion lists.
                var spselementsView = new SPElementsListView();
                spselementsView.DisplayInEditMode();
                var vmSP = new SPElementsListViewModel(settings);
                vmSP.Load();
                spselementsView.DataContext = vmSP;
                
                if (grd_spselements.Children.Count > 0)
                {
                    grd_spselements.Children.Clear();
                }
                // Clearing first and then inserting at index 0 leaves the new view as the grid's
                // only child.
                grd_spselements.Children.Insert(0, spselementsView);

                // Display the inclusion exclusion list content while rendering the project summary in update mode
                DisplayExclusionList(settings);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(),
                   Pelvera.DocKIT.Core.ClassConstants.HistoryLog, Pelvera.DocKIT.Core.ProjectConstant.EXCEPTION_MESSAGE, new string[] { ex.Message });
            }
        }

        public void DisplaySharePointElements(SPElementsListViewModel viewModel)
        {
            // A null view model returns at once, so the elements grid and the three inclusion
            // lists stay as they were.
            if (viewModel == null)
                return;

            try
            {              
                var spselementsView = new SPElementsListView();
                spselementsView.DisplayInEditMode();
                // BindSettings gets the same view model it is called on. Its return value, not the
                // argument, becomes the DataContext and feeds the three list displays below.
                var vmSP = viewModel.BindSettings(viewModel);
                spselementsView.DataContext = vmSP;

                if (grd_spselements.Children.Count > 0)
                {
                    grd_spselements.Children.Clear();
                }
                grd_spselements.Children.Insert(0, spselementsView);

                // Display the inclusion exclusion list content while rendering the project summary in edit mode
                DisplayExclusionListColumns(vmSP);
                // Unlike the settings overload, these three lists come from text already held on
                // the view model. They render on the calling thread without reading the list file.
                DisplayExclusionList(vmSP);
                DisplayExclusionListViews(vmSP);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(),
                    Pelvera.DocKIT.Core.ClassConstants.HistoryLog, Pelvera.DocKIT.Core.ProjectConstant.EXCEPTION_MESSAGE, new string[] { ex.Message });
            }
        }


        public void DisplayExclusionList(ProjectSettings settings)
        {
            // The file check and load run on a thread-pool task, so the caller is not blocked. The
            // method returns before any list is shown.
            Task.Run(async () =>
            {
                var content = new InclusionList();
                // Without a list file the task ends here, and every panel and list grid in the
                // three sections keeps its current state.
                if (!File.Exists(settings.ExclusionInclusionListFile))
                {
                    return;
                }
                // LoadProjectAsync supplies the three collections. From here on, control access
                // must go through the dispatcher because this code runs off the UI thread.
                content = await InclusionList.LoadProjectAsync(settings.ExclusionInclusionListFile);
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    try
                    {
                        // Each of the three sections below follows one pattern. A non-empty
                        // collection collapses the matching panel, builds a list view, checks the
                        // inclusion or exclusion button from the saved flag and replaces the
                        // grid's child. An empty collection shows the panel and leaves the grid
                        // untouched.
                        if (content.SiteFeatureItems.Count > 0)
                        {
                            ExclusionInclusionList.Visibility = System.Windows.Visibility.Collapsed;
                            SiteFeatureInclusionList siteFeatureInclusionView = new SiteFeatureInclusionList();
                            siteFeatureInclusionView.lbl_message.Visibility = System.Windows.Visibility.Collapsed;
                            // Setting DataContext to null locally stops the view from inheriting
                            // this control's data context. The list is fed through ItemsSource
                            // instead.
                            siteFeatureInclusionView.DataContext = null;
                            // Only one button is set here, and the other keeps the default of the
                            // newly created view.
                            if (settings.SiteElement.IncludeFeatures)
                            {
                                siteFeatureInclusionView.isInclusion_rdbtn.IsChecked = true;
                            }
                            else
                            {
                                siteFeatureInclusionView.isExclusion_rdbtn.IsChecked = true;
                            }
                            siteFeatureInclusionView.lstSiteFeatureList.ItemsSource = content.SiteFeatureItems;
                            if (grd_exclusion_inclusionlistsite_feature.Children.Count > 0)
                            {
                                grd_exclusion_inclusionlistsite_feature.Children.Clear();
                            }
                            grd_exclusion_inclusionlistsite_feature.Children.Insert(0, siteFeatureInclusionView);
                        }
                        else
                        {
                            ExclusionInclusionList.Visibility = System.Windows.Visibility.Visible;
                        }

                        // List views follow the same steps, keyed on ListElement.IncludeViews.
                        if (content.ListViewItems.Count> 0)
                        {
                            ListViewInclusionList.Visibility = System.Windows.Visibility.Collapsed;
                            SPOListViewsInclusionList siteListViewsInclusionView = new SPOListViewsInclusionList();
                            siteListViewsInclusionView.lbl_message.Visibility = System.Windows.Visibility.Collapsed;
                            {
                                if (settings.ListElement.IncludeViews)
                                {
                                    siteListViewsInclusionView.isInclusion_rdbtn.IsChecked = true;
                                }
                                else
                                {
                                    siteListViewsInclusionView.isExclusion_rdbtn.IsChecked = true;
                                }

                                siteListViewsInclusionView.lstSiteListViewsList.ItemsSource = content.ListViewItems;
                                if (grd_exclusion_inclusionlistsite_listviews.Children.Count > 0)
                                {
                                    grd_exclusion_inclusionlistsite_listviews.Children.Clear();
                                }
                                grd_exclusion_inclusionlistsite_listviews.Children.Insert(0, siteListViewsInclusionView);
                            }
                        }
                        else
                        {
                            ListViewInclusionList.Visibility = System.Windows.Visibility.Visible;
                        }


                        // Columns are keyed on ListElement.IncludeColumns. The settings are read
                        // inside the dispatcher callback, so they show their state when the
                        // callback runs, not when the task started.
                        if (content.ListColumnItems.Count > 0)
                        {
                            ListColumInclusionList.Visibility = System.Windows.Visibility.Collapsed;
                            SPOListColumnsInclusionList spoListColumnView = new SPOListColumnsInclusionList();
                            spoListColumnView.lbl_message.Visibility = System.Windows.Visibility.Collapsed;
                            if (settings.ListElement.IncludeColumns)
                            {
                                spoListColumnView.isInclusion_rdbtn.IsChecked = true;
                            }
                            else
                            {
                                spoListColumnView.isExclusion_rdbtn.IsChecked = true;
                            }
                            spoListColumnView.lstSiteListColumnsList.ItemsSource = content.ListColumnItems;
                            if (grd_exclusion_inclusionlistsite_columns.Children.Count > 0)
                            {
                                grd_exclusion_inclusionlistsite_columns.Children.Clear();
                            }
                            grd_exclusion_inclusionlistsite_columns.Children.Insert(0, spoListColumnView);
                        }
                        else
                        {
                            ListColumInclusionList.Visibility = System.Windows.Visibility.Visible;
                        }
                    }
                    catch (Exception ex)
                    {
                        // All three sections share one try block, so an exception in one logs the
                        // edit-mode error and skips the sections after it.
                        Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(),
                        Pelvera.DocKIT.Core.ClassConstants.HistoryLog, Pelvera.DocKIT.Core.ClassConstants.ErrorAtEditMode, new string[] { ex.Message });
                    }
                }));
            });
        }

        public void DisplayExclusionList(SPElementsListViewModel context)
        {
            // When there is no view model or no inclusion list object, nothing is changed and this
            // section's panel keeps its visibility.
            if (context == null || context.InclusionExclusionList == null)
                return;
            try
            {
                // Whitespace-only content counts as empty, so ExclusionInclusionList is shown and
                // no list view is built.
                if (!string.IsNullOrWhiteSpace(context.InclusionExclusionList.SiteFeatureInlcusionListContent))
                {
                    ExclusionInclusionList.Visibility = System.Windows.Visibility.Collapsed;
                    SiteFeatureInclusionList siteFeatureInclusionView = new SiteFeatureInclusionList();

                    siteFeatureInclusionView.lbl_message.Visibility = System.Windows.Visibility.Collapsed;
                    // Both buttons are set explicitly, so the checked pair always matches
                    // IncludeSiteFeature.
                    if (context.IncludeSiteFeature)
                    {
                        siteFeatureInclusionView.isInclusion_rdbtn.IsChecked = true;
                        siteFeatureInclusionView.isExclusion_rdbtn.IsChecked = false;
                    }
                    else
                    {
                        siteFeatureInclusionView.isExclusion_rdbtn.IsChecked = true;
                        siteFeatureInclusionView.isInclusion_rdbtn.IsChecked = false;
                    }
                    // Splitting on the newline characters with RemoveEmptyEntries turns
                    // "A\r\nB\r\n" into ["A", "B"]. The \r and the \n each split the text, and the
                    // empty pieces between and after them are dropped. Blank lines disappear, but
                    // lines made only of spaces stay as items.
                    siteFeatureInclusionView.lstSiteFeatureList.ItemsSource = context.InclusionExclusionList.SiteFeatureInlcusionListContent.Split(Environment.NewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
                    if (grd_exclusion_inclusionlistsite_feature.Children.Count > 0)
                    {
                        grd_exclusion_inclusionlistsite_feature.Children.Clear();
                    }
                    // As in the other displays, the grid ends with this view as its single child.
                    grd_exclusion_inclusionlistsite_feature.Children.Insert(0, siteFeatureInclusionView);
                }
                else
                {
                    ExclusionInclusionList.Visibility = System.Windows.Visibility.Visible;
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteLine(Guid.Empty,
                   Pelvera.DocKIT.Core.ClassConstants.HistoryLog, Pelvera.DocKIT.Core.ClassConstants.ErrorAtEditMode, new string[] { ex.Message });
            }
        }

        public void DisplayExclusionListViews(SPElementsListViewModel context)
        {
            if (context == null || context.InclusionExclusionList == null)
                return;

            try
            {
                // This follows the site-feature pattern, driven by ListViewsInclusionListContent
                // and includeListViews. Whitespace-only text shows ListViewInclusionList instead.
                if (!string.IsNullOrWhiteSpace(context.InclusionExclusionList.ListViewsInclusionListContent))
                {
                    ListViewInclusionList.Visibility = System.Windows.Visibility.Collapsed;
                    SPOListViewsInclusionList siteListViewsInclusionView = new SPOListViewsInclusionList();
                    siteListViewsInclusionView.lbl_message.Visibility = System.Windows.Visibility.Collapsed;
                    if (context.includeListViews)
                    {
                        siteListViewsInclusionView.isInclusion_rdbtn.IsChecked = true;
                        siteListViewsInclusionView.isExclusion_rdbtn.IsChecked = false;
                    }
                    else
                    {
                        siteListViewsInclusionView.isExclusion_rdbtn.IsChecked = true;
                        siteListViewsInclusionView.isInclusion_rdbtn.IsChecked = false;
                    }
                    // Lines become list items the same way as for site features: the newline
                    // characters split the text and empty pieces are dropped.
                    siteListViewsInclusionView.lstSiteListViewsList.ItemsSource = context.InclusionExclusionList.ListViewsInclusionListContent.Split(Environment.NewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
                    if (grd_exclusion_inclusionlistsite_listviews.Children.Count > 0)
                    {
                        grd_exclusion_inclusionlistsite_listviews.Children.Clear();
                    }
                    grd_exclusion_inclusionlistsite_listviews.Children.Insert(0, siteListViewsInclusionView);
                }
                else
                {
                    ListViewInclusionList.Visibility = System.Windows.Visibility.Visible;
                }
            }
            catch (Exception ex)
            {
                // Failures are written with WriteLine under the edit-mode error constant, like the
                // other two list methods.
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteLine(Guid.Empty,
                    Pelvera.DocKIT.Core.ClassConstants.HistoryLog, Pelvera.DocKIT.Core.ClassConstants.ErrorAtEditMode, new string[] { ex.Message });
            }
        }

        public void DisplayExclusionListColumns(SPElementsListViewModel context)
        {

            // A null view model or inclusion list leaves the column section unchanged.
            if (context == null || context.InclusionExclusionList == null)
                return;

            try
            {
                // This follows the same pattern for columns, driven by
                // ListColumnsInclusionListContent and IncludeListColumns. Whitespace-only text
                // shows ListColumInclusionList.
                if (!string.IsNullOrWhiteSpace(context.InclusionExclusionList.ListColumnsInclusionListContent))
                {
                    ListColumInclusionList.Visibility = System.Windows.Visibility.Collapsed;
                    SPOListColumnsInclusionList spoListColumnView = new SPOListColumnsInclusionList();
                    spoListColumnView.lbl_message.Visibility = System.Windows.Visibility.Collapsed;
                    if (context.IncludeListColumns)
                    {
                        spoListColumnView.isInclusion_rdbtn.IsChecked = true;
                        spoListColumnView.isExclusion_rdbtn.IsChecked = false;
                    }
                    else
                    {
                        spoListColumnView.isExclusion_rdbtn.IsChecked = true;
                        spoListColumnView.isInclusion_rdbtn.IsChecked = false;
                    }
                    // The text is split into column entries on the newline characters, and blank
                    // lines are dropped.
                    spoListColumnView.lstSiteListColumnsList.ItemsSource = context.InclusionExclusionList.ListColumnsInclusionListContent.Split(Environment.NewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
                    if (grd_exclusion_inclusionlistsite_columns.Children.Count > 0)
                    {
                        grd_exclusion_inclusionlistsite_columns.Children.Clear();
                    }
                    grd_exclusion_inclusionlistsite_columns.Children.Insert(0, spoListColumnView);
                }
                else
                {
                    ListColumInclusionList.Visibility = System.Windows.Visibility.Visible;
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteLine(Guid.Empty,
                   Pelvera.DocKIT.Core.ClassConstants.HistoryLog, Pelvera.DocKIT.Core.ClassConstants.ErrorAtEditMode, new string[] { ex.Message });
            }
        }
        #endregion
    }
}
