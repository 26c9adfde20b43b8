/*
 * Code-behind for the SharePoint elements options panel. Check box changes raise a dirty flag
 * shared through SharePointOnlineItemsViewModel, and DisplayInEditMode locks the panel. Three
 * filter buttons each open an inclusion/exclusion editor on the MainPage's overlay grid. Each
 * editor receives this view's SPElementsListViewModel as its DataContext and is pre-filled from
 * it, so it reads and writes the same model that backs this panel. The click handlers reach the
 * MainPage through the application's MainWindow frame, and every method except OptionEvent logs
 * exceptions instead of rethrowing them.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using DockitMigrator;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.SPOnpremises.View;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using System.Resources;
using Pelvera.DocKIT.Core.Logging;
using System.Windows.Documents;
using JobSettings = Pelvera.DocKIT.Core.Settings.ProjectSettings;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// This is View class for the SharePoint elements options and their inclusion and exclusion lists
    /// </summary>
    public partial class SPElementsListView : UserControl
    {
        /// <summary>
        /// Creates an instance on SPO Element List.
        /// </summary>
        public SPElementsListView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// This function fires on check box checked/unchecked.
        /// </summary>
        /// <param name="sender">Specifies the object which generate the event.</param>
        /// <param name="e">Specifies the event argument.</param>
        private void OptionEvent(object sender, RoutedEventArgs e)
        {
            // The flag is set through the type rather than an instance, so a check or uncheck on
            // any instance of this panel marks the shared state as changed.
            SharePointOnlineItemsViewModel._isDirty = true;
        }

        /// <summary>
        /// This method is used to Display InEditMode on View.
        /// </summary>
        public void DisplayInEditMode()
        {
            try
            {
                // Disabling the control blocks input to every child, and the options panel and the
                // three filter edit buttons are also collapsed so they are not shown at all.
                IsEnabled = false;

                StpItemOptions.Visibility = Visibility.Collapsed;
                BtnListColumnFilterEditMode.Visibility = Visibility.Collapsed;
                BtnListViewFilterEditMode.Visibility = Visibility.Collapsed;
                BtnSiteFeatureFilterEditMode.Visibility = Visibility.Collapsed;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "SPElementsListView", "DisplayInEditMode",
                                     ex.Message);
            }
        }

        /// <summary>
        /// This function called on List Column Filter button clicked.
        /// Then opens List Column Filter Advanced dialog.
        /// </summary>
        /// <param name="sender">Specifies the Object.</param>
        /// <param name="e">Specifies the event arguement.</param>
        private void BtnListColumnInnerList_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var _mainWindow = Application.Current.MainWindow as MainWindow;
                MainPage _mainpage = _mainWindow.mainFrame.Content as MainPage;

                // The overlay is shown and the host grid emptied first, so after the insert below
                // the column filter editor is the grid's only child.
                _mainpage._mainGridForObjectViewModel.Visibility = Visibility.Visible;
                if (_mainpage.mainGridForObject.Children.Count > 0)
                {
                    _mainpage.mainGridForObject.Children.Clear();
                }

                // This same view model instance becomes the editor's DataContext, so bindings in
                // the editor act on this panel's data.
                SPElementsListViewModel _spElementModel = DataContext as SPElementsListViewModel;
                JobSettings _settings = _mainpage._mainViewModel._settings;
                SPOListColumnsInclusionList _view = new SPOListColumnsInclusionList();
                _view.DataContext = null;
                _view.DataContext = _spElementModel;
                // Preselects include or exclude from IncludeListColumns; when it is false, exclude
                // is checked.
                if (_spElementModel.IncludeListColumns)
                {
                    _view.includeListRadioButton.IsChecked = true;
                }
                else
                {
                    _view.excludeListRadioButton.IsChecked = true;
                }
                // Pre-fills the keyword box with the stored list column inclusion text.
                _view.InclusionListKeywordTextBox.Text = _spElementModel.InclusionExclusionList.ListColumnsInclusionListContent;
                _mainpage.mainGridForObject.Children.Insert(0, _view);
            }
            catch (Exception ex)
            {
                // Any exception, such as one from a DataContext that is not an
                // SPElementsListViewModel, is written with WriteLine under a new Guid and not
                // rethrown.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "SPElementsListView",
                                     "Action View-BtnListColumnsInclusionList_Click method.",
                                     ex.Message);
            }
        }

        /// <summary>
        /// This function called on List Views Filter button clicked.
        /// Then opens List View Filter Advanced dialog.
        /// </summary>
        /// <param name="sender">Specifies the Object.</param>
        /// <param name="e">Specifies the event arguement.</param>
        private void BtnListViewInnerList_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var _mainWindow = Application.Current.MainWindow as MainWindow;
                MainPage _mainpage = _mainWindow.mainFrame.Content as MainPage;

                // Follows the same steps as the column filter handler, but is driven by
                // includeListViews and the list views inclusion text.
                _mainpage._mainGridForObjectViewModel.Visibility = Visibility.Visible;
                if (_mainpage.mainGridForObject.Children.Count > 0)
                {
                    _mainpage.mainGridForObject.Children.Clear();
                }

                SPElementsListViewModel _spElementModel = DataContext as SPElementsListViewModel;
                JobSettings _settings = _mainpage._mainViewModel._settings;
                SPOListViewsInclusionList _view = new SPOListViewsInclusionList();
                _view.DataContext = null;
                _view.DataContext = _spElementModel;
                if (_spElementModel.includeListViews)
                {
                    _view.includeListRadioButton.IsChecked = true;
                }
                else
                {
                    _view.excludeListRadioButton.IsChecked = true;
                }
                _view.InclusionListKeywordTextBox.Text = _spElementModel.InclusionExclusionList.ListViewsInclusionListContent;
                _mainpage.mainGridForObject.Children.Insert(0, _view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "SPElementsListView",
                                     "Action View-BtnListViewInclusionList_Click method.",
                                     ex.Message);
            }
        }

        /// <summary>
        /// This function called on Site Feature Filter button clicked.
        /// Then opens Site Feature Filter Advanced dialog.
        /// </summary>
        /// <param name="sender">Specifies the Object.</param>
        /// <param name="e">Specifies the event arguement.</param>
        private void BtnSiteFeatureInnerList_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var _mainWindow = Application.Current.MainWindow as MainWindow;
                MainPage _mainpage = _mainWindow.mainFrame.Content as MainPage;

                // Follows the same pattern for site features; this editor names its controls
                // rdbInclude, RdbExcludeSiteFeature and rtbInclusionExclusion, and reads
                // IncludeSiteFeature and SiteFeatureInlcusionListContent.
                _mainpage._mainGridForObjectViewModel.Visibility = Visibility.Visible;
                if (_mainpage.mainGridForObject.Children.Count > 0)
                {
                    _mainpage.mainGridForObject.Children.Clear();
                }

                SPElementsListViewModel _spElementModel = DataContext as SPElementsListViewModel;
                JobSettings _settings = _mainpage._mainViewModel._settings;
                SiteFeatureInclusionList _view = new SiteFeatureInclusionList();
                _view.DataContext = null;
                _view.DataContext = _spElementModel;
                if (_spElementModel.IncludeSiteFeature)
                {
                    _view.rdbInclude.IsChecked = true;
                }
                else
                {
                    _view.RdbExcludeSiteFeature.IsChecked = true;
                }
                _view.rtbInclusionExclusion.Text = _spElementModel.InclusionExclusionList.SiteFeatureInlcusionListContent;
                _mainpage.mainGridForObject.Children.Insert(0, _view);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "SPElementsListView",
                                     "Action View-BtnSiteFeatureInclusionList_Click method.",
                                     ex.Message);
            }
        }
    }
}
