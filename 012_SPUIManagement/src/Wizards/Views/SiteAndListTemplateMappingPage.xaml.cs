/*
 * Embeds a site-and-list template mapping editor (a SiteListTemplateView) in this wizard page and
 * binds it to a view model held on the application's MainViewModel. On Loaded the page marks the
 * host MovingPage as being on the site/list mapping step and builds a fresh view. The view reuses
 * the shared view model, or creates one and fills it from the template file named in the task
 * settings. The public LoadTemplates, Refresh, SaveTemplate, Validate and SaveAsTemplate methods
 * act on that view and its view model, so they depend on Loaded having run.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using DocumentFormat.OpenXml;
using Pelvera.Windows.Application;
using SPUIManagement.SPUIPage;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX;
using System.Windows.Threading;
using Pelvera.DocKIT.UX.Model;
using Pelvera.XPlica;

namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Interaction logic for SiteAndListTemplateMappingPage.xaml
    /// </summary>
    public partial class SiteAndListTemplateMappingPage : Page
    {
        #region Private Members

        /// <summary>
        /// Replaced by the constructor argument; the host supplies the dialog overlay, task
        /// settings and the SPSave and SiteListMapping slots used below.
        /// </summary>
        MovingPage _movingPage = new MovingPage();
        /// <summary>
        /// Replaced on every Loaded, so each public method acts on whichever view this field holds
        /// when it is called.
        /// </summary>
        SiteListTemplateView siteandListTemplateView = new SiteListTemplateView();

        #endregion

        #region Constructor

        public SiteAndListTemplateMappingPage(MovingPage movingPage)
        {
            _movingPage = movingPage;
            InitializeComponent();
        }

        #endregion

        #region Events

        private void Bd_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
        }

        private void btnLoadAs_Click(object sender, RoutedEventArgs e)
        {
            Dialogs.LoadAllTemplatePage loadAllTemplate = new Dialogs.LoadAllTemplatePage();
            // Shows the load-template dialog as an overlay on the host by making DialogBorder
            // visible and putting a new LoadAllTemplatePage into grdBatchViewRightPane.
            this._movingPage.DialogBorder.Visibility = Visibility.Visible;
            this._movingPage.grdBatchViewRightPane.Content = loadAllTemplate;
        }
        private void btnSaveAs_Click(object sender, RoutedEventArgs e)
        {

        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
        }
        private void cmbUserTargetItem_KeyUp(object sender, KeyEventArgs e)
        {
        }


        private void CollectionViewSource_Filter(object sender, FilterEventArgs e)
        {
        }
        private void CollectionViewSource_Filter_1(object sender, FilterEventArgs e)
        {
        }
        private void Combotb_Click(object sender, RoutedEventArgs e)
        {
        }
        private void Combotb_Click_1(object sender, RoutedEventArgs e)
        {
        }
        private void RefreshButton_Click(object sender, RoutedEventArgs e)
        {
        }
        private void SourceTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
        }
        private void targetItemBDR_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
        }
        private void TargetTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
        }
        private void UserMappingListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }
        #endregion

        #region Methods

        public void LoadTemplates()
        {
            this.siteandListTemplateView.LoadTemplates();
        }
        public void Refresh()
        {
            this.siteandListTemplateView.Refresh();
        }
        public void SaveTemplate()
        {
            this.siteandListTemplateView.SaveTemplate();
        }

        /// <summary>
        /// Only the last mapping row is checked: it passes when both its trimmed source and target
        /// are blank, which also hides the error message. For example ("", " ") gives true, while
        /// ("Docs", "") or ("Docs", "Archive") gives false. An empty list, or a data context that
        /// is not a SiteListTemplateViewModel, leaves the result true.
        /// </summary>
        public bool Validate()
        {
            bool returnValue = true;
            if (this.siteandListTemplateView != null)
            {
                var mappingViewModel = this.siteandListTemplateView.DataContext as SiteListTemplateViewModel;
                if (mappingViewModel != null && mappingViewModel.UserMappingItems.Count > 0)
                {
                    if (mappingViewModel.UserMappingItems[mappingViewModel.UserMappingItems.Count - 1].SourceName.Trim().Equals(string.Empty) &&
                        mappingViewModel.UserMappingItems[mappingViewModel.UserMappingItems.Count - 1].TargetName.Trim().Equals(string.Empty))
                    {
                        mappingViewModel.SiteListErrorMsgVisibility = Visibility.Collapsed;
                        returnValue = true;
                    }
                    else
                    {
                        returnValue = false;
                    }
                }
            }
            else
            {
                // Without a view, the result follows the error text block: Collapsed means valid,
                // and any other visibility means invalid.
                if (this.SiteListErrTxtBlk.Visibility == System.Windows.Visibility.Collapsed)
                    returnValue = true;
                else
                    returnValue = false;
            }

            return returnValue;
        }

        public void Save()
        {
        }

        /// <summary>
        /// Returns true only when the view model exists, has at least one row and SaveAsTemplate
        /// returns without throwing; any exception yields false.
        /// </summary>
        public bool SaveAsTemplate(string templateName)
        {
            bool returnvalue = false;
            try
            {
                var siteListVM = siteandListTemplateView.DataContext as SiteListTemplateViewModel;

                if (siteListVM != null && siteListVM.UserMappingItems.Count > 0)
                {
                    siteListVM.SaveAsTemplate(templateName);
                    returnvalue = true;
                }
            }
            catch (Exception ex)
            {

            }
            return returnvalue;
        }
        #endregion

        private void UserMappingPage_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Set first, so the host records this step even if the window and page lookups
                // below throw.
                _movingPage.SPSave = SavePage.SiteListTemplateMapping;
                // Assumes the main window is DockitMigrator.MainWindow hosting DMSHome.Pages.Home;
                // if either cast yields null, the next dereference throws and the catch below
                // shows the error and leaves the page empty.
                var mainWindow = System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow;
                var page = mainWindow.Navigation.Content as DMSHome.Pages.Home;
                #region Clear the data context

                MainViewModel _mainViewModel = page.MainViewModel;
                // A new view is built on each load while the view model lives on MainViewModel, so
                // rows entered earlier survive leaving and returning to this page.
                siteandListTemplateView = new SiteListTemplateView();
                siteandListTemplateView.DataContext = null;


                _mainViewModel.MovingPage = _movingPage;

                if (_mainViewModel.SiteandListTemplateViewModel != null)
                {
                    siteandListTemplateView.DataContext = _mainViewModel.SiteandListTemplateViewModel;
                }
                else
                {
                    // The template file is read only when the view model is first created; later
                    // loads keep the items already in memory instead of reloading
                    // ListCreationOptionTemplateName.
                    siteandListTemplateView.DataContext = _mainViewModel.SiteandListTemplateViewModel = new SiteListTemplateViewModel(_mainViewModel._settings);
                    _mainViewModel.SiteandListTemplateViewModel.SiteListTemplateFile = _movingPage.TaskSettings.Lookup.ListCreationOptionTemplateName;
                    _mainViewModel.SiteandListTemplateViewModel.LoadItemsFromFile(_movingPage.TaskSettings.Lookup.ListCreationOptionTemplateName);
                }

                this.MFrame.Content = siteandListTemplateView;
                // Registers the live view with the host so that code outside this page can reach
                // the same instance that is displayed.
                _movingPage.SiteListMapping = siteandListTemplateView;
                #endregion
                // Bindings in this page's own markup resolve against the same view model as the
                // embedded view.
                this.DataContext = _mainViewModel.SiteandListTemplateViewModel;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
    }
}
